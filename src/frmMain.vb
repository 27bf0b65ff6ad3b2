' Looks up book data from an ISBN, a C-code or free text and fills the form's result fields from
' the search pages it fetches. It can also rename a dropped file or folder from a template, write
' PDF properties and zip a renamed folder. Input comes from drag and drop, an open-file dialog, a
' CSV list or the AutoExec array that a timer picks up, and all of it passes through
' SetRenameFiles into SetRenameFile or SetCsv. In barcode mode, ImageToBarcode lists the images of
' a folder, archive or PDF in the hidden grid and passes them one by one to zbarimg until an ISBN
' turns up. AmazonSerch is the shared core: it clears and refills the text boxes that GetFilter
' and GetClipboardText later read, so those must run after a search. Messages go to the console
' when bBatch is set and to TextBox1 otherwise.
Imports System.Text
Imports IsbnTitler.CAmazon
Imports System.IO

Public Class frmMain
    ''' <summary>
    ''' File kinds the barcode reader can open. The value decides how ReadImage fetches an image
    ''' (folder, archive DLL or PDF). It is also handed to the Arc calls where an archive mode is
    ''' expected, and those take it by its numeric value.
    ''' </summary>
    Public Enum eFileMode
        Dir = 0     '//ディレクトリ
        Lha = 1     '//lhaファイル
        Zip = 2     '//zipファイル
        SevenZip = 3    '//7-zipファイル
        Rar = 4     '//rarファイル
        Text = 5    '//テキストファイル
        LRF = 8     '//LRFファイル
        PDF = 9     '//PDFファイル
        HTML = 20   '//htmlファイル
        XML = 30    '//xmlファイル
    End Enum

    ''' <summary>
    ''' These two are written only by Amazon_RecvHtmlString when the CAmazon instance raises
    ''' RecvHtmlString. The lookup in AmazonSerch calls the shared CAmazon functions directly
    ''' instead.
    ''' </summary>
    Dim bAmazonBusy As Boolean = False
    Dim AmazonHtml As String = ""
    Dim WithEvents Amazon As New CAmazon

    ''' <summary>
    ''' When set to a non-Nothing array of paths, the next timAutoExec tick takes it once and
    ''' processes it like a drop.
    ''' </summary>
    Public AutoExec() As String = Nothing

    ''' <summary>
    ''' Library file that ImageToBarcode looks for beside the executable before it reads images out
    ''' of a PDF.
    ''' </summary>
    Public Const ITEXTSHARPDLL = "iTextSharp.LGPLv2.Core.dll"

    ''' <summary>
    ''' Both files are read from, and the settings saved to, the folder returned by GetAppPath.
    ''' </summary>
    Public Const DEFAULT_INI As String = "default.ini"
    Public Const DEFAULT_CATEGORY As String = "category.txt"

    ''' <summary>
    ''' Height limit in pixels. ImageToBarcode scales any taller image down to this height before
    ''' saving it for zbarimg.
    ''' </summary>
    Public Const PRE_RESIZE As Integer = 15000
    ''' <summary>
    ''' Settings object that Init loads. The settings dialog and the form controls change it, and it
    ''' is saved on close and after the dialog. Nearly every step below reads its flags.
    ''' </summary>
    Public ini As New Cini()
    ''' <summary>
    ''' The colour, fax level and rotate values are passed to CPDFdump_iTextSharp.GetImage when PDF
    ''' images are read. bZipKakko is passed to every Arc.GetArchiveMem call.
    ''' </summary>
    Public colBackColor As Color = Color.White
    Public colForeColor As Color = Color.Black
    Public PdfFaxlevel As Int32 = 2
    Public PdfRotate As Boolean = True
    Public bZipKakko As Boolean = True
    ''' <summary>
    ''' AddGrid supplies row values by position and ImageToBarcode reads cells by these indexes, so
    ''' each constant is also the position of its column in MakeGrid.
    ''' </summary>
    Public Const CELL_PIC As Integer = 0
    Public Const CELL_FILE As Integer = 1
    Public Const CELL_MEMO As Integer = 2
    Public Const CELL_PATH As Integer = 3
    Public Const CELL_SIZE As Integer = 4
    Public Const CELL_FIGPATH As Integer = 5
    Public Const CELL_ROTATE As Integer = 6
    Public Const CELL_SORTFILE As Integer = 7

    ''' <summary>
    ''' Shared flag set by WebBrowser1_DocumentCompleted; nothing here clears it.
    ''' </summary>
    Public Shared bDocumentCompleted As Boolean = False

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '//最初に隠すとvisualStudioで実行時に変な枠が出る
        gridDir.Left = Me.Width * 2
        GroupBox1.AllowDrop = True
        Init()
    End Sub

    ''' <summary>
    ''' Loads the settings before anything reads them, then the category list, then copies settings
    ''' into the controls. The timer starts last so an AutoExec list is handled only after the form
    ''' is set up.
    ''' </summary>
    Sub Init()
        ini.Load(YenMark(GetAppPath()) & DEFAULT_INI)
        LoadCategory(YenMark(GetAppPath()) & DEFAULT_CATEGORY)

        ' PDF property writing is switched off in the settings when the iTextSharp library is not
        ' present, so SetRename never tries it. The same check runs again after the settings
        ' dialog.
        If ini.DefaultPDFInfo = True Then
            If CPDFInfo.ExistsiTextSharp() = False Then
                '//PDFへの情報付加機能無し
                ini.DefaultPDFInfo = False
            End If
        End If

        chkCCode.Checked = ini.CCodeInput
        cmbCategory.Text = ini.DefaultCategory
        chkRename.Checked = ini.DefaultRename
        ' Called with Nothing arguments only to set the adult text from the current settings.
        chkAdult_CheckedChanged(Nothing, Nothing)
        timAutoExec.Start()
    End Sub

    Private Sub timAutoExec_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timAutoExec.Tick
        If AutoExec IsNot Nothing Then
            ' The list is taken, the field cleared and the timer stopped before any work starts.
            ' SetCsv and ImageToBarcode call Application.DoEvents, and another tick running inside
            ' them would otherwise process the same list twice.
            Dim files() As String = AutoExec
            AutoExec = Nothing
            timAutoExec.Stop()

            ' Automatic runs always rename, whatever chkRename shows, and use the drop mode stored
            ' in the settings.
            SetRenameFiles(files, ini.IconDropMode, True)

            ' End stops the process at once, so FormClosed does not run and the control values are
            ' not written back to the settings file.
            If ini.DefaultAutoEnd Then
                '//おわり
                End
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the three control values into the settings before saving, so the next Init restores
    ''' them.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ini.DefaultCategory = cmbCategory.Text
        ini.CCodeInput = chkCCode.Checked
        ini.DefaultRename = chkRename.Checked
        ini.Save(YenMark(GetAppPath()) & DEFAULT_INI)
    End Sub

    ''' <summary>
    ''' Fills the category combo with the trimmed, non-blank lines of a UTF-8 text file. If the file
    ''' cannot be opened, it returns False and leaves the existing items untouched.
    ''' </summary>
    Function LoadCategory(ByVal Filename As String) As Boolean
        Dim r As StreamReader
        Try
            r = New StreamReader(Filename, System.Text.Encoding.UTF8)
        Catch ex As Exception
            Return False
        End Try
        cmbCategory.Items.Clear()
        Do Until r.EndOfStream
            Dim s As String = Trim$(r.ReadLine)
            If s = "" Then Continue Do
            cmbCategory.Items.Add(s)
        Loop
        r.Close()
        r.Dispose()
        Return True
    End Function


    ''' <summary>
    ''' Accepts both file and HTML drags with a copy effect. An HTML-only drop has no FileDrop list,
    ''' so _DragDrop gets Nothing and does nothing.
    ''' </summary>
    Private Sub _DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnlBarCode.DragEnter, pnlFileName.DragEnter, pnlRenameOnly.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) _
            Or e.Data.GetDataPresent(DataFormats.Html) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub _DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnlBarCode.DragDrop, pnlFileName.DragDrop, pnlRenameOnly.DragDrop
        ' Each panel's Tag holds a Cini.eDropMode number, read late-bound through sender. This
        ' lets one handler serve barcode, file-name and rename-only drops.
        Dim iDropMode As Cini.eDropMode = CInt(sender.tag)

        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Me.Cursor = Cursors.WaitCursor
        Dim files() As String = e.Data.GetData(DataFormats.FileDrop, False)
        If files IsNot Nothing Then
            SetRenameFiles(files, iDropMode, chkRename.Checked)
        End If
        SetCursor()
    End Sub

    ''' <summary>
    ''' Double-click alternative to dropping. The Tag of the clicked panel or label picks the mode,
    ''' and the dialog title comes from that mode's label. Rename-only allows a single file because
    ''' SetRenameFiles rejects more.
    ''' </summary>
    Private Sub _DoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlBarCode.DoubleClick, pnlFileName.DoubleClick, pnlRenameOnly.DoubleClick, labFileName.DoubleClick, labBarCode.DoubleClick, labRenameOnly.DoubleClick, labFileNameRename.DoubleClick, labBarCodeRename.DoubleClick
        Dim iDropMode As Cini.eDropMode = CInt(sender.tag)
        Dim OpenFileDialog1 As New OpenFileDialog()
        OpenFileDialog1.Filter = "圧縮ファイル|*.zip;*.7z;*.rar;*.lzh;*.pdf|すべてのファイル|*.*"
        Select Case iDropMode
            Case Cini.eDropMode.FileName
                OpenFileDialog1.Title = labFileName.Text
                OpenFileDialog1.Multiselect = True

            Case Cini.eDropMode.BarCode
                OpenFileDialog1.Title = labBarCode.Text
                OpenFileDialog1.Multiselect = True

            Case Cini.eDropMode.RenameOnly
                OpenFileDialog1.Title = labRenameOnly.Text
                OpenFileDialog1.Multiselect = False

        End Select

        If OpenFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Me.Cursor = Cursors.WaitCursor
            SetRenameFiles(OpenFileDialog1.FileNames, iDropMode, chkRename.Checked)
        End If
        OpenFileDialog1.Dispose()

        SetCursor()
    End Sub

    '/***************************************
    '/* ドロップファイルの各種処理
    '/***************************************
    Sub SetRenameFiles(ByVal files() As String, ByVal DropMode As Cini.eDropMode, ByVal bRename As Boolean)
        ' A .csv path goes to SetCsv in any mode; everything else goes to SetRenameFile. Paths
        ' that are neither an existing file nor an existing folder are skipped without a message.
        ' Rename-only mode refuses a list of more than one path because it applies a single
        ' earlier search result.
        If files Is Nothing Then Exit Sub

        '/*** RenameOnly では 1ファイル以上扱えません。
        If DropMode = Cini.eDropMode.RenameOnly And files.Length > 1 Then
            MsgBox("リネームのみの設定でファイルがドロップされましたが、複数ファイルのリネームには対応しません。", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        For Each file As String In files
            If (IO.File.Exists(file) = True) OrElse (IO.Directory.Exists(file) = True) Then
                Dim sExt As String = IO.Path.GetExtension(file)
                If sExt.ToLower = ".csv" Then
                    SetCsv(file)
                Else
                    SetRenameFile(file, DropMode, bRename)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The first line of a Shift-JIS list is kept both as the header and as the output template. A
    ''' search runs for the first comma field of each following line, and the same file is then
    ''' rewritten: the header, then for each entry either the template filled by GetFilter or the
    ''' entry itself when the search failed. Returns False and leaves the file untouched when it
    ''' cannot be opened or when the header or the list is empty.
    ''' </summary>
    Private Function SetCsv(ByVal file As String) As Boolean
        Dim r As System.IO.StreamReader
        Try
            r = New System.IO.StreamReader(file, System.Text.Encoding.GetEncoding("SHIFT-JIS"))
        Catch ex As Exception
            Return False
        End Try

        '/*** CSVフォーマットの一行目を飛ばす
        Dim sfmt As String = r.ReadLine

        '/*** ファイル読み込み
        Dim ar As New ArrayList

        Do While (r.EndOfStream = False)
            Dim s As String = r.ReadLine
            ' Only the first field counts: "9784061234567,old title" contributes "9784061234567",
            ' and only that is written back. A line without commas is taken whole. Blank lines and
            ' empty first fields are skipped.
            If s.Contains(",") Then
                Dim aar() As String = s.Split(",")
                '/*** 1列目が処理対象
                If aar(0).Trim = "" Then Continue Do
                ar.Add(aar(0))
            Else
                If s.Trim = "" Then Continue Do
                ar.Add(s)
            End If

        Loop
        r.Close()
        r.Dispose()

        ' The check comes after reading and before the writer opens the file, so an empty list
        ' never truncates the file.
        If sfmt = "" Or ar.Count = 0 Then
            Return False
        End If

        Dim w As System.IO.StreamWriter
        Try
            w = New IO.StreamWriter(file, False, System.Text.Encoding.GetEncoding("SHIFT-JIS"))
        Catch ex As Exception
            Return False
        End Try

        '/*** 一行目書き込み
        w.WriteLine(sfmt)
        Dim fmt As String = Me.Text
        For i As Integer = 0 To ar.Count - 1
            ' Progress in the title bar counts from zero: with three entries it shows [0/3], [1/3]
            ' and [2/3], and the original title is restored afterwards.
            Me.Text = fmt & " - [" & i & "/" & ar.Count & "]"
            Application.DoEvents()

            Dim sWrite As String = ar.Item(i)
            ' The query is the entry's name without extension, so "book.pdf" searches for "book"
            ' while a bare ISBN passes through unchanged. The C-code box is cleared so the
            ' previous entry's code neither joins the search nor fills %2.
            Dim sTitle As String = IO.Path.GetFileNameWithoutExtension(sWrite)
            txtIsbn.Text = sTitle
            txtCCode.Text = ""
            Dim bFound As Boolean = False
            Try
                ' The Catch below leaves bFound False, so an exception during one lookup writes
                ' the original entry and the loop goes on.
                bFound = AmazonSerch(sTitle)
            Catch ex As Exception
                ' A lookup that throws counts as a failed one, so every line is still written.
            End Try
            If bFound Then
                ' GetFilter reads the boxes AmazonSerch has just filled, so the template must be
                ' applied here, before the next entry's search clears them.
                Dim sData As String = GetFilter(sfmt)
                w.WriteLine(sData)
            Else
                w.WriteLine(sWrite)

            End If
        Next
        Me.Text = fmt

        '/*** ファイルクローズ
        w.Dispose()
        w.Close()

        Return True
    End Function

    ''' <summary>
    ''' Shows the wait cursor and handles one path according to the drop mode. Only the file-name
    ''' and barcode modes run a search; rename-only reuses the fields left by the last search.
    ''' </summary>
    Private Sub SetRenameFile(ByVal file As String, ByVal DropMode As Cini.eDropMode, ByVal bRename As Boolean)
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Me.Cursor = Cursors.WaitCursor
        Select Case DropMode
            Case Cini.eDropMode.RenameOnly
                ' Rename-only needs an ISBN and a title, plus a C-code when C-code input is on. If
                ' any is missing it jumps to the warning at MakeError without renaming.
                If txtIsbn.Text = "" Then GoTo MakeError
                If txtTitle.Text = "" Then GoTo MakeError
                If chkCCode.Checked = True Then
                    If txtCCode.Text = "" Then GoTo MakeError
                End If

                Dim s As String = SetRename(file)

                '/*** 必要ならフォルダをzip圧縮
                If ini.bFolderZip Then
                    If s IsNot Nothing Then
                        If IO.Directory.Exists(s) Then
                            SetZip(s)
                        End If
                    End If
                End If
            Case Cini.eDropMode.FileName
                ' Searches by the file or folder name without extension. An empty name stops here.
                ' Renaming follows only when the search succeeded and bRename is set.
                Dim sTitle As String = Path.GetFileNameWithoutExtension(file)
                If sTitle = "" Then Exit Sub
                txtIsbn.Text = sTitle
                txtCCode.Text = ""

                Dim s As String = "検索中です。"
                If bBatch Then
                    Console.WriteLine(s)
                Else
                    TextBox1.Text = s
                End If

                If AmazonSerch(sTitle) Then
                    If bRename Then
                        Dim ns As String = SetRename(file)
                        '/*** 必要ならフォルダをzip圧縮
                        If ini.bFolderZip Then
                            If ns IsNot Nothing Then
                                If IO.Directory.Exists(ns) Then
                                    SetZip(ns)
                                End If
                            End If
                        End If
                    End If
                End If
                Me.Refresh()

            Case Cini.eDropMode.BarCode
                Dim isbn As String = ""
                Dim ccode As String = ""
                ' Both boxes are filled from the barcode, then the search runs with "isbn ccode".
                ' AmazonSerch strips the space, and for a 13-digit ISBN plus a 13-digit C-code it
                ' splits the 26 digits again at position 13.
                If ImageToBarcode(file, isbn, ccode) Then
                    txtIsbn.Text = isbn
                    txtCCode.Text = ccode

                    If AmazonSerch(isbn & " " & ccode) Then
                        If bRename Then
                            Dim ns As String = SetRename(file)
                            '/*** 必要ならフォルダをzip圧縮
                            If ini.bFolderZip Then
                                If ns IsNot Nothing Then
                                    If IO.Directory.Exists(ns) Then
                                        SetZip(ns)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    Dim s As String = "バーコード取得が出来ませんでした。"
                    If bBatch Then
                        Console.WriteLine(s)
                    Else
                        ' The message is appended, so it keeps the text ImageToBarcode left in
                        ' TextBox1.
                        TextBox1.Text &= vbCrLf & s
                    End If

                End If
                Me.Refresh()
        End Select

        Exit Sub
