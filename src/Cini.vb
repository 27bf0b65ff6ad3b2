''' <summary>
''' Holds the program's user settings with built-in defaults and saves them as a UTF-8 text file of
''' key=value lines. The constructor seeds the default replacement list and fixes up the barcode
''' limit and zbarimg path. Load then overlays whatever keys a file supplies, and Save writes every
''' setting back in a form Load reads again. LoadINI and SaveINI do the line-level work and are
''' reached only through Load and Save, which open, close and handle errors. Replacement pairs live
''' in Okikae as COkikae items, written one per line and read back in file order.
''' </summary>
Public Class Cini
    ''' <summary>
    ''' Saved as its integer value and read back with CInt.
    ''' </summary>
    Public IconDropMode As eDropMode = eDropMode.FileName
    ''' <summary>
    ''' Kept within 1 to 100 by the constructor and again after each load.
    ''' </summary>
    Public BarcodeMaxLimit As Integer = 5
    Public bBarcodeReverse As Boolean = False
    Public ZbarImg As String = ""
    Public DefaultFilter As String = "(%8%y) [%a] %t (%d)(%w)"
    Public DefaultFirstAuthor As Boolean = True
    Public DefaultRemoveAuthorSpace As Boolean = False
    Public DefaultRemoveTitleKakko As Boolean = False
    Public DefaultTitleVolumn As Boolean = True
    Public DefaultTitleVolumnWide As Boolean = False
    Public DefaultTitleVolumnFormat As String = "第00巻"
    Public Default18KinText As String = "成年"
    Public DefaultIppanText As String = "一般"
    Public DefaultCategory As String = "一般コミック"
    Public DefaultDetails As Boolean = True
    Public Default18Over As Boolean = False
    Public DefaultAutoEnd As Boolean = True
    Public DefaultRename As Boolean = True
    Public DefaultPDFInfo As Boolean = False
    Public DefaultPDFBackup As Boolean = True
    Public CCodeInput As Boolean = False
    Public bFolderZip As Boolean = False
    Public bProxy As Boolean = False
    Public ProxyUrl As String = "example.org"
    ''' <summary>
    ''' Kept as text; neither load nor save checks that it is a number.
    ''' </summary>
    Public ProxyPort As String = "8080"
    Public ProxyID As String = ""
    Public ProxyPW As String = ""
    Public bAutoClipboard As Boolean = False
    Public bClipFile As Boolean = False
    Public bStripbooks As Boolean = False
    Public bOkikae As Boolean = True
    ''' <summary>
    ''' Replacement pairs. The constructor seeds three of them, and the first Okikae line in a
    ''' loaded file discards them, so the file's list replaces the defaults rather than adding to
    ''' them.
    ''' </summary>
    Public Okikae As List(Of COkikae)
    Public Sub New()
        Okikae = New List(Of COkikae)
        Okikae.Clear()
        Okikae.Add(New COkikae("一般文庫", "一般小説"))
        Okikae.Add(New COkikae("一般単行本", "一般書籍"))
        Okikae.Add(New COkikae("成年文庫", "官能小説"))
        ' Same range fix as at the end of LoadINI, so an object used without Load still has a
        ' limit between 1 and 100.
        If Me.BarcodeMaxLimit < 1 Then Me.BarcodeMaxLimit = 1
        If 100 < Me.BarcodeMaxLimit Then Me.BarcodeMaxLimit = 100
        ' When empty, the zbarimg path is built from the folder returned by ProgramFilesx86,
        ' passed through YenMark before the relative part is appended.
        If Me.ZbarImg = "" Then
            Me.ZbarImg = YenMark(ProgramFilesx86()) & "ZBar\bin\zbarimg.exe"
        End If
    End Sub
    ''' <summary>
    ''' Returns False if the file can't be opened or any line fails to convert. Fields are assigned
    ''' as each line is read, so settings read before a failing line stay applied. The reader is
    ''' closed in both cases.
    ''' </summary>
    Public Function Load(ByVal file As String) As Boolean
        Dim sr As IO.StreamReader
        Try
            sr = New System.IO.StreamReader(file, System.Text.Encoding.UTF8)
        Catch ex As Exception
            Return False
        End Try
        Dim b As Boolean = False
        Try
            b = LoadINI(sr)
        Catch ex As Exception
            b = False
        End Try
        sr.Close()
        sr.Dispose()
        Return b
    End Function
    ''' <summary>
    ''' Reads every line to the end. Lines without '=' or with an empty key or value are skipped,
    ''' unknown keys are ignored, and a later line for the same key overwrites an earlier one.
    ''' Always returns True; conversion errors from CInt or CBool propagate to Load.
    ''' </summary>
    Private Function LoadINI(ByRef fn As IO.StreamReader) As Boolean
        ' Tracks whether the built-in Okikae entries still need to be discarded.
        Dim bFirstOkikae As Boolean = True
        Dim buf As String
        Dim pos As Integer
        While Not fn.EndOfStream
            buf = fn.ReadLine
            If buf.Contains("=") = False Then
            Else
                ' InStr is 1-based, so the split takes the text before and after the first '='
                ' only. For "DefaultFilter=a=b", pos is 14, the key is "DefaultFilter" and the
                ' value is "a=b".
                pos = InStr(buf, "=")
                Dim o() As String = {buf.Substring(0, pos - 1), buf.Substring(pos)}
                If o IsNot Nothing AndAlso o.Length = 2 Then
                    ' An empty value such as "ProxyID=" is skipped, so it cannot clear a setting;
                    ' the field keeps its prior value.
                    If o(0) = "" Or o(1) = "" Then
                        '続行
                    Else
                        ' Keys match case-insensitively after trimming, but the value keeps its
                        ' spaces, so "ZbarImg = x" yields the value " x".
                        Select Case o(0).ToUpper().Trim()
                            Case "IconDropMode".ToUpper()
                                ' Any integer text is accepted here; non-numeric text throws.
                                Me.IconDropMode = CInt(o(1))
                            Case "BarcodeMaxLimit".ToUpper()
                                ' Out-of-range numbers are clamped after the loop.
                                Me.BarcodeMaxLimit = CInt(o(1))
                            Case "bBarcodeReverse".ToUpper()
                                ' CBool accepts the True/False text that SaveINI writes, and
                                ' numeric text as well, where 0 means False.
                                Me.bBarcodeReverse = CBool(o(1))
                            Case "ZbarImg".ToUpper()
                                Me.ZbarImg = o(1)
                            Case "DefaultFilter".ToUpper()
                                Me.DefaultFilter = o(1)
                            Case "DefaultFirstAuthor".ToUpper()
                                Me.DefaultFirstAuthor = CBool(o(1))
                            Case "DefaultTitleVolumn".ToUpper()
                                Me.DefaultTitleVolumn = CBool(o(1))
                            Case "DefaultTitleVolumnWide".ToUpper()
                                Me.DefaultTitleVolumnWide = CBool(o(1))
                            Case "DefaultTitleVolumnFormat".ToUpper()
                                Me.DefaultTitleVolumnFormat = o(1)
                            Case "DefaultRemoveAuthorSpace".ToUpper()
                                Me.DefaultRemoveAuthorSpace = CBool(o(1))
                            Case "DefaultRemoveTitleKakko".ToUpper()
                                Me.DefaultRemoveTitleKakko = CBool(o(1))
                            Case "Default18KinText".ToUpper()
                                Me.Default18KinText = o(1)
                            Case "DefaultIppanText".ToUpper()
                                Me.DefaultIppanText = o(1)
                            Case "DefaultCategory".ToUpper()
                                Me.DefaultCategory = o(1)
                            Case "DefaultAutoEnd".ToUpper()
                                Me.DefaultAutoEnd = CBool(o(1))
                            Case "DefaultRename".ToUpper()
                                Me.DefaultRename = CBool(o(1))
                            Case "DefaultPDFInfo".ToUpper()
                                Me.DefaultPDFInfo = CBool(o(1))
                            Case "DefaultPDFBackup".ToUpper()
                                Me.DefaultPDFBackup = CBool(o(1))
                            Case "DefaultDetails".ToUpper()
                                Me.DefaultDetails = CBool(o(1))
                            Case "Default18Over".ToUpper()
                                Me.Default18Over = CBool(o(1))
                            Case "bAutoClipboard".ToUpper()
                                Me.bAutoClipboard = CBool(o(1))
                            Case "bClipFile".ToUpper()
                                Me.bClipFile = CBool(o(1))
                            Case "bStripbooks".ToUpper()
                                Me.bStripbooks = CBool(o(1))
                            Case "CCodeInput".ToUpper()
                                Me.CCodeInput = CBool(o(1))
                            Case "bFolderZip".ToUpper()
                                Me.bFolderZip = CBool(o(1))
                            Case "bProxy".ToUpper()
                                Me.bProxy = CBool(o(1))
                            Case "ProxyUrl".ToUpper()
                                Me.ProxyUrl = o(1)
                            Case "ProxyPort".ToUpper()
                                Me.ProxyPort = o(1)
                            Case "ProxyID".ToUpper()
                                Me.ProxyID = o(1)
                            Case "ProxyPW".ToUpper()
                                Me.ProxyPW = o(1)
                            Case "bOkikae".ToUpper()
                                Me.bOkikae = CBool(o(1))
                            Case "Okikae".ToUpper()
                                ' The list is cleared only once, so a file with no Okikae lines
                                ' keeps the constructor's three pairs.
                                If bFirstOkikae = True Then Me.Okikae.Clear() : bFirstOkikae = False
                                ' Only the first two comma-separated parts are used, so "a,b,c"
                                ' adds the pair a,b. Lines with fewer than two parts or an empty
                                ' part are skipped, and duplicate keys are all added.
                                Dim o2() As String = o(1).Split(","c)
                                If 2 <= o2.Length Then
                                    If o2(0) = "" Then
                                        '続行
                                    ElseIf o2(1) = "" Then
                                        '続行
                                    Else
                                        Me.Okikae.Add(New COkikae(o2(0), o2(1)))
                                    End If
                                End If
                        End Select
                    End If
                End If
            End If
        End While
        ' Clamped again because the file may carry any integer; for example, 0 becomes 1 and 250
        ' becomes 100.
        If Me.BarcodeMaxLimit < 1 Then Me.BarcodeMaxLimit = 1
        If 100 < Me.BarcodeMaxLimit Then Me.BarcodeMaxLimit = 100
        If Me.ZbarImg = "" Then
            Me.ZbarImg = YenMark(ProgramFilesx86()) & "ZBar\bin\zbarimg.exe"
        End If
        Return True
    End Function
    ''' <summary>
    ''' Overwrites the file as UTF-8 (append is False). Returns False when the file can't be created
    ''' or when writing fails. In the second case the stream is closed first, and the file may hold
    ''' only the lines written before the failure.
    ''' </summary>
    Public Function Save(ByVal file As String) As Boolean
        Dim enc As System.Text.Encoding = System.Text.Encoding.UTF8
        Dim sw As System.IO.StreamWriter
        Try
            sw = New System.IO.StreamWriter(file, False, enc)
        Catch ex As Exception
            Return False
        End Try
        Try
            SaveINI(sw)
        Catch ex As Exception
            sw.Close()
            sw.Dispose()
            Return False
        End Try
        sw.Close()
        sw.Dispose()
        Return True
    End Function
    ''' <summary>
    ''' Writes one key=value line per setting, using the names LoadINI recognizes, so a saved file
    ''' loads back into the same values. Booleans are concatenated as True/False text, and Okikae
    ''' pairs come last, one line each in list order.
    ''' </summary>
    Private Sub SaveINI(ByRef fn As System.IO.StreamWriter)
        With fn
            ' The enum is written as its number; for example, BarCode is written as 1.
            .WriteLine("IconDropMode=" & CInt(Me.IconDropMode))
            .WriteLine("BarcodeMaxLimit=" & Me.BarcodeMaxLimit)
            .WriteLine("bBarcodeReverse=" & Me.bBarcodeReverse)
            .WriteLine("ZbarImg=" & Me.ZbarImg)
            .WriteLine("DefaultFilter=" & Me.DefaultFilter)
            .WriteLine("DefaultFirstAuthor=" & Me.DefaultFirstAuthor)
            .WriteLine("DefaultTitleVolumn=" & Me.DefaultTitleVolumn)
            .WriteLine("DefaultTitleVolumnWide=" & Me.DefaultTitleVolumnWide)
            .WriteLine("DefaultTitleVolumnFormat=" & Me.DefaultTitleVolumnFormat)
            .WriteLine("DefaultRemoveAuthorSpace=" & Me.DefaultRemoveAuthorSpace)
            .WriteLine("DefaultRemoveTitleKakko=" & Me.DefaultRemoveTitleKakko)
            .WriteLine("Default18KinText=" & Me.Default18KinText)
            .WriteLine("DefaultIppanText=" & Me.DefaultIppanText)
            .WriteLine("DefaultCategory=" & Me.DefaultCategory)
            .WriteLine("DefaultAutoEnd=" & Me.DefaultAutoEnd)
            .WriteLine("DefaultRename=" & Me.DefaultRename)
            .WriteLine("DefaultPDFInfo=" & Me.DefaultPDFInfo)
            .WriteLine("DefaultPDFBackup=" & Me.DefaultPDFBackup)
            .WriteLine("DefaultDetails=" & Me.DefaultDetails)
            .WriteLine("Default18Over=" & Me.Default18Over)
            .WriteLine("bAutoClipboard=" & Me.bAutoClipboard)
            .WriteLine("bClipFile=" & Me.bClipFile)
            .WriteLine("bStripbooks=" & Me.bStripbooks)
            .WriteLine("CCodeInput=" & Me.CCodeInput)
            .WriteLine("bFolderZip=" & Me.bFolderZip)
            .WriteLine("bProxy=" & Me.bProxy)
            .WriteLine("ProxyUrl=" & Me.ProxyUrl)
            .WriteLine("ProxyPort=" & Me.ProxyPort)
            .WriteLine("ProxyID=" & Me.ProxyID)
            .WriteLine("ProxyPW=" & Me.ProxyPW)
            .WriteLine("bOkikae=" & Me.bOkikae)
            ' Key and value are joined with a comma, the separator LoadINI splits on.
            For Each it As COkikae In Me.Okikae
                .WriteLine("Okikae=" & it.Key & "," & it.Value)
            Next
        End With
    End Sub
    ''' <summary>
    ''' These numbers are what the settings file stores, so renumbering members changes how existing
    ''' files load.
    ''' </summary>
    Public Enum eDropMode As Integer
        FileName = 0
        BarCode = 1
        RenameOnly = 2
    End Enum
    ''' <summary>
    ''' One replacement pair. The parameterless constructor leaves both fields empty, while LoadINI
    ''' only creates pairs whose parts are both non-empty.
    ''' </summary>
    Public Class COkikae
        Public Key As String = ""
        Public Value As String = ""
        Public Sub New()
        End Sub
        Public Sub New(ByVal k As String, ByVal v As String)
            Key = k
            Value = v
        End Sub
    End Class
End Class
