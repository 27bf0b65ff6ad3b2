''' <summary>
''' Shows a modal settings dialog over a Cini settings object. ShowDlg first keeps the object in
''' mIni and calls ViewINI to copy every setting into the controls. Only when the dialog closes with
''' OK does it copy the control values back into the caller's object, so Cancel leaves that object
''' untouched. The replacement list is kept in lstOkikae as "key=value" strings. The add, change and
''' delete handlers edit only those strings until OK rebuilds ini.Okikae from them.
''' </summary>
Public Class frmSetting
    Dim mIni As Cini

    Public Function ShowDlg(ByRef rOwner As Form, ByRef ini As Cini) As Boolean
        mIni = ini
        ' The tooltip lists the placeholder codes the filter text may contain, such as %a for
        ' author and %3 for ISBN-13.
        ToolTip1.SetToolTip(Me.txtFilter, _
                            "%g : 種類(コンボボックスで選択したもの)" & vbCrLf & _
                            "%w : 検索ワード(またはドラッグ＆ドロップしたファイル名)" & vbCrLf & _
                            "%a : 著者" & vbCrLf & _
                            "%t : タイトル" & vbCrLf & _
                            "%p : 出版社" & vbCrLf & _
                            "%d : 発行日" & vbCrLf & _
                            "%1 : ISBN-10" & vbCrLf & _
                            "%3 : ISBN-13" & vbCrLf & _
                            "%c : C-Code" & vbCrLf & _
                            "%s : 寸法" & vbCrLf & _
                            "%y : タイプ" & vbCrLf & _
                            "%8 : 年齢制限")
        ViewINI()
        ' Values are written back to the ini argument, not to mIni. After a reset, the fresh
        ' defaults reach the caller only through the controls, and only if OK is pressed.
        If Me.ShowDialog(rOwner) = Windows.Forms.DialogResult.OK Then

            ' If neither radio button is checked, IconDropMode keeps its previous value.
            If radFileName.Checked Then ini.IconDropMode = Cini.eDropMode.FileName
            If radBarCode.Checked Then ini.IconDropMode = Cini.eDropMode.BarCode
            ini.BarcodeMaxLimit = numBarcodeMaxLimit.Value
            ini.bBarcodeReverse = chkReverse.Checked
            ini.ZbarImg = txtZbarImg.Text
            ini.DefaultFilter = txtFilter.Text
            ini.DefaultFirstAuthor = chkFirst.Checked
            ini.DefaultRemoveAuthorSpace = chkRemoveAuthorSpace.Checked
            ini.DefaultTitleVolumn = chkVolumn.Checked
            ini.DefaultTitleVolumnWide = chkVolumnWide.Checked
            ini.DefaultTitleVolumnFormat = txtVolumnFormat.Text
            ini.DefaultRemoveTitleKakko = chkTrimKakko.Checked
            ini.Default18KinText = txt18Kin.Text
            ini.DefaultIppanText = txtIppan.Text
            ini.DefaultAutoEnd = chkAutoEnd.Checked
            ini.DefaultPDFInfo = chkDefaultPDFInfo.Checked
            ini.DefaultPDFBackup = chkDefaultPDFBackup.Checked
            ini.DefaultDetails = chkDetails.Checked
            ini.Default18Over = rad18Over.Checked
            ini.bAutoClipboard = chkAutoClipboard.Checked
            ini.bClipFile = chkClipFile.Checked
            ini.bStripbooks = chkStripbooks.Checked
            ini.bFolderZip = chkFolderZip.Checked
            ini.bProxy = chkProxy.Checked
            ini.ProxyUrl = txtProxyUrl.Text
            ini.ProxyPort = txtProxyPort.Text
            ini.ProxyID = txtProxyId.Text
            ini.ProxyPW = txtProxyPw.Text
            ini.bOkikae = chkOkikae.Checked
            ' The list is cleared and rebuilt from the list box, so removals and edits made in the
            ' dialog replace the old entries entirely.
            ini.Okikae.Clear()
            Dim aa() As String
            Dim sTxt As String
            For intCnt As Integer = 0 To lstOkikae.Items.Count - 1
                sTxt = lstOkikae.Items(intCnt)
                ' The add and change handlers strip "=" from both parts, so each item has exactly
                ' one separator. aa(0) is the key and aa(1) the value; for example "巻=Vol" gives
                ' key 巻 and value Vol.
                aa = sTxt.Split("=")
                ini.Okikae.Add(New Cini.COkikae(aa(0), aa(1)))
            Next intCnt
            Return True
        Else
            Return False
        End If
    End Function
    Private Sub ViewINI()
        ' Each radio button is set from a comparison. An IconDropMode matching neither value
        ' leaves both unchecked.
        radFileName.Checked = mIni.IconDropMode = Cini.eDropMode.FileName
        radBarCode.Checked = mIni.IconDropMode = Cini.eDropMode.BarCode
        numBarcodeMaxLimit.Value = mIni.BarcodeMaxLimit
        chkReverse.Checked = mIni.bBarcodeReverse
        txtZbarImg.Text = mIni.ZbarImg
        txtFilter.Text = mIni.DefaultFilter
        chkFirst.Checked = mIni.DefaultFirstAuthor
        chkRemoveAuthorSpace.Checked = mIni.DefaultRemoveAuthorSpace
        chkVolumn.Checked = mIni.DefaultTitleVolumn
        chkVolumnWide.Checked = mIni.DefaultTitleVolumnWide
        txtVolumnFormat.Text = mIni.DefaultTitleVolumnFormat
        chkTrimKakko.Checked = mIni.DefaultRemoveTitleKakko
        txt18Kin.Text = mIni.Default18KinText
        txtIppan.Text = mIni.DefaultIppanText
        chkAutoEnd.Checked = mIni.DefaultAutoEnd
        chkDefaultPDFInfo.Checked = mIni.DefaultPDFInfo
        chkDefaultPDFBackup.Checked = mIni.DefaultPDFBackup
        chkDetails.Checked = mIni.DefaultDetails
        rad18Over.Checked = mIni.Default18Over
        ' Setting rad18Under explicitly makes sure one of the pair is checked even when rad18Over
        ' is already False.
        rad18Under.Checked = Not mIni.Default18Over
        chkAutoClipboard.Checked = mIni.bAutoClipboard
        chkClipFile.Checked = mIni.bClipFile
        chkStripbooks.Checked = mIni.bStripbooks
        chkFolderZip.Checked = mIni.bFolderZip
        chkProxy.Checked = mIni.bProxy
        txtProxyUrl.Text = mIni.ProxyUrl
        txtProxyPort.Text = mIni.ProxyPort
        txtProxyId.Text = mIni.ProxyID
        txtProxyPw.Text = mIni.ProxyPW
        chkOkikae.Checked = mIni.bOkikae
        ' Clearing the text boxes and disabling Delete and Change resets the editor, because the
        ' list now has no selection.
        lstOkikae.Items.Clear()
        For Each k As Cini.COkikae In mIni.Okikae
            lstOkikae.Items.Add(k.Key & "=" & k.Value)
        Next
        txtOkikaeKey.Text = ""
        txtOkikaeValue.Text = ""
        btnOkikaeDelete.Enabled = False
        btnOkikaeChange.Enabled = False
    End Sub
    Private Sub lstOkikae_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstOkikae.SelectedIndexChanged
        btnOkikaeDelete.Enabled = False
        btnOkikaeChange.Enabled = False
        ' A SelectedIndex of -1 means nothing is selected. The buttons then stay disabled so
        ' Change and Delete never run without a selection.
        If lstOkikae.SelectedIndex = -1 Then Exit Sub
        Dim sTxt As String = lstOkikae.Items(lstOkikae.SelectedIndex)
        Dim aa() As String = sTxt.Split("=")
        txtOkikaeKey.Text = aa(0)
        txtOkikaeValue.Text = aa(1)
        btnOkikaeDelete.Enabled = True
        btnOkikaeChange.Enabled = True
    End Sub

    Private Sub btnOkikaeAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOkikaeAdd.Click
        ' "=" is removed because it is the separator inside each list item. A blank key or value
        ' adds nothing.
        Dim Key As String = txtOkikaeKey.Text.Replace("=", "").Trim
        If Key = "" Then Exit Sub
        Dim Value As String = txtOkikaeValue.Text.Replace("=", "").Trim
        If Value = "" Then Exit Sub
        lstOkikae.Items.Add(Key & "=" & Value)
        ' Selecting the new item raises SelectedIndexChanged, which reloads the text boxes from it
        ' and enables Change and Delete.
        lstOkikae.SelectedIndex = lstOkikae.Items.Count - 1
    End Sub

    Private Sub btnOkikaeChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOkikaeChange.Click
        Dim Key As String = txtOkikaeKey.Text.Replace("=", "").Trim
        If Key = "" Then Exit Sub
        Dim Value As String = txtOkikaeValue.Text.Replace("=", "").Trim
        If Value = "" Then Exit Sub
        ' This relies on a valid SelectedIndex. That holds because the button is enabled only
        ' while an item is selected.
        lstOkikae.Items(lstOkikae.SelectedIndex) = Key & "=" & Value
    End Sub

    Private Sub btnOkikaeDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOkikaeDelete.Click
        If lstOkikae.SelectedIndex = -1 Then Exit Sub
        lstOkikae.Items.RemoveAt(lstOkikae.SelectedIndex)
        ' Setting the index to -1 also raises SelectedIndexChanged, which exits early after
        ' disabling the buttons.
        lstOkikae.SelectedIndex = -1
        txtOkikaeKey.Text = ""
        txtOkikaeValue.Text = ""
        btnOkikaeDelete.Enabled = False
        btnOkikaeChange.Enabled = False
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        If MsgBox("設定データを初期状態にリセットしますか？", CType(vbYesNo + vbDefaultButton2, MsgBoxStyle)) = MsgBoxResult.Yes Then
            ' Only mIni is replaced with a new Cini, and ViewINI shows its default values. Nothing
            ' is saved unless OK is pressed afterwards.
            mIni = New Cini
            ViewINI()
        End If
    End Sub

    Private Sub chkDefaultPDFInfo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDefaultPDFInfo.CheckedChanged
        ' The PDF backup option can be changed only while the PDF info option is checked. This
        ' handler also runs when ViewINI changes the check state.
        chkDefaultPDFBackup.Enabled = chkDefaultPDFInfo.Checked
    End Sub

    Private Sub frmSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The label shows the running assembly's version number.
        labVer.Text = "Ver. " & My.Application.Info.Version.ToString
    End Sub

    Private Sub btnZbarImg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZbarImg.Click
        Dim ofd As New OpenFileDialog
        ' With no path entered, the dialog starts in the folder from g.ProgramFilesx86. Otherwise
        ' it opens in the folder of the current path.
        If txtZbarImg.Text = "" Then
            ofd.InitialDirectory = g.ProgramFilesx86()
        Else
            ofd.InitialDirectory = IO.Path.GetDirectoryName(txtZbarImg.Text)
        End If
        ofd.FileName = "zbarImg.exe"
        ' The filter lets the user pick only a file named zbarImg.exe.
        ofd.Filter = "zbarImg.exe|zbarImg.exe"
        If ofd.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            txtZbarImg.Text = ofd.FileName
        End If
        ' A new dialog is created on each click, so it is disposed here after use.
        ofd.Dispose()
    End Sub

End Class