MakeError:
        MsgBox("リネームのみの設定でファイルがドロップされましたが、ISBN検索が行われていません。", MsgBoxStyle.Exclamation)
        Exit Sub
    End Sub

    ''' <summary>
    ''' An empty ISBN only resets the focus. With C-code input on and its box empty, the focus moves
    ''' to that box instead of searching, so a search with C-code input on always gets both parts.
    ''' </summary>
    Private Sub btnSerch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSerch.Click
        If txtIsbn.Text = "" Then
            SetCursor()
        Else
            If chkCCode.Checked Then
                If txtCCode.Text = "" Then
                    txtCCode.Focus()
                Else
                    Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    Me.Cursor = Cursors.WaitCursor
                    AmazonSerch(txtIsbn.Text & " " & txtCCode.Text)
                    SetCursor()
                End If
            Else
                Windows.Forms.Cursor.Current = Cursors.WaitCursor
                Me.Cursor = Cursors.WaitCursor
                AmazonSerch(txtIsbn.Text)
                SetCursor()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs one lookup and fills the form. It clears every result field, derives an ISBN and an
    ''' optional C-code from txt, and decodes the C-code into the four category boxes. It then
    ''' fetches the search list and takes the first item's detail link, title, author, binding and
    ''' date from it. When details are on, it also loads the detail page for the exact fields. Every
    ''' exit falls through ErrorExit; only paths through NormalExit return True, and some early
    ''' stops on adult pages go there with list-page data only.
    ''' </summary>
    Private Function AmazonSerch(ByVal txt As String) As Boolean
        Dim bRes As Boolean = False
        ' Buttons that need a finished search stay disabled during it. ErrorExit re-enables only
        ' search, settings and open, so after a failure the rename-only and clipboard buttons stay
        ' off.
        btnSerch.Enabled = False
        pnlRenameOnly.Enabled = False
        btnClipInfo.Enabled = False
        btnClipFile.Enabled = False
        btnSetting.Enabled = False
        btnOpen.Enabled = False

        txtUrl.Text = ""

        txtAuthor.Text = ""
        txtTitle.Text = ""
        txtPublisher.Text = ""
        txtDate.Text = ""
        txtISBN10.Text = ""
        txtISBN13.Text = ""
        txtScale.Text = ""
        txtType.Text = ""

        ' The adult flag and text are reset to the general value before each search. Only the
        ' warning page or an [アダルト] marker sets them again.
        chkAdult.Checked = False
        txtAdult.Text = ini.DefaultIppanText
        txtCcode1.Enabled = False
        txtCcode2.Enabled = False
        txtCcode3.Enabled = False
        txtCcode4.Enabled = False
        txtCcode1.Text = ""
        txtCcode2.Text = ""
        txtCcode3.Text = ""
        txtCcode4.Text = ""


        Me.Refresh()

        ' The filter keeps digits and an upper-case "C" only. For example, "ISBN978-4-06-123456-7
        ' C0093" becomes "9784061234567C0093", which splits into isbn "9784061234567" and ccode
        ' "C0093". A lower-case "c" is dropped.
        Dim isbn As String = ""
        Dim ccode As String = ""
        Dim c As String
        '/*** 数字か"C"以外を除く
        For Each c In txt
            If IsNumeric(c) Or c = "C" Then
                isbn &= c
            End If
        Next
        ' There are four outcomes. A kept text of 15 or more characters with a C splits at the C,
        ' and more than one C keeps only the first part with no C-code. Exactly 10 or 13 digits
        ' are used as they are. More than 23 digits are read as a 13-digit ISBN followed by the
        ' C-code. Anything else falls back to the raw input, so a title from a file name is
        ' searched exactly as given.
        If isbn.Length >= 15 And isbn.Contains("C") Then
            Dim aar() As String = isbn.Split("C")
            isbn = aar(0)
            If aar.Length = 2 Then
                ccode = "C" & aar(1)
            Else
                isbn = aar(0)
            End If
        Else
            If isbn.Length <> 10 AndAlso isbn.Length <> 13 Then
                If isbn.Length > 23 Then
                    ccode = isbn.Substring(13)
                    isbn = isbn.Substring(0, 13)
                Else
                    isbn = txt
                End If
            End If
        End If

        Console.WriteLine("ISBN=" & isbn)
        If ccode <> "" Then
            Console.WriteLine("C-CODE=" & ccode)
        End If

        Dim C_JANCODE As String = ""
        '/*** 国際(ITF)でのCコードは19Cxから始まっている
        If ccode.Length >= 13 Then
            If ccode.Substring(0, 2) = "19" Then C_JANCODE = ccode.Substring(3)
        End If
        '/*** 図書館のカード発行中に"C"に変換されたバーコードは"Cxxxx..."となっているようだ
        If ccode.Length >= 5 Then
            If ccode.Substring(0, 1) = "c" Or ccode.Substring(0, 1) = "C" Then C_JANCODE = ccode.Substring(1)
        End If

        ' Both checks above guarantee at least four digits, which the last Substring(2, 2) needs.
        ' Digit 0 picks the reader, digit 1 the form, digit 2 the subject group, and digits 2 and
        ' 3 together the detailed subject. For "0093" that gives 0, 0, 9 and "93". A digit without
        ' a table entry leaves its box empty but enabled.
        If C_JANCODE <> "" Then
            txtCcode1.Enabled = True
            txtCcode2.Enabled = True
            txtCcode3.Enabled = True
            txtCcode4.Enabled = True
            Select Case C_JANCODE.Substring(0, 1)
                Case "0"    '/*** C1欄: 対象読者
                    txtCcode1.Text = "一般"
                Case "1"
                    txtCcode1.Text = "教養"
                Case "2"
                    txtCcode1.Text = "実用"
                Case "3"
                    txtCcode1.Text = "専門"
                Case "5"
                    txtCcode1.Text = "婦人"
                Case "6"
                    txtCcode1.Text = "小中参考書"
                Case "7"
                    txtCcode1.Text = "高校参考書"
                Case "8"
                    txtCcode1.Text = "児童"
                Case "9"
                    txtCcode1.Text = "雑誌"
            End Select

            Select Case C_JANCODE.Substring(1, 1)   '/*** C2欄: 形態
                Case "0"
                    txtCcode2.Text = "単行本"
                Case "1"
                    txtCcode2.Text = "文庫"
                Case "2"
                    txtCcode2.Text = "新書"
                Case "3"
                    txtCcode2.Text = "全集･双書"
                Case "4"
                    txtCcode2.Text = "ムック･その他"
                Case "5"
                    txtCcode2.Text = "事典･辞典"
                Case "6"
                    txtCcode2.Text = "図鑑"
                Case "7"
                    txtCcode2.Text = "絵本"
                Case "8"
                    txtCcode2.Text = "磁性媒体など"
                Case "9"
                    txtCcode2.Text = "コミック"
            End Select

            Select Case C_JANCODE.Substring(2, 1)   '/*** C3欄: 内容1(主題)
                Case "0"
                    txtCcode3.Text = "総記"
                Case "1"
                    txtCcode3.Text = "哲学･宗教･心理学"
                Case "2"
                    txtCcode3.Text = "歴史･地理"
                Case "3"
                    txtCcode3.Text = "社会科学"
                Case "4"
                    txtCcode3.Text = "自然科学"
                Case "5"
                    txtCcode3.Text = "工学工業"
                Case "6"
                    txtCcode3.Text = "産業"
                Case "7"
                    txtCcode3.Text = "芸術･生活"
                Case "8"
                    txtCcode3.Text = "語学"
                Case "9"
                    txtCcode3.Text = "文学"
            End Select

            Select Case C_JANCODE.Substring(2, 2)  '/*** C4欄: 内容2(主題)
                Case "00"
                    txtCcode4.Text = "総記"
                Case "01"
                    txtCcode4.Text = "百科事典"
                Case "02"
                    txtCcode4.Text = "年鑑･雑誌"
                Case "04"
                    txtCcode4.Text = "情報科学"
                Case "10"
                    txtCcode4.Text = "哲学"
                Case "11"
                    txtCcode4.Text = "心理"
                Case "12"
                    txtCcode4.Text = "倫理"
                Case "14"
                    txtCcode4.Text = "宗教"
                Case "15"
                    txtCcode4.Text = "仏教"
                Case "16"
                    txtCcode4.Text = "キリスト教"
                Case "20"
                    txtCcode4.Text = "歴史総記"
                Case "21"
                    txtCcode4.Text = "日本歴史"
                Case "22"
                    txtCcode4.Text = "外国歴史"
                Case "23"
                    txtCcode4.Text = "伝記"
                Case "25"
                    txtCcode4.Text = "地理"
                Case "26"
                    txtCcode4.Text = "旅行"
                Case "30"
                    txtCcode4.Text = "社会科学総記"
                Case "31"
                    txtCcode4.Text = "政治"
                Case "32"
                    txtCcode4.Text = "法律"
                Case "33"
                    txtCcode4.Text = "経済･財政･統計"
                Case "34"
                    txtCcode4.Text = "経営"
                Case "36"
                    txtCcode4.Text = "社会"
                Case "37"
                    txtCcode4.Text = "教育"
                Case "39"
                    txtCcode4.Text = "民族･風習"
                Case "40"
                    txtCcode4.Text = "自然科学総記"
                Case "41"
                    txtCcode4.Text = "数学"
                Case "42"
                    txtCcode4.Text = "物理学"
                Case "43"
                    txtCcode4.Text = "化学"
                Case "44"
                    txtCcode4.Text = "天文･地学"
                Case "45"
                    txtCcode4.Text = "生物学"
                Case "47"
                    txtCcode4.Text = "医学･歯学･薬学"
                Case "50"
                    txtCcode4.Text = "工学･工学総記"
                Case "51"
                    txtCcode4.Text = "土木"

                Case "52"
                    txtCcode4.Text = "建築"
                Case "53"
                    txtCcode4.Text = "機械"
                Case "54"
                    txtCcode4.Text = "電気"
                Case "55"
                    txtCcode4.Text = "電子通信"
                Case "56"
                    txtCcode4.Text = "海事"
                Case "57"
                    txtCcode4.Text = "採鉱･冶金"
                Case "58"
                    txtCcode4.Text = "その他の工業"
                Case "60"
                    txtCcode4.Text = "産業総記"
                Case "61"
                    txtCcode4.Text = "農林業"
                Case "62"
                    txtCcode4.Text = "水産業"
                Case "63"
                    txtCcode4.Text = "商業"
                Case "64"
                    txtCcode4.Text = "交通･通信"
                Case "70"
                    txtCcode4.Text = "芸術総記"
                Case "71"
                    txtCcode4.Text = "絵画･彫刻"
                Case "72"
                    txtCcode4.Text = "写真･工芸"
                Case "73"
                    txtCcode4.Text = "音楽･舞踊"
                Case "74"
                    txtCcode4.Text = "演劇･映画"
                Case "75"
                    txtCcode4.Text = "体育･スポーツ"
                Case "76"
                    txtCcode4.Text = "諸芸･娯楽"
                Case "77"
                    txtCcode4.Text = "家事"
                Case "79"
                    txtCcode4.Text = "コミックス･劇画"
                Case "80"
                    txtCcode4.Text = "語学総記"
                Case "81"
                    txtCcode4.Text = "日本語"
                Case "82"
                    txtCcode4.Text = "英米語"
                Case "84"
                    txtCcode4.Text = "ドイツ語"
                Case "85"
                    txtCcode4.Text = "フランス語"
                Case "87"
                    txtCcode4.Text = "各国語"
                Case "90"
                    txtCcode4.Text = "文学総記"
                Case "91"
                    txtCcode4.Text = "日本文学総記"
                Case "92"
                    txtCcode4.Text = "日本文学詩歌"
                Case "93"
                    txtCcode4.Text = "日本文学、小説･物語"
                Case "95"
                    txtCcode4.Text = "日本文学、評論、随筆、その他"
                Case "97"
                    txtCcode4.Text = "外国文学小説"
                Case "98"
                    txtCcode4.Text = "外国文学、その他"
            End Select
        End If

        Dim s As String
        ' IIf picks the search category from the settings. CAmazon.ErrMsg is a shared value set by
        ' the call, and it is checked rather than s. A not-found phrase in the page also ends the
        ' search at ErrorExit.
        s = CAmazon.AmazonSerch(isbn, IIf(ini.bStripbooks, "stripbooks", "blended"), ini)
        If CAmazon.ErrMsg <> "" Then
            Dim m As String = "Amazonへのアクセスに失敗しました。" & vbCrLf & CAmazon.ErrMsg
            If bBatch Then
                Console.WriteLine(m)
            Else
                MsgBox(m, MsgBoxStyle.Exclamation)
            End If
            GoTo ErrorExit
        Else
            If s.Contains("検索に一致する商品はありませんでした") Then
                Dim m As String = "検索に一致する商品はありませんでした。Amazonに登録されていない商品のようです。"
                If bBatch Then
                    Console.WriteLine(m)
                Else
                    TextBox1.Text = m
                End If
                GoTo ErrorExit
            End If
        End If
        ' The first anchor that matches either pattern supplies the detail URL and ends the loop.
        ' If it has no closing quote, the loop also ends and href stays empty.
        Dim ar As ArrayList = GetHrefTagEX(s)
        Dim href As String = ""

        '//商品を見つけて、詳細URLをゲット
        For Each i As String In ar
            Dim x1 As String = "a class=""title"" href="""
            If i.Contains(x1) Then
                Dim pos1 As Integer = InStr(i, x1)
                Dim pos2 As Integer = InStr(pos1 + x1.Length, i, """")
                If pos2 <= pos1 Then Exit For
                ' InStr is 1-based and Substring is 0-based. With the 22-character pattern found
                ' at position 5, the URL starts at 0-based index 5 + 22 - 1 = 26, just after the
                ' pattern, and its length runs up to the closing quote.
                href = i.Substring(pos1 + x1.Length - 1, pos2 - pos1 - x1.Length)
                Exit For
            End If
            Dim x2 As String = "<span class=""lrg bold"">"
            If i.ToLower.Contains(x2) Then
                Dim pos1 As Integer = InStr(i, "href=""")
                Dim pos2 As Integer = InStr(pos1 + 6, i, """")
                If pos2 <= pos1 Then Exit For
                ' For href=" (6 characters), pos1 + 5 is the 0-based index just after the opening
                ' quote, and pos2 - pos1 - 6 characters reach the closing one.
                href = i.Substring(pos1 + 5, pos2 - pos1 - 6)
                Exit For
            End If

        Next

        ' Title fallbacks from the list page fill only an empty box. Substring(pos3) starts just
        ' after the 1-based ">" and takes pos4 - pos3 - 1 characters, which stops before the next
        ' "<".
        If txtTitle.Text = "" Then
            Dim x1 As String = "a class=""title"" href="""
            Dim pos2 As Integer = InStr(s, x1)
            If pos2 > 0 Then
                Dim pos3 As Integer = InStr(pos2 + x1.Length, s, ">")
                If pos3 > 0 Then
                    Dim pos4 As Integer = InStr(pos3, s, "<")
                    If pos4 > pos2 Then
                        txtTitle.Text = s.Substring(pos3, pos4 - pos3 - 1)
                    End If
                End If
            End If
        End If

        If txtTitle.Text = "" Then
            Dim x1 As String = "span class=""lrg bold"""
            Dim pos2 As Integer = InStr(s, x1)
            If pos2 > 0 Then
                Dim pos3 As Integer = InStr(pos2 + x1.Length, s, ">")
                If pos3 > 0 Then
                    Dim pos4 As Integer = InStr(pos3, s, "<")
                    If pos4 > pos2 Then
                        txtTitle.Text = s.Substring(pos3, pos4 - pos3 - 1)
                    End If
                End If
            End If
        End If

        ' The author comes from the brand span, or otherwise from the text before " (" in the
        ' medium-size span.
        Dim x5 As String = "<span class=""ptBrand"">"
        Dim pos5 As Integer = InStr(s, x5)
        If pos5 > 0 Then
            Dim pos6 As Integer = InStr(pos5 + x5.Length, s, "<")
            If pos6 > 0 Then
                txtAuthor.Text = s.Substring(pos5 + x5.Length - 1, pos6 - pos5 - x5.Length).Trim
            End If
        End If
        If txtAuthor.Text = "" Then
            Dim x6 As String = "span class=""med reg"">"
            Dim pos6 As Integer = InStr(s, x6)
            If pos6 > 0 Then
                Dim pos7 As Integer = InStr(pos6 + x6.Length, s, " (")
                If pos7 > 0 Then
                    txtAuthor.Text = s.Substring(pos6 + x6.Length - 1, pos7 - pos6 - x6.Length).Trim
                End If
            End If
        End If

        Dim pos7a As Integer = InStr(s, """binding""")
        If pos7a > 0 Then
            Dim pos7b As Integer = InStr(pos7a + 1, s, "<")
            If pos7b > pos7a Then
                ' The 9-character """binding""" text plus one more character is skipped, and the
                ' type runs up to the next "<". The date is then looked for 9 characters after
                ' that "<". It is accepted only when a ")" follows within 20 characters, with "/"
                ' turned into "-".
                txtType.Text = s.Substring(pos7a + 9, pos7b - pos7a - 10)
                pos7a = pos7b + 9
                pos7b = InStr(pos7a + 1, s, ")")
                If pos7b > pos7a And pos7b - pos7a < 20 Then
                    txtDate.Text = s.Substring(pos7a, pos7b - pos7a - 1).Replace("/", "-").Trim
                End If
            End If
        End If

        If txtType.Text = "" Then
            Dim pos7 As Integer = InStr(s, "span class=""bold""")
            If pos7 > 0 Then
                Dim pos8 As Integer = InStr(pos7 + 1, s, "<")
                If pos8 > pos7 Then
                    pos8 = InStr(pos8 + 1, s, "<")
                    If pos8 > pos7 Then
                        ' For the second layout, a type such as "Paperback - 2010/5/1" is split at
                        ' "-" into type "Paperback" and date "2010/5/1". Only the first two parts
                        ' are kept, and the slashes stay.
                        txtType.Text = s.Substring(pos7 + 17, pos8 - pos7 - 19).Replace("</span>", "")
                        pos7 = pos8 + 9

                        If txtType.Text.Contains("-") Then
                            txtDate.Text = txtType.Text.Split("-")(1).Trim
                            txtType.Text = txtType.Text.Split("-")(0).Trim
                        End If
                    End If
                End If
            End If
        End If

        ' Without a detail link the lookup fails, even when a title or author was already found
        ' above.
        If href = "" Then
            Dim m As String = "指定されたISBNは見つかりませんでした。" & vbCrLf & "もしくはAmazonのフォーマットに変更があります。"
            If bBatch = True Then
                Console.WriteLine(m)
            Else
                TextBox1.Text = m
            End If
            GoTo ErrorExit
        End If

        '//詳細データに進まない場合はココへ
        If ini.DefaultDetails = False Then
            Dim m As String = "検索が完了しました。"
            If bBatch Then
                Console.WriteLine(m)
            Else
                TextBox1.Text = m
            End If
            txtUrl.Text = href
            GoTo NormalExit
        End If

        Dim m2 As String = "詳細情報へアクセス中"
        If bBatch Then
            Console.WriteLine(m2)
        Else
            TextBox1.Text = m2
        End If
        ' The detail URL is stored in txtUrl here because href is reused for the confirmation link
        ' below. The detail page is fetched again from txtUrl after confirming.
        txtUrl.Text = href
        Me.Refresh()

        s = CAmazon.HttpAccess(href, ini)


        ' An adult warning page is recognised only when all three phrases appear. It sets the
        ' adult flag and text. If the settings do not allow over-18 lookups, the search ends at
        ' NormalExit with the list-page data and returns True.
        If s.Contains("警告") AndAlso s.Contains("アダルト商品") AndAlso s.Contains("18歳以上") Then
            chkAdult.Checked = True
            txtAdult.Text = ini.Default18KinText

            '//アダルト商品判定で、且つ通常の検索時
            If ini.Default18Over = False Then
                Dim m As String = "アダルト商品として判定されましたが、未成年のため詳細データは検索しません。"
                If bBatch = True Then
                    Console.WriteLine(m)
                Else
                    TextBox1.Text = m
                End If
                GoTo NormalExit
            End If

            '//はいを探す
            Dim ar2 As ArrayList = GetHrefTagEX(s)
            href = ""
            For Each i As String In ar2
                If i.Contains("はい") Then
                    Dim pos1 As Integer = InStr(i, """")
                    Dim pos2 As Integer = InStr(pos1 + 1, i, """")
                    If pos2 <= pos1 Then Exit For
                    ' The confirmation link is the first tag containing はい. Its first quoted value
                    ' is taken: Substring starts just after the 1-based first quote and takes pos2
                    ' - pos1 - 1 characters, up to the next quote.
                    href = i.Substring(pos1, pos2 - pos1 - 1)
                    Exit For
                End If
            Next

            If href = "" Then
                Dim m As String = "アダルト商品として判定されましたが、リンク先URLが見つかりませんでした。" & vbCrLf & "もしくはAmazonのフォーマットに変更があります。"
                If bBatch = True Then
                    Console.WriteLine(m)
                Else
                    TextBox1.Text = m
                End If
                GoTo NormalExit
            End If

            '//「はい」にアクセスして認証
            s = CAmazon.HttpAccess(href, ini)
            If CAmazon.ErrMsg <> "" Then
                Dim m As String = "アダルト商品への認証応答に失敗しました。" & vbCrLf & CAmazon.ErrMsg
                If bBatch = True Then
                    Console.WriteLine(m)
                Else
                    TextBox1.Text = m
                End If
                GoTo NormalExit
            End If

            '//再度、詳細URLにアクセス
            s = CAmazon.HttpAccess(txtUrl.Text, ini)
            If CAmazon.ErrMsg <> "" Then
                Dim m As String = "詳細情報へのアクセスに失敗しました。" & vbCrLf & CAmazon.ErrMsg
                If bBatch = True Then
                    Console.WriteLine(m)
                Else
                    TextBox1.Text = m
                End If
                GoTo NormalExit
            End If
        End If


        '/*** 詳細データに進む
        Dim sData As String = ""

        ' The title meta tag of the detail page holds the summary. content=" is 9 characters, so
        ' pos1a + 8 is the 0-based index just after it. If the tag is missing, the search ends at
        ' ErrorExit even though list values may already be shown.
        Dim ar1 As ArrayList = CAmazon.GetMetaTag(s)
        Dim pos1a As Integer
        Dim pos2a As Integer

        Dim t1 As String
        For Each t1 In ar1
            If t1.Contains("""title""") Then
                pos1a = InStr(t1, "content=""", CompareMethod.Binary)
                pos2a = InStr(pos1a + 10, t1, """", CompareMethod.Binary)
                If pos2a <= pos1a Then Exit For
                sData = t1.Substring(pos1a + 8, pos2a - pos1a - 9)
                Exit For
            End If

        Next

        If sData = "" Then
            Dim m As String = "詳細データが不明でした。" & vbCrLf & "もしくはAmazonのフォーマットに変更があります。"
            If bBatch = True Then
                Console.WriteLine(m)
            Else
                TextBox1.Text = m
            End If
            GoTo ErrorExit
        End If

        Dim m3 As String = "検索が完了しました。"
        If bBatch Then
            Console.WriteLine(m3)
        Else
            TextBox1.Text = m3
        End If

        ' The summary is split on both ASCII and full-width colons, and its first part is skipped.
        ' "X: Title: Author: Type" gives title, author and type. "X: Title: Type" keeps the author
        ' from the list page. Any other count changes nothing.
        Dim aData() As String = sData.Split(New Char() {":", "："})
        If aData.Length = 3 Then
            txtTitle.Text = aData(1).Trim
            txtType.Text = aData(2).Trim
        ElseIf aData.Length >= 4 Then
            txtTitle.Text = aData(1).Trim
            txtAuthor.Text = aData(2).Trim
            txtType.Text = aData(3).Trim
        End If

        '/*** 出版社検索
        Dim pos40 As Integer = InStr(s, "出版社：</b>", CompareMethod.Binary)
        If pos40 = 0 Then pos40 = InStr(s, "出版社:</b>", CompareMethod.Binary)
        If pos40 > 0 Then
            Dim pos2 As Integer = InStr(pos40 + 8, s, "<", CompareMethod.Binary)
            If pos2 > pos40 Then
                txtPublisher.Text = s.Substring(pos40 + 8, pos2 - pos40 - 9).Trim
            End If
            If txtPublisher.Text.Contains("(") Then
                txtPublisher.Text = txtPublisher.Text.Split("(")(0).Trim
            End If
        End If

        '/*** 発行日検索
        Dim pos42 As Integer = InStr(s, "発売日：</b>", CompareMethod.Binary)
        If pos42 = 0 Then pos42 = InStr(s, "発売日:</b>", CompareMethod.Binary)
        If pos42 > 0 Then
            Dim pos4 As Integer = InStr(pos42 + 8, s, "<", CompareMethod.Binary)
            If pos4 > pos42 Then
                txtDate.Text = s.Substring(pos42 + 8, pos4 - pos42 - 9).Replace("/", "-").Trim
            End If
        End If

        '/*** 製造元リファレンス = ISBN-10
        Dim pos30 As Integer = InStr(s, "製造元リファレンス：</b>", CompareMethod.Binary)
        If pos30 = 0 Then pos30 = InStr(s, "製造元リファレンス:</b>", CompareMethod.Binary)
        If pos30 > 0 Then
            labISBN10.Text = "[%1]ﾒｰｶｰ型番"
            Dim pos4 As Integer = InStr(pos30 + 14, s, "<", CompareMethod.Binary)
            If pos4 > pos30 Then
                txtISBN10.Text = s.Substring(pos30 + 14, pos4 - pos30 - 15).Replace("/", "-").Trim
            End If
        End If
        '/*** メーカー型番 = ISBN-10, 0x0E で メーカーになってる
        Dim pos31 As Integer = InStr(s, "メーカー型番：</b>", CompareMethod.Binary)
        If pos31 = 0 Then pos31 = InStr(s, "メーカー型番:</b>", CompareMethod.Binary)
        If pos31 > 0 Then
            labISBN10.Text = "[%1]ﾒｰｶｰ型番"
            Dim pos4 As Integer = InStr(pos31 + 11, s, "<", CompareMethod.Binary)
            If pos4 > pos31 Then
                txtISBN10.Text = s.Substring(pos31 + 11, pos4 - pos31 - 12).Replace("/", "-").Trim
            End If
        End If

        '/*** ASIN
        Dim pos21 As Integer = InStr(s, "ASIN:</b>", CompareMethod.Binary)
        If pos21 > 0 Then
            labISBN13.Text = "[%3]ASIN"
            labAuthor.Text = "[%a]メーカー"
            Dim pos3 As Integer = InStr(pos21 + 9, s, "<", CompareMethod.Binary)
            If pos3 > pos21 Then
                txtISBN13.Text = s.Substring(pos21 + 9, pos3 - pos21 - 10).Replace("/", "-").Trim
            End If
        End If

        Dim pos22 As Integer = InStr(s, "ISBN-10:</b>", CompareMethod.Binary)
        If pos22 > 0 Then
            labISBN10.Text = "[%1]ISBN-10"
            Dim pos4 As Integer = InStr(pos22 + 12, s, "<", CompareMethod.Binary)
            If pos4 > pos22 Then
                txtISBN10.Text = s.Substring(pos22 + 12, pos4 - pos22 - 13).Replace("/", "-").Trim
            End If
        End If
        Dim pos23 As Integer = InStr(s, "ISBN-13:</b>", CompareMethod.Binary)
        If pos23 > 0 Then
            labISBN13.Text = "[%3]ISBN-13"
            labAuthor.Text = "[%a]著者"
            Dim pos24 As Integer = InStr(pos23 + 12, s, "<", CompareMethod.Binary)
            If pos24 > pos23 Then
                txtISBN13.Text = s.Substring(pos23 + 12, pos24 - pos23 - 13).Replace("/", "-").Trim
            End If
        End If

        '/*** 寸法検索
        Dim pos60 As Integer = InStr(s, "寸法：", CompareMethod.Binary)
        If pos60 = 0 Then pos60 = InStr(s, "寸法:", CompareMethod.Binary)
        If pos60 > 0 Then
            Dim pos7 As Integer = InStr(pos60 + 12, s, "<", CompareMethod.Binary)
            If pos7 > pos60 Then
                txtScale.Text = CAmazon.GetNoneTag(s.Substring(pos60 + 8, pos7 - pos60 - 9).Replace("/", "-"), 0).Trim
            End If
        End If

        ' The product title block can carry the type in square brackets of fewer than 10
        ' characters, which overrides any type found earlier. An [アダルト] marker within the 200
        ' characters around it sets the adult flag.
        Dim pos50 As Integer = InStr(s, "<span id=""btAsinTitle""", CompareMethod.Binary)
        If pos50 > 0 Then
            pos50 = InStr(pos50 + 20, s, "<span style='text-transform", CompareMethod.Binary)
            If pos50 > 0 Then
                pos50 = InStr(pos50 + 28, s, "[", CompareMethod.Binary)
                If pos50 > 0 Then
                    Dim pos53 As Integer = InStr(pos50 + 1, s, "]", CompareMethod.Binary)
                    If pos53 > pos50 And pos53 - pos50 < 10 Then
                        txtType.Text = s.Substring(pos50, pos53 - pos50 - 1).Trim
                    End If
                End If
            End If

            If pos50 > 0 Then
                '/*** アダルト検査
                If s.Substring(pos50 - 10, 200).Contains("[アダルト]") Then chkAdult.Checked = True
            End If
        End If


NormalExit:
        ' Post-processing runs in order. With the setting on, only the first author is kept ("A,
        ' B" becomes "A"). Spaces are then removed, the volume number is formatted by GetTitleNum,
        ' and brackets are stripped by TrimKakko. Because GetTitleNum runs first,
        ' "Title（3）[Extra]" with format "00" becomes "Title 03 (Extra)" and then "Title 03", so
        ' the number survives as plain text.
        If ini.DefaultFirstAuthor Then
            If txtAuthor.Text.Contains(",") Or txtAuthor.Text.Contains("、") Then
                txtAuthor.Text = txtAuthor.Text.Split(New Char() {",", "、"})(0).Trim
            End If
        End If
        If ini.DefaultRemoveAuthorSpace Then
            ' ChrW(&H3000) is the full-width space. It is turned into an ASCII space first so one
            ' Replace removes both kinds.
            txtAuthor.Text = txtAuthor.Text.Replace(ChrW(&H3000), " ").Replace(" ", "")
        End If

        If ini.DefaultTitleVolumn Then
            txtTitle.Text = GetTitleNum(txtTitle.Text, ini.DefaultTitleVolumnWide, ini.DefaultTitleVolumnFormat)
        End If
        If ini.DefaultRemoveTitleKakko Then
            txtTitle.Text = TrimKakko(txtTitle.Text, True)
        End If

        ' Only paths through NormalExit reach this point, so only they return True and enable the
        ' rename-only and clipboard actions.
        bRes = True
        pnlRenameOnly.Enabled = True
        btnClipInfo.Enabled = True
        btnClipFile.Enabled = True

        '/*** 結果をコンソールに出力
        Dim ClipboardText As String = GetClipboardText()
        ' The text is built even outside batch mode because the auto-clipboard may need it. With
        ' bClipFile set, the clipboard gets only the template result.
        If bBatch Then Console.Write(ClipboardText)

        If ini.bAutoClipboard Then
            If ini.bClipFile Then
                Clipboard.SetText(GetFilter(ini.DefaultFilter))
            Else
                Clipboard.SetText(ClipboardText)
            End If
        End If

ErrorExit:
        ' NormalExit falls through to here, so this re-enabling runs on every path. The open
        ' button is enabled only when a URL was found.
        btnSerch.Enabled = True
        btnSetting.Enabled = True
        If txtUrl.Text <> "" Then btnOpen.Enabled = True

        Return bRes
    End Function

    ''' <summary>
    ''' Builds one "label&lt;TAB&gt;value" line per field, using the label texts as AmazonSerch last
    ''' set them (ISBN-10 or maker number, ISBN-13 or ASIN, author or maker). The lines end with the
    ''' category, the template, its GetFilter result and the URL. Line breaks in the title are
    ''' removed so each field stays on one line.
    ''' </summary>
    Private Function GetClipboardText() As String
        Dim sb As New System.Text.StringBuilder

        sb.Append(labIsbn.Text)
        sb.Append(vbTab)
        sb.AppendLine(txtIsbn.Text)

        sb.Append(chkCCode.Text)
        sb.Append(vbTab)
        sb.AppendLine(txtCCode.Text)

        sb.Append(labAuthor.Text)
        sb.Append(vbTab)
        sb.AppendLine(txtAuthor.Text)

        sb.Append(labTitle.Text)
        sb.Append(vbTab)
        sb.AppendLine(txtTitle.Text.Replace(vbCrLf, ""))

        sb.Append(labPublisher.Text)
        sb.Append(vbTab)
        sb.AppendLine(txtPublisher.Text)

        sb.Append(labDate.Text)
        sb.Append(vbTab)
        sb.AppendLine(txtDate.Text)

        sb.Append(labISBN10.Text)
        sb.Append(vbTab)
        sb.AppendLine(txtISBN10.Text)

        sb.Append(labISBN13.Text)
        sb.Append(vbTab)
        sb.AppendLine(txtISBN13.Text)

        sb.Append(labScale.Text)
        sb.Append(vbTab)
        sb.AppendLine(txtScale.Text)

        sb.Append(labType.Text)
        sb.Append(vbTab)
        sb.AppendLine(txtType.Text)

        sb.Append(labAdult.Text)
        sb.Append(vbTab)
        sb.AppendLine(txtAdult.Text)

        sb.Append(labCcode1.Text)
        sb.Append(vbTab)
        sb.AppendLine(txtCcode1.Text)

        sb.Append(labCcode2.Text)
        sb.Append(vbTab)
        sb.AppendLine(txtCcode2.Text)

        sb.Append(labCcode3.Text)
        sb.Append(vbTab)
        sb.AppendLine(txtCcode3.Text)

        sb.Append(labCcode4.Text)
        sb.Append(vbTab)
        sb.AppendLine(txtCcode4.Text)

        sb.Append(labCategory.Text)
        sb.Append(vbTab)
        sb.AppendLine(cmbCategory.Text)

        sb.Append("テンプレート")
        sb.Append(vbTab)
        sb.AppendLine(ini.DefaultFilter)

        sb.Append("リネーム結果")
        sb.Append(vbTab)
        sb.AppendLine(GetFilter(ini.DefaultFilter))

        sb.Append(labUrl.Text)
        sb.Append(vbTab)
        sb.AppendLine(txtUrl.Text)

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Fills a template by plain Replace in a fixed order; %c and %A both give the C1 text. The
    ''' user's replacement pairs run after the placeholders, so they act on the filled text. Empty
    ''' "()" and "[]" left by blank fields are then removed, angle and curly brackets become round
    ''' ones, and the listed file-name characters become "-". No Trim is applied.
    ''' </summary>
    Private Function GetFilter(ByVal filter As String) As String
        filter = filter.Replace("%g", cmbCategory.Text)
        filter = filter.Replace("%w", txtIsbn.Text)
        filter = filter.Replace("%2", txtCCode.Text)

        filter = filter.Replace("%a", txtAuthor.Text)
        filter = filter.Replace("%t", txtTitle.Text.Replace(vbCrLf, ""))
        filter = filter.Replace("%p", txtPublisher.Text)
        filter = filter.Replace("%d", txtDate.Text)
        filter = filter.Replace("%1", txtISBN10.Text)
        filter = filter.Replace("%3", txtISBN13.Text)
        filter = filter.Replace("%c", txtCcode1.Text)
        filter = filter.Replace("%s", txtScale.Text)
        filter = filter.Replace("%y", txtType.Text)
        filter = filter.Replace("%8", txtAdult.Text)
        filter = filter.Replace("%A", txtCcode1.Text)
        filter = filter.Replace("%B", txtCcode2.Text)
        filter = filter.Replace("%C", txtCcode3.Text)
        filter = filter.Replace("%D", txtCcode4.Text)

        If ini.bOkikae Then
            For Each okikae As Cini.COkikae In ini.Okikae
                filter = filter.Replace(okikae.Key, okikae.Value)
            Next
        End If

        ' Example: "[%a] %t (%p)" with author "A:B", title "T" and no publisher gives "[A:B] T
        ' ()", then "[A:B] T ", and finally "[A-B] T " after the colon is replaced.
        filter = filter.Replace("()", "")
        filter = filter.Replace("[]", "")
        filter = filter.Replace("<", "(")
        filter = filter.Replace(">", ")")
        filter = filter.Replace("{", "(")
        filter = filter.Replace("}", ")")

        Dim c As String
        ' "%" is in this list, so a placeholder the code doesn't know, such as "%z", comes out as
        ' "-z".
        For Each c In "/\:*?<>|#{}%&~"""
            filter = filter.Replace(c, "-")
        Next

        Return filter
    End Function

    ''' <summary>
    ''' Writes the PDF properties first, while the file still has its old path, then renames the
    ''' file or folder in place to the GetFilter result, keeping a file's extension. Returns the new
    ''' path, even when it equals the old one. Returns Nothing when the PDF step fails, the filled
    ''' template is empty, the path no longer exists or the move throws. SetRenameFile zips a folder
    ''' only when a path comes back.
    ''' </summary>
    Private Function SetRename(ByVal file As String) As String

        Me.TextBox1.Text = ""

        '/*** PDFへの付加情報を書き込む
        Dim bPdf As Boolean = (IO.Path.GetExtension(file).ToLower() = ".pdf")
        If bPdf And ini.DefaultPDFInfo Then
            If CPDFInfo.SetProperty(file, txtTitle.Text.Replace(vbCrLf, ""), txtAuthor.Text, txtIsbn.Text, ini.DefaultPDFBackup) = False Then

                Dim s As String = "PDFへの情報付加に失敗しました。"
                If bBatch Then
                    Console.WriteLine(s)
                Else
                    TextBox1.Text = s
                End If
                Return Nothing
            End If
        End If

        Dim c As String = GetFilter(ini.DefaultFilter)
        ' Example: "C:\in\scan.pdf" with the result "Author - Title" becomes "C:\in\Author -
        ' Title.pdf", and a folder "C:\in\scan" becomes "C:\in\Author - Title". If the target
        ' already exists, Move throws; the message is shown and Nothing is returned.
        If c <> "" Then
            Try
                If IO.File.Exists(file) = True Then
                    '/*** ファイル名の変更
                    Dim d As String = (YenMark(IO.Path.GetDirectoryName(file))) & c & IO.Path.GetExtension(file)
                    If file <> d Then
                        IO.File.Move(file, d)
                    End If
                    c &= vbCrLf & "ファイルのリネーム完了"
                    If bBatch Then
                        Console.WriteLine(c)
                    Else
                        Me.TextBox1.Text = c
                    End If
                    Return d
                ElseIf IO.Directory.Exists(file) = True Then
                    '/*** フォルダ名の変更
                    Dim d As String = (YenMark(IO.Path.GetDirectoryName(file))) & c
                    If file <> d Then
                        IO.Directory.Move(file, d)
                    End If
                    c &= vbCrLf & "フォルダのリネーム完了"
                    If bBatch Then
                        Console.WriteLine(c)
                    Else
                        Me.TextBox1.Text = c
                    End If
                    Return d

                Else
                    Dim s As String = "ファイルパスが見つからないため、リネーム出来ませんでした。"
                    If bBatch Then
                        Console.WriteLine(s)
                    Else
                        Me.TextBox1.Text = s
                    End If

                End If
            Catch ex As Exception
                Dim s As String = "!!リネームに失敗しました!!" & vbCrLf & ex.Message
                If bBatch Then
                    Console.WriteLine(s)
                Else
                    Me.TextBox1.Text = s
                End If
            End Try
        End If

        Return Nothing
    End Function

    Private Sub SetZip(ByVal folderPath As String)
        ' Writes "<folder>.zip" beside the folder. Level None stores entries without compression.
        ' Zip64 is used only when sizes need it, and entries that cannot be read are skipped
        ' instead of ending the save. On failure only the error text is shown, not the completion
        ' message.
        Dim zipfile As String = folderPath & ".zip"

        '/*** フォルダをzip圧縮
        Try

            Using zip As Ionic.Zip.ZipFile = New Ionic.Zip.ZipFile()
                '/*** 日本語ファイル名をzip内で正常化
                zip.AlternateEncoding = System.Text.Encoding.GetEncoding("shift_jis")
                zip.AlternateEncodingUsage = Ionic.Zip.ZipOption.AsNecessary
                '/*** 圧縮形式を記録するモード
                zip.CompressionLevel = Ionic.Zlib.CompressionLevel.None
                zip.UseZip64WhenSaving = Ionic.Zip.Zip64Option.AsNecessary
                zip.ZipErrorAction = Ionic.Zip.ZipErrorAction.Skip
                zip.AddDirectory(folderPath)
                zip.Save(zipfile)
            End Using
        Catch ex As Exception
            Dim s As String = "ZIP圧縮に失敗しました。" & vbCrLf & ex.Message
            If bBatch Then
                Console.WriteLine(s)
            Else
                Me.TextBox1.Text = s
            End If
            Exit Sub
        End Try

        Dim s2 As String = "フォルダのZIP圧縮完了"
        If bBatch Then
            Console.WriteLine(s2)
        Else
            Me.TextBox1.Text &= vbCrLf & s2
        End If
    End Sub

    Private Sub btnClipInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClipInfo.Click
        '/*** クリップボードへテキストを流し込む
        Clipboard.SetText(GetClipboardText())
    End Sub

    Private Sub btnClipFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClipFile.Click
        '/*** クリップボードへテキストを流し込む
        Clipboard.SetText(GetFilter(ini.DefaultFilter))
    End Sub

    ''' <summary>
    ''' Open and close brackets listed in matching positions. GetTitleNum turns every open one into
    ''' "(" and every close one into ")". TrimKakko keeps its own list in its Select Case.
    ''' </summary>
    Private kakkoA As String = ("<[{［｛（〔〈《【＜≪")
    Private kakkoB As String = (">]}］｝）〕〉》】＞≫")
    ''' <summary>
    ''' True while MakeInputList or MakeInputListArchive builds the grid table.
    ''' </summary>
    Public bBusy As Boolean = False

    ''' <summary>
    ''' Rewrites a title so that a volume number stands alone and is formatted with fmt. A one- or
    ''' two-digit number before 巻 is split off, dropping a 第 in front of it. Spaces are collapsed,
    ''' all brackets become ASCII parentheses with spaces outside, and a space goes before each
    ''' dash. With bWide, trailing digits are split from words. Finally the first bare or
    ''' parenthesised number from 1 to 99 is formatted. Example: "ABC第3巻上" with fmt "00" becomes
    ''' "ABC 3 上" and then "ABC 03 上".
    ''' </summary>
    Private Function GetTitleNum(ByVal text As String, ByVal bWide As Boolean, ByVal fmt As String) As String
        '/*** "巻"で区切って処理する場合
        If text.Contains("巻") Then
            Dim EachChar As String
            Dim aar() As String = text.Split("巻")

            ' Only the first piece that ends in one or two digits is used. The text is rebuilt
            ' with a space in place of the 巻 right after that piece and 巻 kept everywhere else, so
            ' {"ABC第3", "上"} gives "ABC 3 上". A piece with three or more trailing digits is left
            ' alone.
            For i As Integer = 0 To aar.Length - 1
                Dim a As String = aar(i)

                Dim pre As String = ""

                Do Until a = ""
                    EachChar = a.Substring(a.Length - 1, 1)

                    '/*** 末尾が数字ならば
                    If IsNumeric(EachChar) = False Then
                        Exit Do
                    End If
                    pre = EachChar & pre

                    a = a.Substring(0, a.Length - 1)
                Loop

                '//集められた数値i if (N > 0 & N <= 99) Then に自動変換
                If pre.Length <= 2 And pre.Length > 0 Then
                    text = ""

                    '/*** text を再生
                    For j As Integer = 0 To aar.Length - 1

                        If j > 0 Then
                            If j = i + 1 Then
                                text &= " "
                            Else
                                text &= "巻"
                            End If
                        End If

                        If j = i Then
                            '/*** 対象文字列
                            If a.Length > 1 Then
                                If a.Substring(a.Length - 1, 1) = "第" Then
                                    a = a.Substring(0, a.Length - 1)
                                End If
                            End If
                            text &= a & " " & pre
                        Else
                            '/*** その他の文字列
                            text &= aar(j)
                        End If
                    Next
                    Exit For
                End If

            Next
        End If
        '/*** 空白を単体に
        Do Until text.Contains("  ") = False
            text = text.Replace("  ", " ")
        Loop

        '/*** 括弧の正常化 ()
        Dim c As String
        '/*** 開括弧を統一
        For Each c In kakkoA
            text = text.Replace(c, "(")
        Next
        '/*** 閉括弧を統一
        For Each c In kakkoB
            text = text.Replace(c, ")")
        Next
        '/*** (の前後に空白挿入
        text = text.Replace("(", " (")
        text = text.Replace("( ", "(")
        '/*** )の前後に空白挿入
        text = text.Replace(")", ") ")
        text = text.Replace(" )", ")")

        '/*** ダッシュの前に空白 ―
        text = text.Replace("―", " ―")
        text = text.Replace(ChrW(&H3000), " ")

        '/*** 空白を単体に
        Do Until text.Contains("  ") = False
            text = text.Replace("  ", " ")
        Loop


        '/*** "(Num)"の処理
        If bWide Then
            If text = "" Then GoTo AllNextProc
            Dim aar() As String = text.Split(" ")

            '/*** "(Num)" 一行検査
            For i As Integer = 0 To aar.Length - 1
                Dim a As String = aar(i)
                If a = "" Then Continue For
                If IsNumeric(a) Then Continue For

                For Each c In kakkoA
                    If a.Substring(0, 1) = c Then
                        Continue For
                    End If
                Next

                Dim pre As String = ""
                Do Until a = ""
                    Dim EachChar As String = a.Substring(a.Length - 1, 1)
                    '/*** 末尾が数字ならば
                    If IsNumeric(EachChar) = False Then
                        Exit Do
                    End If
                    pre = EachChar & pre

                    a = a.Substring(0, a.Length - 1)
                Loop

                '//集められた数値i if (N > 0 & N <= 99) Then に自動変換
                If pre.Length <= 2 And pre.Length > 0 Then
                    If aar(i) = "" And pre <> "" Then
                        aar(i) = StrConv(pre, VbStrConv.Narrow)
                    ElseIf aar(i) <> "" And pre <> "" Then
                        aar(i) = a & " " & StrConv(pre, VbStrConv.Narrow)
                    End If
                End If
            Next

            text = ""
            For i As Integer = 0 To aar.Length - 1
                If i > 0 Then text &= " "
                text &= aar(i)
            Next

        End If

AllNextProc:

        ' Only the first number token is formatted. "(n)" or a bare n from 1 to 99 becomes
        ' N.ToString(fmt), so "(3)" with fmt "00" gives "03" and the parentheses go. A
        ' parenthesised number outside that range is kept but still ends the search; a bare one
        ' outside the range does not. Every token is rejoined with a leading space, which the
        ' final Trim removes.
        Dim text2 As String = ""
        Dim bolNumFind As Boolean = False

        Dim strArray() As String = text.Split(" ")
        For Each s As String In strArray
            If bolNumFind = False AndAlso s.Length >= 3 AndAlso s.Substring(0, 1) = "(" AndAlso s.Substring(s.Length - 1, 1) = ")" AndAlso IsNumeric(s.Substring(1, s.Length - 2)) Then
                Dim N As Integer = Val(StrConv(s.Substring(1, s.Length - 2), VbStrConv.Narrow))
                If N > 0 And N < 100 Then
                    text2 &= " " & N.ToString(fmt)
                    bolNumFind = True
                Else
                    text2 &= " " & s
                End If
                bolNumFind = True
            ElseIf bolNumFind = False AndAlso s.Length >= 1 AndAlso IsNumeric(s) Then
                Dim N As Integer = Val(StrConv(s, VbStrConv.Narrow))
                If N > 0 And N < 100 Then
                    text2 &= " " & N.ToString(fmt)
                    bolNumFind = True
                Else
                    text2 &= " " & s
                End If
            Else
                text2 &= " " & s
            End If
        Next

        '/*** ダッシュの前に空白 ―
        text2 = text2.Replace(" ―", "―")

        '/*** 空白を単体に
        Do Until text.Contains("  ") = False
            text = text.Replace("  ", " ")
        Loop

        Return text2.Trim

    End Function

    Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    ''' <summary>
    ''' Removes bracketed parts from a title, one character at a time. Text outside brackets is
    ''' copied. Text inside is collected and, at a closing bracket, written back with its brackets
    ''' only when bVol is set and the content without 巻 is numeric or 上, 中, 下 or 天, or the content
    ''' is exactly 地. Bracket kinds are not paired and nesting is not tracked. Text after an
    ''' unclosed open bracket is dropped. Example: "Title (2巻) [Extra]" gives "Title (2巻)".
    ''' </summary>
    Public Shared Function TrimKakko(ByVal AText As String, ByVal bVol As Boolean) As String
        Dim bBegin As Boolean = False
        Dim AResult As String = ""
        Dim ABefore As String = ""
        Dim AWork As String = ""
        Dim AAfter As String = ""

        Dim c1 As String
        Dim bUse As Boolean = False

        If AText Is Nothing Then Return ""
        If AText.Length = 0 Then Return ""

        For Each c As String In AText
            Select Case c
                Case "("
                    GoTo BEGIN_KAKKO

                Case "["
                    GoTo BEGIN_KAKKO

                Case "{"
                    GoTo BEGIN_KAKKO

                Case "［"
                    GoTo BEGIN_KAKKO

                Case "｛"
                    GoTo BEGIN_KAKKO

                Case "（"
                    GoTo BEGIN_KAKKO

                Case "〔"
                    GoTo BEGIN_KAKKO

                Case "〈"
                    GoTo BEGIN_KAKKO

                Case "《"
                    GoTo BEGIN_KAKKO

                Case "【"
                    GoTo BEGIN_KAKKO

                Case "＜"
                    GoTo BEGIN_KAKKO

                Case "≪"
                    GoTo BEGIN_KAKKO

                Case ")"
                    GoTo END_KAKKO

                Case "]"
                    GoTo END_KAKKO

                Case "}"
                    GoTo END_KAKKO

                Case "］"
                    GoTo END_KAKKO

                Case "｝"
                    GoTo END_KAKKO

                Case "）"
                    GoTo END_KAKKO

                Case "〕"
                    GoTo END_KAKKO

                Case "〉"
                    GoTo END_KAKKO

                Case "》"
                    GoTo END_KAKKO

                Case "】"
                    GoTo END_KAKKO

                Case "＞"
                    GoTo END_KAKKO

                Case "≫"
                    GoTo END_KAKKO

                Case Else
                    GoTo NOT_KAKKO
            End Select

BEGIN_KAKKO:
            bBegin = True
            ABefore = c
            Continue For
            '/*** 括弧終始
END_KAKKO:
            bBegin = False
            AAfter = c
            c1 = AWork.Replace("巻", "")

            ' A closing bracket with no open one before it finds AWork empty, which is not
            ' numeric, so the stray bracket is dropped.
            If (bVol And (IsNumeric(c1) Or c1 = "上" Or c1 = "中" Or c1 = "下" Or c1 = "天" Or AWork = "地")) Then
                '/*** 条件を満たす括弧のみ書き出し
                AResult &= ABefore & AWork & AAfter
            End If
            AWork = ""
            Continue For

NOT_KAKKO:
            If bBegin = False Then
                AResult &= c
            Else
                '/*** 括弧内文字列
                AWork &= c
            End If
        Next

        ' One Replace pass per kind of space tidies the gap left where a bracketed part was
        ' removed.
        AResult = AResult.Replace("  ", " ")
        AResult = AResult.Replace("　　", "　")
        Return Microsoft.VisualBasic.Trim$(AResult)
    End Function

    Private Sub btnSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetting.Click
        '/*** ダイアログ入力プロセス

        Dim a As New frmSetting

        ' The settings are saved as soon as the dialog returns True. The PDF check repeats first
        ' so a missing library turns the option off before it is saved. The adult text is
        ' refreshed because its texts may have changed.
        If a.ShowDlg(Me, ini) Then
            If ini.DefaultPDFInfo = True Then
                If CPDFInfo.ExistsiTextSharp() = False Then
                    '//PDFへの情報付加機能無し
                    ini.DefaultPDFInfo = False
                End If
            End If
            ini.Save(YenMark(GetAppPath()) & DEFAULT_INI)
            chkAdult_CheckedChanged(Nothing, Nothing)
        End If
        a.Dispose()
        SetCursor()
    End Sub


    Private Sub chkAdult_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAdult.CheckedChanged
        If chkAdult.Checked Then
            txtAdult.Text = ini.Default18KinText
        Else
            txtAdult.Text = ini.DefaultIppanText
        End If
        SetCursor()
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        System.Diagnostics.Process.Start(txtUrl.Text)
        SetCursor()
    End Sub

    Private Sub txtIsbn_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIsbn.GotFocus
        txtIsbn.SelectAll()
    End Sub

    Private Sub txtIsbn_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtIsbn.MouseClick
        txtIsbn.SelectAll()
    End Sub

    Private Sub chkCCode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCCode.CheckedChanged
        ' Unchecking clears and locks the C-code box, so searches and templates then use no
        ' C-code.
        If chkCCode.Checked = False Then txtCCode.Text = ""
        txtCCode.Enabled = chkCCode.Checked
        txtIsbn.Focus()
    End Sub

    Private Sub txtIsbn_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtIsbn.KeyPress
        ' Any key in the ISBN box clears the C-code, so a new ISBN is not searched with the
        ' previous book's code.
        txtCCode.Text = ""
    End Sub

    ''' <summary>
    ''' Returns the focus to the ISBN box with its text selected, ready for the next entry, and
    ''' restores the normal cursor. Exceptions are ignored, so this final step never fails its
    ''' caller.
    ''' </summary>
    Private Sub SetCursor()
        Try
            If chkCCode.Checked Then
                txtCCode.SelectAll()
                txtIsbn.Focus()
                txtIsbn.SelectAll()
            Else
                txtIsbn.Focus()
                txtIsbn.SelectAll()
            End If
            Me.BringToFront()
            Windows.Forms.Cursor.Current = Cursors.Default
            Me.Cursor = Cursors.Default
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmbCategory_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCategory.SelectedIndexChanged
        SetCursor()
    End Sub

    ''' <summary>
    ''' Finds an ISBN barcode in a folder, archive or PDF. It checks the zbarimg path, picks the
    ''' read mode from the extension, probes the archive DLL with Arc.GetVersion and lists the image
    ''' entries into gridDir. It then reads up to BarcodeMaxLimit rows from each end, redraws each
    ''' image into a 24-bit bitmap, saves it as a temporary JPEG and runs zbarimg on it. Returns
    ''' True at the first image that yields an ISBN, with isbn and ccode set.
    ''' </summary>
    Public Function ImageToBarcode(ByVal arcfile As String, ByRef isbn As String, ByRef ccode As String) As Boolean
        Dim FileReadMode As eFileMode

        If System.IO.File.Exists(ini.ZbarImg) = False Then
            Dim s As String = "zbarimg.exeが見つからないため、バーコードを取得できませんでした。" & vbCrLf & "以下のサイトから入手して下さい。" & vbCrLf & "http://zbar.sourceforge.net/"
            If bBatch = True Then
                Console.WriteLine(s)
            Else
                TextBox1.Text = s
            End If
            Return False
        End If

        Dim arcExtension As String = Path.GetExtension(arcfile)
        FileReadMode = eFileMode.Dir

        Select Case arcExtension.ToLower
            Case ".lzh", ".zip", ".rar", ".7z", ".pdf"
                Dim DLLName As String = ""
                Select Case arcExtension.ToLower
                    Case ".lzh"
                        FileReadMode = eFileMode.Lha
                        DLLName = "UnLha32.dll"
                    Case ".zip"
                        FileReadMode = eFileMode.Zip
                        DLLName = "UnZip32.dll"
                    Case ".rar"
                        FileReadMode = eFileMode.Rar
                        DLLName = "UnRar32.dll"
                    Case ".7z"
                        FileReadMode = eFileMode.SevenZip
                        DLLName = "7-Zip32.dll"
                    Case ".lrf"
                        FileReadMode = eFileMode.LRF
                        DLLName = "CLRFdump"
                    Case ".pdf"
                        FileReadMode = eFileMode.PDF
                        If System.IO.File.Exists(YenMark(GetAppPath()) & ITEXTSHARPDLL) = False Then
                            Dim s As String = "iTextSharp.dllが見つからないため、画像を取得できませんでした。" & vbCrLf & "以下のサイトから入手して下さい。" & vbCrLf & "http://sourceforge.jp/projects/sfnet_itextsharp/"
                            If bBatch = True Then
                                Console.WriteLine(s)
                            Else
                                TextBox1.Text = s
                            End If
                            Return False
                        End If
                End Select
                Try
                    ' Calling GetVersion only probes whether the DLL for this mode loads. A
                    ' failure is reported with the DLL name and ends the scan.
                    Arc.GetVersion(FileReadMode)
                Catch ex As Exception
                    Dim s As String = DLLName & "にアクセス出来ないため、画像を解凍できませんでした。" & vbCrLf & "以下のサイトから入手して下さい。" & vbCrLf & "http://www.madobe.net/archiver/index.html"
                    If bBatch = True Then
                        Console.WriteLine(s)
                    Else
                        TextBox1.Text = s
                    End If

                    Return False
                End Try
                MakeInputListArchive(FileReadMode, arcfile, (arcExtension.ToLower = ".pdf"))
            Case Else
                ' Dir with FileAttribute.Normal returns "" for a folder path, so that input is
                ' read as a folder of images. Callers pass only existing paths, so any other
                ' result means an unsupported plain file.
                If Dir(arcfile, FileAttribute.Normal) = "" Then
                    FileReadMode = eFileMode.Dir
                    MakeInputList(arcfile, False)
                Else
                    Return False
                End If
        End Select

        ' The outputs are cleared only here, after listing, so the early returns above leave the
        ' caller's values as they were.
        isbn = ""
        ccode = ""

        If gridDir.RowCount = 0 Then Return False

        Dim s2 As String = "画像からバーコードを取得中です。"
        If bBatch Then
            Console.WriteLine(s2)
        Else
            TextBox1.Text = s2
        End If
        Me.Refresh()
        Application.DoEvents()


        Dim bRevOrder As Integer
        For bRevOrder = 0 To 1
            Dim iStart As Integer = 0
            ' Each pass reads at most BarcodeMaxLimit rows from one end, and the second pass
            ' starts from the other end. With 100 rows, a limit of 5 and no reverse setting, rows
            ' 0 to 4 are read, then rows 99 down to 95.
            Dim iEnd As Integer = Math.Min(gridDir.RowCount - 1, ini.BarcodeMaxLimit - 1)
            Dim iStep As Integer = 1

            ' Xor with the pass number flips the direction on the second pass; with the reverse
            ' setting on, the first pass starts at the last row. When there are fewer than twice
            ' the limit of rows, the two passes overlap and some images are read twice.
            If (ini.bBarcodeReverse Xor IIf(bRevOrder = 0, False, True)) Then
                iStart = gridDir.RowCount - 1
                iEnd = Math.Max(0, gridDir.RowCount - ini.BarcodeMaxLimit)
                iStep = -1
            End If
            For i As Integer = iStart To iEnd Step iStep
                If i < 0 Or i >= gridDir.RowCount Then Continue For
                Dim targetRow As System.Windows.Forms.DataGridViewRow = gridDir.Rows(i)
                If bBatch Then Console.WriteLine(targetRow.Cells(CELL_FILE).Value & " を判定")

                ' ReadImage uses the Path, File and Size cells. Nothing, meaning an unsupported or
                ' unreadable entry, skips the row.
                Dim ReadImageBmp As Bitmap = ReadImage(FileReadMode, arcfile, targetRow.Cells(CELL_PATH).Value, targetRow.Cells(CELL_FILE).Value, targetRow.Cells(CELL_SIZE).Value, Val(targetRow.Cells(CELL_ROTATE).Value), Me.Handle)
                If ReadImageBmp Is Nothing Then Continue For
                '/*** いったんファイルに保存してから判定
                Dim tempfile As String = YenMark(Path.GetTempPath) & "isbn_titler_temp.jpg"
                Try
                    Dim srcRect As System.Drawing.Rectangle
                    Dim destRect As System.Drawing.Rectangle
                    srcRect = New System.Drawing.Rectangle(0, 0, ReadImageBmp.Width, ReadImageBmp.Height)
                    destRect = New System.Drawing.Rectangle(0, 0, ReadImageBmp.Width, ReadImageBmp.Height)
                    ' Images taller than PRE_RESIZE are scaled to that height, keeping their
                    ' proportions, so 2000×30000 becomes 1000×15000.
                    If srcRect.Height > PRE_RESIZE Then
                        Dim bairitsu As Single = PRE_RESIZE / srcRect.Height
                        destRect = New System.Drawing.Rectangle(0, 0, (srcRect.Width * bairitsu), PRE_RESIZE)
                    End If

                    ' Redrawing into a 24-bit RGB bitmap gives SaveImage plain RGB pixels whatever
                    ' the source format was. Errors while converting or saving are ignored.
                    Dim rgbBmp As New Bitmap(destRect.Width, destRect.Height, Imaging.PixelFormat.Format24bppRgb)
                    Dim g As System.Drawing.Graphics = Graphics.FromImage(rgbBmp)
                    g.DrawImage(ReadImageBmp, destRect, srcRect, GraphicsUnit.Pixel)
                    g.Dispose()

                    CImageConv.SaveImage(tempfile, rgbBmp, CImageConv.eMime.JPEG, 80, 24, CImageConv.eディザ.ディザなし)
                    rgbBmp.Dispose()
                Catch ex As Exception
                End Try
                ReadImageBmp.Dispose()

                Try
                    ' An exception from zbarimg counts as no result and clears both outputs.
                    GetZbarimg(tempfile, isbn, ccode)
                Catch ex As Exception
                    isbn = ""
                    ccode = ""
                End Try
                If System.IO.File.Exists(tempfile) Then
                    System.IO.File.Delete(tempfile)
                End If
                If isbn <> "" Then
                    Dim m As String = "バーコード取得完了" & vbCrLf & "ISBN= " & isbn & vbCrLf & "C-CODE= " & ccode
                    If bBatch Then
                        Console.WriteLine(m)
                    Else
                        TextBox1.Text = m
                    End If
                    Me.Refresh()
                    Application.DoEvents()

                    Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' Runs zbarimg quietly on one image and parses its standard output. The output is read to the
    ''' end before WaitForExit, so a full pipe cannot stall the child process. Lines containing
    ''' "EAN-13:" followed by one of the listed ISBN prefixes set isbn, and lines with 191 or 192
    ''' set ccode; the last match of each wins. Example: "EAN-13:9784061234567" and
    ''' "EAN-13:1920093016008" give isbn "9784061234567" and ccode "1920093016008".
    ''' </summary>
    Sub GetZbarimg(ByVal file As String, ByRef isbn As String, ByRef ccode As String)
        Dim pi1 As New System.Diagnostics.ProcessStartInfo
        pi1.FileName = ini.ZbarImg
        pi1.CreateNoWindow = True
        pi1.RedirectStandardInput = False
        pi1.RedirectStandardOutput = True
        pi1.UseShellExecute = False
        pi1.Arguments = " -q """ & file & """"

        Dim p1 As System.Diagnostics.Process = System.Diagnostics.Process.Start(pi1)
        Dim s As String = p1.StandardOutput.ReadToEnd()
        System.Console.WriteLine(s)
        p1.WaitForExit()
        p1.Dispose()


        ' Removing LF leaves CR as the only line break. Output with no CR is checked as a single
        ' candidate, and ccode is not touched.
        s = s.Replace(vbLf, "")
        '/*** EAN13-ISBN
        If s.Contains(vbCr) Then
            Dim ar() As String = s.Split(vbCr)
            s = ""
            '/*** EAN13-ISBN
            For Each i As String In ar
                If i.Contains("EAN-13:978") Or i.Contains("EAN-13:979") Or i.Contains("EAN-13:49") Or i.Contains("EAN-13:45") Then
                    isbn = i.Replace("EAN-13:", "")
                End If
            Next
            For Each i As String In ar
                If i.Contains("EAN-13:191") Or i.Contains("EAN-13:192") Then
                    ccode = i.Replace("EAN-13:", "")
                End If
            Next
        Else
            If s.Contains("EAN-13:978") Or s.Contains("EAN-13:979") Or s.Contains("EAN-13:49") Or s.Contains("EAN-13:45") Then
                isbn = s.Replace("EAN-13:", "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns a copy of one listed image as a Bitmap, or Nothing. Folder mode skips .pbm, .pgm and
    ''' .ppm. PDF mode reads only entries whose names start with "I", using the PDF fields of this
    ''' form. Archive mode asks the Arc DLL for the bytes.
    ''' </summary>
    Private Function ReadImage(ByVal fileMode As eFileMode, ByVal OpenPath As String, ByVal rPath As String, ByVal rFilename As String, ByVal rSize As Integer, ByVal rot As Integer, ByVal hWnd As System.IntPtr) As Bitmap
        Dim ret As Bitmap = Nothing

        Select Case fileMode
            Case eFileMode.Dir
                If Strings.LCase(Path.GetExtension(rFilename)) = ".pbm" Then
                    Exit Function
                ElseIf Strings.LCase(Path.GetExtension(rFilename)) = ".pgm" Or Strings.LCase(Path.GetExtension(rFilename)) = ".ppm" Then
                    Exit Function
                Else
                    ' The image is copied off the stream, which closes here; an unreadable file
                    ' gives Nothing.
                    Try
                        Using ImageFS As New FileStream(YenMark(OpenPath) & rFilename, IO.FileMode.Open, FileAccess.Read), img As Image = Image.FromStream(ImageFS)
                            ret = New Bitmap(img)
                        End Using
                    Catch ex As Exception
                    End Try
                End If
            Case eFileMode.PDF
                If rFilename.Substring(0, 1) = "I" Then
                    '/*** フォルダパスにはページ番号が入る
                    ret = CPDFdump_iTextSharp.GetImage(OpenPath, rFilename, rSize, PdfRotate, PdfFaxlevel, colBackColor)
                End If

            Case Else
                '// まず、パスを含めて探し、ダメならパスを無視して探す
                Dim arcdata() As Byte = Nothing
                ' Three lookups are tried in turn: path and name passed separately, then the
                ' joined name with a backslash, then the same with forward slashes. Together they
                ' cover both separators.
                arcdata = Arc.GetArchiveMem(fileMode, hWnd, OpenPath, rPath, rFilename, rSize, bZipKakko)
                If arcdata Is Nothing Then
                    Dim a As String = rFilename
                    If rPath <> "" Then a = rPath & "\" & rFilename
                    arcdata = Arc.GetArchiveMem(fileMode, hWnd, OpenPath, "", a, rSize, bZipKakko)
                    If arcdata Is Nothing Then
                        a = a.Replace("\", "/")
                        arcdata = Arc.GetArchiveMem(fileMode, hWnd, OpenPath, "", a, rSize, bZipKakko)
                    End If
                End If

                If arcdata Is Nothing Then Return ret

                Try
                    ' As in folder mode, the pixels are copied into a new Bitmap so the memory
                    ' stream can be closed.
                    Dim img_ms As New System.IO.MemoryStream(arcdata)
                    Using img As Image = Image.FromStream(img_ms)
                        ret = New Bitmap(img)
                    End Using
                    img_ms.Close()
                    img_ms.Dispose()
                Catch ex As Exception
                    Return ret
                End Try

        End Select

        Return ret
    End Function

    ''' <summary>
    ''' Lists a folder's image files, one extension pattern at a time, into a fresh table and binds
    ''' it to gridDir. The names carry no folder part, so Path stays empty and ReadImage joins each
    ''' name with the folder. SetTable sorts the rows, so the pattern order does not matter.
    ''' </summary>
    Sub MakeInputList(ByVal rFolder As String, ByVal bPdf As Boolean)

        bBusy = True
        Dim dbDir As DataTable = MakeGrid()
        Dim s = Dir(YenMark(rFolder) & "*.jpg", FileAttribute.Normal)

        Do Until s = ""
            AddGrid(dbDir, s, GetFileSize(YenMark(rFolder) & s), "", bPdf)
            s = Dir()
        Loop
        s = Dir(YenMark(rFolder) & "*.jpeg", FileAttribute.Normal)
        Do Until s = ""
            AddGrid(dbDir, s, GetFileSize(YenMark(rFolder) & s), "", bPdf)
            s = Dir()
        Loop

        s = Dir(YenMark(rFolder) & "*.png", FileAttribute.Normal)
        Do Until s = ""
            AddGrid(dbDir, s, GetFileSize(YenMark(rFolder) & s), "", bPdf)
            s = Dir()
        Loop
        s = Dir(YenMark(rFolder) & "*.bmp", FileAttribute.Normal)
        Do Until s = ""
            AddGrid(dbDir, s, GetFileSize(YenMark(rFolder) & s), "", bPdf)
            s = Dir()
        Loop

        s = Dir(YenMark(rFolder) & "*.gif", FileAttribute.Normal)
        Do Until s = ""
            AddGrid(dbDir, s, GetFileSize(YenMark(rFolder) & s), "", bPdf)
            s = Dir()
        Loop
        s = Dir(YenMark(rFolder) & "*.giff", FileAttribute.Normal)
        Do Until s = ""
            AddGrid(dbDir, s, GetFileSize(YenMark(rFolder) & s), "", bPdf)
            s = Dir()
        Loop

        s = Dir(YenMark(rFolder) & "*.tif", FileAttribute.Normal)
        Do Until s = ""
            AddGrid(dbDir, s, GetFileSize(YenMark(rFolder) & s), "", bPdf)
            s = Dir()
        Loop
        s = Dir(YenMark(rFolder) & "*.tiff", FileAttribute.Normal)
        Do Until s = ""
            AddGrid(dbDir, s, GetFileSize(YenMark(rFolder) & s), "", bPdf)
            s = Dir()
        Loop

        SetTable(gridDir, dbDir)
        bBusy = False
    End Sub

    Function GetFileSize(ByRef fp As FileStream) As UInt32
        Return fp.Length
    End Function

    Function GetFileSize(ByVal Filename As String) As UInt32
        Dim d As New IO.FileInfo(Filename)
        Return d.Length
    End Function

    Sub MakeInputListArchive(ByVal newArcMode As Arc.eArcMode, ByVal arcFile As String, ByVal bPdf As Boolean)
        '// 書庫名の取得
        '// とれない場合は終了

        Dim obj As Object = Arc.GetArchiveList(newArcMode, Me.Handle, arcFile)

        ' Arc.GetArchiveList returns either an error text or an ArrayList of entries. The type
        ' name is what tells them apart, and an error text is shown and ends the listing.
        If obj.GetType.ToString.Contains("String") Then
            If bBatch Then
                Console.WriteLine(obj)
            Else
                MsgBox(obj, MsgBoxStyle.Exclamation)
            End If
            Exit Sub
        End If

        bBusy = True

        Dim dbDir As DataTable = MakeGrid()
        Dim retStr As String = ""

        For Each dbINDIVIDUALINFO As Arc.INDIVIDUALINFO In CType(obj, ArrayList)
            retStr = dbINDIVIDUALINFO.szFileName

            ' Only image extensions are listed, each with its uncompressed size from the archive
            ' entry.
            Select Case LCase(System.IO.Path.GetExtension(retStr))
                Case ".jpg", ".jpeg", ".png", ".bmp", ".tif", ".tiff", ".gif", ".giff"
                Case Else
                    Continue For
            End Select
            AddGrid(dbDir, retStr, dbINDIVIDUALINFO.dwOriginalSize, "", bPdf)
        Next

        SetTable(gridDir, dbDir)
        bBusy = False
    End Sub

    Function MakeGrid() As DataTable
        Dim tbl As New DataTable("InputData")

        ' The column order must match the CELL_ constants.
        tbl.Columns.Add("Fig", Type.GetType("System.Boolean"))
        tbl.Columns.Add("File", Type.GetType("System.String"))
        tbl.Columns.Add("TOC", Type.GetType("System.String"))
        tbl.Columns.Add("Path", Type.GetType("System.String"))
        tbl.Columns.Add("Size", Type.GetType("System.UInt32"))
        tbl.Columns.Add("FigPath", Type.GetType("System.String"))
        tbl.Columns.Add("Rotate", Type.GetType("System.UInt32"))
        tbl.Columns.Add("SortFile", Type.GetType("System.String"))

        Return tbl
    End Function

    ''' <summary>
    ''' Splits the entry into a folder part (Path) and a file name. For a PDF entry, the name
    ''' without extension is split on "-". With more than two parts, the second sets the Fig flag by
    ''' comparison with a fixed value. With more than five, the fifth is moved to Rotate and
    ''' replaced by "0", so "a-b-c-d-90-e.jpg" gets rotation 90 and file "a-b-c-d-0-e.jpg", and
    ''' parts after the sixth are dropped.
    ''' </summary>
    Private Sub AddGrid(ByRef tbl As DataTable, ByVal rFilename As String, ByVal rLen As UInt32, ByVal rFigpath As String, ByVal bPdf As Boolean)
        Dim s As String = ""
        Dim rFile As String = IO.Path.GetFileName(rFilename)
        Dim rPath As String = IO.Path.GetDirectoryName(rFilename)
        Dim rFig As Boolean = False
        Dim rRot As Integer = 0

        If bPdf Then
            Dim ext As String = IO.Path.GetExtension(rFile)

            Dim rfile2 As String = IO.Path.GetFileNameWithoutExtension(rFile)
            Dim ar() As String = rfile2.Split("-")
            If ar.Length > 2 Then
                Dim l As Integer = Val(ar(1))
                rFig = (l = &H18)
            End If
            If ar.Length > 5 Then
                rRot = Val(ar(4))
                ar(4) = "0"
                rFile = ar(0) & "-" & ar(1) & "-" & ar(2) _
                     & "-" & ar(3) & "-" & ar(4) & "-" & ar(5) & ext
            End If
        End If
        ' The file name also goes in as SortFile; SetTable replaces it with the padded key.
        tbl.Rows.Add(rFig, rFile, s, rPath, rLen, rFigpath, rRot, rFile)
    End Sub

    ''' <summary>
    ''' Builds a natural-order sort key before binding. GetNumKeta gives the length of each digit
    ''' run in a name, the longest length at each run position across all rows is kept, and
    ''' GetSortedNumString pads each run to that width. "p2.jpg" and "p10.jpg" become "p02.jpg" and
    ''' "p10.jpg" and so sort in page order.
    ''' </summary>
    Sub SetTable(ByRef grid As DataGridView, ByRef tbl As DataTable)
        Dim maxNum() As Integer = {0}
        Dim mNum() As Integer
        For Each dbItem As DataRow In tbl.Rows
            mNum = GetNumKeta(dbItem(CELL_FILE))
            If maxNum.Length < mNum.Length Then
                ReDim Preserve maxNum(mNum.Length - 1)
            End If
            For n As Integer = 0 To mNum.Length - 1
                maxNum(n) = Math.Max(maxNum(n), mNum(n))
            Next
        Next

        For Each dbItem As DataRow In tbl.Rows
            dbItem(CELL_SORTFILE) = GetSortedNumString(dbItem(CELL_FILE), maxNum)
        Next

        With grid
            ' Layout is suspended and autosizing turned off while the grid is rebound and
            ' restyled; both are switched back on at the end.
            .SuspendLayout()
            .DataSource = Nothing

            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

            .AlternatingRowsDefaultCellStyle.BackColor = Color.AliceBlue
            .DataSource = tbl
            With .ColumnHeadersDefaultCellStyle
                .BackColor = Color.Navy
                .ForeColor = Color.White
                .Font = New Font(.Font, FontStyle.Bold)
            End With
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .EditMode = DataGridViewEditMode.EditOnEnter
            .ReadOnly = False
            .MultiSelect = True

            .RowHeadersVisible = False

            SetTableTitle(grid)

            Dim mySort As DataView
            mySort = tbl.DefaultView
            ' The grid is bound to the table, whose DefaultView this sorts by Path, then SortFile.
            ' This sets the row order that ImageToBarcode walks.
            mySort.Sort = "Path, SortFile ASC"

            .Columns("Path").HeaderCell.SortGlyphDirection = SortOrder.Ascending
            .Columns("SortFile").HeaderCell.SortGlyphDirection = SortOrder.Ascending
        End With
        With grid
            '/*** 無効化していた場合、有効化
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            .ResumeLayout(True)
        End With
    End Sub

    ''' <summary>
    ''' Sets the header texts in English or Japanese according to EN and right-aligns the numeric
    ''' columns. The SortFile column is hidden because it exists only for sorting.
    ''' </summary>
    Private Sub SetTableTitle(ByRef grid As DataGridView)
        With grid
            If EN Then
                .Columns(CELL_PIC).HeaderText = "Fig"
                .Columns(CELL_FILE).HeaderText = "File"
                .Columns(CELL_MEMO).HeaderText = "TOC"
                .Columns(CELL_PATH).HeaderText = "Path"
                .Columns(CELL_SIZE).HeaderText = "Size"
                .Columns(CELL_FIGPATH).HeaderText = "Aozora figure"
                .Columns(CELL_ROTATE).HeaderText = "Rotate"
            Else
                .Columns(CELL_PIC).HeaderText = "絵"
                .Columns(CELL_FILE).HeaderText = "ファイル"
                .Columns(CELL_MEMO).HeaderText = "目次"
                .Columns(CELL_PATH).HeaderText = "パス"
                .Columns(CELL_SIZE).HeaderText = "サイズ"
                .Columns(CELL_FIGPATH).HeaderText = "青空挿絵"
                .Columns(CELL_ROTATE).HeaderText = "回転"
            End If
            .Columns(CELL_SIZE).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(CELL_ROTATE).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(CELL_SORTFILE).HeaderText = "SortFile"
            .Columns(CELL_SORTFILE).Visible = False
        End With
    End Sub

    ''' <summary>
    ''' Returns the digit runs of txt in order, so "abc12de3" gives {"12", "3"}. Returns Nothing
    ''' when txt is Nothing, empty or has no digits.
    ''' </summary>
    Function NumList(ByVal txt As String) As String()
        If txt Is Nothing Then Return Nothing
        If txt.Length = 0 Then Return Nothing

        Dim ch As String
        Dim iPos As Integer = -1
        Dim retString() As String = Nothing
        Dim bNumFind As Boolean = False

        For Each ch In txt
            If IsNumeric(ch) Then
                If bNumFind = False Then
                    iPos += 1
                    ReDim Preserve retString(iPos)
                    retString(iPos) = ch
                    bNumFind = True
                Else
                    retString(iPos) &= ch
                End If
            Else
                bNumFind = False
            End If
        Next

        Return retString
    End Function

    ''' <summary>
    ''' Never returns an empty array. It starts with one "" and opens a new slot after each run, so
    ''' "p2.jpg" gives {"2", ""} and a name with no digits gives {""}. The extra "" is a zero-length
    ''' run, which leaves the per-position maxima in SetTable unchanged.
    ''' </summary>
    Function GetNumList(ByVal value As String) As String()
        Dim index As Integer = 0
        Dim retKazu As String() = {""}
        Dim ch As String
        For Each ch In value
            If IsNumeric(ch) Then
                retKazu(index) &= ch
            Else
                If retKazu(index) <> "" Then
                    index += 1
                    ReDim Preserve retKazu(index)
                    retKazu(index) = ""
                End If
            End If
        Next
        Return retKazu
    End Function

    ''' <summary>
    ''' Lengths of those runs, for example {1, 0} for "p2.jpg".
    ''' </summary>
    Function GetNumKeta(ByVal value As String) As Integer()
        Dim keta As Integer()
        Dim kazu As String() = GetNumList(value)
        ReDim keta(kazu.Length - 1)
        For num As Integer = 0 To keta.Length - 1
            keta(num) = kazu(num).Length
        Next
        Return keta
    End Function

    ''' <summary>
    ''' Copies value, replacing each digit run that fits a Long with the number zero-padded to the
    ''' width for its position. With widths {2, 0}, "p2.jpg" becomes "p02.jpg". Runs past the width
    ''' list get an empty format and are written without padding; runs too long for a Long are
    ''' written as they are.
    ''' </summary>
    Function GetSortedNumString(ByVal value As String, ByVal numKetars() As Integer) As String
        Dim ch As String
        Dim ret As String = ""
        Dim work As String = ""
        Dim numCount As Integer = 0
        Dim Longlng As Long
        For Each ch In value
            If IsNumeric(ch) Then
                work &= ch
            Else
                If work <> "" Then
                    '/*** 以下、Longに変換可能なら再整形 else 非処理
                    Longlng = 0
                    If Long.TryParse(work, Longlng) Then
                        Dim ketasu As String = ""
                        If numCount < numKetars.Length Then
                            '/*** 0を補う桁数
                            ketasu = New String("0"c, numKetars(numCount))
                        End If
                        ret &= CType(work, Long).ToString(ketasu)
                    Else
                        '/*** Longに変換出来なければスルー
                        ret &= work
                    End If
                    numCount += 1
                    work = ""
                End If
                ret &= ch
            End If
        Next
        Return ret
    End Function

    Private Sub chkRename_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRename.CheckedChanged
        ' The labels under the two search panels show whether a successful search also renames the
        ' file.
        If chkRename.Checked = True Then
            labFileNameRename.Text = "その後ファイルをリネーム"
            labBarCodeRename.Text = "その後ファイルをリネーム"
        Else
            labFileNameRename.Text = "リネームはしない"
            labBarCodeRename.Text = "リネームはしない"
        End If
    End Sub

    ''' <summary>
    ''' Records that the CAmazon instance delivered HTML: the busy flag drops and the text is kept
    ''' in AmazonHtml.
    ''' </summary>
    Private Sub Amazon_RecvHtmlString(ByRef s As String) Handles Amazon.RecvHtmlString
        bAmazonBusy = False
        AmazonHtml = s
    End Sub

    Private Sub labIsbn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labIsbn.Click

    End Sub

    ''' <summary>
    ''' Sets the shared bDocumentCompleted flag when a page has finished loading.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        bDocumentCompleted = True
    End Sub

End Class
