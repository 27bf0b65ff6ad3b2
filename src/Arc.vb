' Lists archive contents and reads single entries into byte arrays for LHA, ZIP, 7-Zip and RAR
' archives and for PDF files, choosing the backend by eArcMode. The four archive kinds go to
' native DLL wrappers. PDF goes through a managed helper whose entry list is kept in shared
' fields. GetArchiveList opens an archive, walks it with FindFirst/FindNext, closes it, and caches
' the resulting list per short path. GetArchiveMem and ExtractMem each run under a named mutex, so
' extractions are serialized. RAR and 7-Zip entries are extracted to a tmp folder and read back
' from disk instead of being extracted to memory.
Imports System.Text

Public Class Arc

    ''' <summary>
    ''' Library file names bound by the DllImport declarations. SevenZip, Unrar and Unzip use
    ''' SevenZip32, Unrar32 and UnZip32.
    ''' </summary>
    Public Const UnLha32 As String = "UNLHA32.DLL"
    Public Const UnZip32 As String = "UNZIP32.DLL"
    Public Const Unrar32 As String = "UNRAR32.DLL"
    Public Const SevenZip32 As String = "7-ZIP32.DLL"

    Public Const Zip32J As String = "ZIP32J.DLL"
    Public Const Zip32 As String = "ZIP32.DLL"

    ''' <summary>
    ''' INDIVIDUALINFO.szFileName holds this many characters plus one for the terminator.
    ''' </summary>
    Public Const FNAME_MAX32 As UShort = 512

    ''' <summary>
    ''' Every dispatcher below switches on this value. Lha, Zip, SevenZip and Rar reach native
    ''' calls, and PDF is handled in managed code. The remaining kinds fall to default returns,
    ''' which differ per method: 0 from OpenArchive means failure, while 0 from FindFirst means
    ''' success. No member has the value 5.
    ''' </summary>
    Public Enum eArcMode
        File = 0
        Lha
        Zip
        SevenZip
        Rar
        ePub = 6
        Mobi = 7
        LRF = 8
        PDF = 9
    End Enum

    Public Shared LRFfilename As String
    ''' <summary>
    ''' Filled by OpenArchive for PDF with one "name,size" string per entry and read by
    ''' FindFirst/FindNext. Opening another PDF replaces it.
    ''' </summary>
    Public Shared PDFPicList As ArrayList
    ''' <summary>
    ''' Cursor into PDFPicList for the PDF enumeration. FindFirst sets it to 1 and each FindNext
    ''' advances it by one.
    ''' </summary>
    Public Shared pdfIndex As Integer

    ''' <summary>
    ''' Together with CacheArcFile this forms a one-entry cache. A hit needs a non-null list and a
    ''' path equal to the short-path form of the requested file.
    ''' </summary>
    Private Shared CacheArchiveList As ArrayList
    Private Shared CacheArcFile As String = ""

    ''' <summary>
    ''' Marshalled by value to the native FindFirst/FindNext calls, so field order and sizes must
    ''' stay as they are. szFileName takes FNAME_MAX32 + 1 = 513 characters.
    ''' </summary>
    Public Structure INDIVIDUALINFO
        Dim dwOriginalSize As UInteger
        Dim dwCompressedSize As UInteger
        Dim dwCRC As UInteger
        Dim uFlag As UInteger
        Dim uOSType As UInteger
        Dim wRatio As UShort
        Dim wDate As UShort
        Dim wTime As UShort
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=FNAME_MAX32 + 1)> Dim szFileName As String
        ''' <summary>
        ''' Part of the native layout. Removing or resizing it shifts szAttribute and szMode.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=3)> Dim dummy1 As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=8)> Dim szAttribute As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=8)> Dim szMode As String
    End Structure

    ''' <summary>
    ''' Returns Object: an ArrayList of INDIVIDUALINFO on success, or a String message on failure.
    ''' Callers must test the type. The same path is only enumerated again after another path has
    ''' been listed or a failure has cleared the key.
    ''' </summary>
    Public Shared Function GetArchiveList(arcMode As eArcMode, hWnd As IntPtr, arcFile As String) As Object

        Try
            ' A failed conversion is ignored and the original path is used, both for opening and
            ' as the cache key.
            arcFile = GetShortPath(arcFile)
        Catch ex As Exception
        End Try

        If CacheArchiveList IsNot Nothing AndAlso CacheArcFile = arcFile Then
            ' Hands back the cached ArrayList itself, so any change a caller makes to it is seen
            ' by later cache hits.
            Return CacheArchiveList
        End If
        ' Every failure path clears CacheArcFile, so this fresh, possibly partly filled list is
        ' never returned as a cache hit.
        CacheArchiveList = New ArrayList
        Dim harc As Integer
        Try
            ' An exception here, such as a missing DLL, is turned into a message string that
            ' includes the exception text.
            harc = CInt(OpenArchive(arcMode, hWnd, arcFile, 0))
        Catch ex As Exception
            CacheArcFile = ""
            If g.EN Then
                Return "Failed to call DLL." & vbCrLf & ex.ToString
            Else
                Return "DLLの呼び出しに失敗しました。" & vbCrLf & ex.ToString
            End If
        End Try
        ' Zero means the open failed. For PDF, the helper's own error text is appended to the
        ' message.
        If harc = 0 Then
            Dim err As String
            err = System.IO.Path.GetFileName(arcFile) & "をオープンできませんでした。"
            If g.EN Then err = "Could not open " & System.IO.Path.GetFileName(arcFile)
            If arcMode = eArcMode.PDF Then
                err &= vbCrLf & CPDFdump_iTextSharp.ErrMsg
            End If
            CacheArcFile = ""
            Return err
        End If

        Dim ind As New INDIVIDUALINFO

        ' Enumeration stops at the first nonzero return. Three entries give FindFirst 0, FindNext
        ' 0, FindNext 0, then a nonzero return, so the list holds 3 items. A nonzero FindFirst
        ' leaves the list empty but still cached.
        If FindFirst(arcMode, harc, "*.*", ind) = 0 Then
            Do
                CacheArchiveList.Add(ind)
                ' Resets every field so the next call starts from a blank structure rather than
                ' the previous entry's values.
                ind = New INDIVIDUALINFO
            Loop While FindNext(arcMode, harc, ind) = 0
        End If

        ' The key is written only after enumeration finishes, so an interrupted listing is never
        ' treated as cached.
        CacheArcFile = arcFile
        CloseArchive(arcMode, harc)
        Return CacheArchiveList
    End Function
    ''' <summary>
    ''' A named mutex is visible to every process in the session that opens the same name, not only
    ''' to this process.
    ''' </summary>
    Protected Shared mutex_GetArchiveMem As New Threading.Mutex(False, "GetArchiveMem")
    ''' <summary>
    ''' Any exception, including one from the extraction path, becomes Nothing. The Finally block
    ''' releases the mutex on every exit.
    ''' </summary>
    Public Shared Function GetArchiveMem(rArcMode As eArcMode, hWnd As IntPtr, ArchiveFile As String, path As String, file As String, len As Long, bZipKakko As Boolean) As Byte()
        Try
            mutex_GetArchiveMem.WaitOne()
            Return GetArchiveMem_Mutex(rArcMode, hWnd, ArchiveFile, path, file, len, bZipKakko)
        Catch ex As Exception
            Return Nothing
        Finally
            mutex_GetArchiveMem.ReleaseMutex()
        End Try
    End Function

    ''' <summary>
    ''' len is the entry's expected size and sets the exact length of the returned array. A zero
    ''' size returns Nothing before any file or DLL access.
    ''' </summary>
    Protected Shared Function GetArchiveMem_Mutex(rArcMode As eArcMode, hWnd As IntPtr, ArchiveFile As String, path As String, file As String, len As Long, bZipKakko As Boolean) As Byte()

        If len = 0 Then Return Nothing

        Try
            ArchiveFile = GetShortPath(ArchiveFile)
        Catch ex As Exception
        End Try

        ' VB array bounds are inclusive, so len = 1000 gives indices 0 to 999, which is 1000
        ' bytes.
        Dim b() As Byte = New Byte(len - 1) {}
        Dim cmd As String = ""
        If rArcMode = eArcMode.Rar Or rArcMode = eArcMode.SevenZip Then
            'Rarはメモリー解凍できない
            Dim TmpDir As String = g.YenMark(g.GetAppPath()) & "tmp\"
            Try
                If Not System.IO.Directory.Exists(TmpDir) Then
                    System.IO.Directory.CreateDirectory(TmpDir)
                End If
            Catch ex As Exception
                Return Nothing
            End Try
            ' Relative entry name; a non-empty path is joined to the file name with a backslash.
            Dim aFile As String = IIf(path = "", file, g.YenMark(path) & file)
            Try
                ' Removes a leftover copy named by the bare file name before extracting. Errors
                ' are ignored.
                If System.IO.File.Exists(g.YenMark(TmpDir) & System.IO.Path.GetFileName(aFile)) Then
                    System.IO.File.Delete(g.YenMark(TmpDir) & System.IO.Path.GetFileName(aFile))
                End If
            Catch ex As Exception
            End Try
            Select Case rArcMode
                Case eArcMode.Lha
                    cmd = "x -n """ + ArchiveFile + """ """ + TmpDir + """ """ + aFile + """"
                Case eArcMode.Zip
                    cmd = "-x --i """ + ArchiveFile + """ """ + TmpDir + """ """ + aFile + """"
                Case eArcMode.SevenZip
                    cmd = "x -hide """ + ArchiveFile + """ """ + TmpDir + """ """ + aFile + """"
                Case eArcMode.Rar
                    cmd = "-x -q """ + ArchiveFile + """ """ + TmpDir + """ """ + aFile + """"
            End Select
            ' Runs the command-line extraction with no output buffer. Only a return of 0 leads to
            ' reading the extracted file.
            Dim ret As Integer = Melt(rArcMode, hWnd, cmd, Nothing, 0)
            If ret = 0 Then
                Try
                    Dim outFile As String = g.YenMark(TmpDir) & aFile
                    ' Rejects entry names that resolve outside TmpDir, for example one starting
                    ' with "..\".
                    If Not IsInsideFolder(TmpDir, outFile) Then Return Nothing
                    Dim st As New System.IO.FileStream(outFile, IO.FileMode.Open, IO.FileAccess.Read)
                    ' Copies at most len bytes from the start of the file into b. The array
                    ' returned is len bytes long whatever the file's size.
                    st.Read(b, 0, CInt(len))
                    st.Close()
                    st.Dispose()
                    Try
                        If System.IO.File.Exists(outFile) Then
                            System.IO.File.Delete(outFile)
                        End If
                        ' Entries in subfolders also leave folders behind. For "img\01.jpg" the
                        ' folder TmpDir\img is removed recursively after the file.
                        If aFile.Contains("\") Then
                            Dim outDir As String = g.YenMark(TmpDir) & System.IO.Path.GetDirectoryName(aFile)
                            If IsInsideFolder(TmpDir, outDir) AndAlso System.IO.Directory.Exists(outDir) Then
                                System.IO.Directory.Delete(outDir, True)
                            End If
                        End If
                    Catch ex As Exception
                        '放置
                    End Try
                    Return b
                Catch ex As Exception
                    Return Nothing
                End Try
            Else
                Return Nothing
            End If

        ElseIf rArcMode = eArcMode.LRF Then
            Return Nothing
        ElseIf rArcMode = eArcMode.PDF Then
            ' Delegates to the PDF helper, using the entry name produced by FindFirst/FindNext
            ' from PDFPicList.
            Return CPDFdump_iTextSharp.ExtractMem(ArchiveFile, file, CInt(len))
        Else

            Select Case rArcMode
                Case eArcMode.Lha
                    ' LHA and ZIP commands join path and file with a forward slash, unlike the
                    ' backslash used for the temp-folder route.
                    If path = "" Then
                        cmd = "-n """ + ArchiveFile + """ """ + file + """"
                    Else
                        cmd = "-n """ + ArchiveFile + """ """ + path + "/" + file + """"
                    End If
                Case eArcMode.Zip
                    ' With bZipKakko set, each bracket in path and file becomes "?". For example,
                    ' "[a].jpg" is passed as "?a?.jpg".
                    If bZipKakko Then
                        file = file.Replace("[", "?")
                        file = file.Replace("]", "?")
                        path = path.Replace("[", "?")
                        path = path.Replace("]", "?")
                    End If
                    If path = "" Then
                        cmd = "--i """ + ArchiveFile + """ """ + file + """"
                    Else
                        cmd = "--i """ + ArchiveFile + """ """ + path + "/" + file + """"
                    End If
            End Select

            ' Passing b(0) by reference gives the native call the address of the array's first
            ' byte, with b.Length as its capacity. The literal zeros for time, attribute and
            ' written size are temporaries, so those outputs are discarded.
            Dim ret As Integer = ExtractMem(rArcMode, hWnd, cmd, b(0), b.Length, 0, 0, 0)
            If ret = 0 Then
                Return b
            Else
                Return Nothing
            End If
        End If
    End Function

    ''' <returns>
    ''' 場合：32bit int = MAKELONG(HIWORD(DLLバージョン), LOWORD(DLLバージョン))
    ''' </returns>
    Public Shared Function GetVersion(ArcMode As eArcMode) As Short
        ' LRF and PDF report 1 without loading any DLL. Other kinds without a backend report 0.
        Select Case ArcMode
            Case eArcMode.Lha
                Return Unlha.UnlhaGetVersion
            Case eArcMode.Zip
                Return Unzip.UnZipGetVersion
            Case eArcMode.SevenZip
                Return SevenZip.SevenZipGetVersion
            Case eArcMode.Rar
                Return Unrar.UnrarGetVersion
            Case eArcMode.LRF
                Return 1
            Case eArcMode.PDF
                Return 1
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' アーカイブ書庫を開く。
    ''' </summary>
    ''' <param name="hwnd">呼ぶ方のウィンドウハンドル</param>
    ''' <param name="szFileName">書庫ファイル名のフルパス(\0で終わる)</param>
    ''' <remarks>明示的OpenArchive:戻り値が0以外ならばOK</remarks>
    Public Shared Function OpenArchive(ArcMode As eArcMode, hwnd As IntPtr, szFileName As String, dwMode As UInteger) As IntPtr


        Select Case ArcMode
            Case eArcMode.Lha
                Return Unlha.UnlhaOpenArchive(hwnd, szFileName, dwMode)
            Case eArcMode.Zip
                Return Unzip.UnZipOpenArchive(hwnd, szFileName, dwMode)
            Case eArcMode.SevenZip
                Return SevenZip.SevenZipOpenArchive(hwnd, szFileName, dwMode)
            Case eArcMode.Rar
                Return Unrar.UnrarOpenArchive(hwnd, szFileName, dwMode)
            Case eArcMode.LRF
                '戻る
            Case eArcMode.PDF
                ' Loading replaces the shared list, so enumeration always reflects the most
                ' recently opened PDF.
                PDFPicList = CPDFdump_iTextSharp.LoadPDF(szFileName)
                If PDFPicList.Count = 0 Then Return 0
                Return 1
        End Select
        Return 0

    End Function
    ''' <summary>
    ''' アーカイブ書庫をクローズ。
    ''' </summary>
    ''' <param name="harc">オープンしているハンドル</param>
    ''' <returns>正常終了:0</returns>
    ''' <remarks>明示的OpenArchive:戻り値が0ならOK</remarks>
    Public Shared Function CloseArchive(ArcMode As eArcMode, harc As Integer) As Integer

        ' PDF holds no handle, so closing it just reports success.
        Select Case ArcMode
            Case eArcMode.Lha
                Return Unlha.UnlhaCloseArchive(harc)

            Case eArcMode.Zip
                Return Unzip.UnZipCloseArchive(harc)

            Case eArcMode.SevenZip
                Return SevenZip.SevenZipCloseArchive(harc)

            Case eArcMode.Rar
                Return Unrar.UnrarCloseArchive(harc)
            Case eArcMode.LRF
                '戻る
            Case eArcMode.PDF
                Return 0
        End Select
        Return 0

    End Function
    ''' <summary>
    ''' 検味中の解凍可能なファイルを1つ取り出す
    ''' </summary>
    ''' <param name="harc">オープンしているハンドル</param>
    ''' <param name="szWildName">検索するワイルドカード</param>
    ''' <param name="lpSubInfo">得られた書庫内情報</param>
    ''' <returns>正常終了:0</returns>
    Public Shared Function FindFirst(ArcMode As eArcMode, harc As Integer, szWildName As String, ByRef lpSubInfo As INDIVIDUALINFO) As UShort

        ' Returns 0 when an entry was produced. For PDF, the entry "p1.jpg,2048" gives szFileName
        ' "p1.jpg" and both sizes 2048. A size that is not numeric makes CUInt throw.
        Select Case ArcMode
            Case eArcMode.Lha
                Return Unlha.UnlhaFindFirst(harc, szWildName, lpSubInfo)

            Case eArcMode.Zip
                Return Unzip.UnZipFindFirst(harc, szWildName, lpSubInfo)

            Case eArcMode.SevenZip
                Return SevenZip.SevenZipFindFirst(harc, szWildName, lpSubInfo)

            Case eArcMode.Rar
                Return Unrar.UnrarFindFirst(harc, szWildName, lpSubInfo)
            Case eArcMode.LRF
                '戻る
            Case eArcMode.PDF
                If PDFPicList Is Nothing OrElse PDFPicList.Count = 0 Then
                    Return 1
                End If
                Dim s As String = CType(PDFPicList(0), String)
                Dim sp() As String = s.Split(","c)
                lpSubInfo.szFileName = sp(0)
                lpSubInfo.dwOriginalSize = CUInt(sp(1))
                lpSubInfo.dwCompressedSize = CUInt(sp(1))
                ' Points the cursor at the second entry so that FindNext continues after the one
                ' just returned.
                pdfIndex = 1
                Return 0
        End Select
        Return 0

    End Function
    ''' <summary>
    ''' 検味中の解凍可能なファイルの次のファイルを取り出す
    ''' </summary>
    ''' <param name="harc">オープンしているハンドル</param>
    ''' <param name="lpSubInfo">得られた書庫内情報</param>
    ''' <returns>正常終了:0</returns>
    Public Shared Function FindNext(ArcMode As eArcMode, harc As Integer, ByRef lpSubInfo As INDIVIDUALINFO) As UShort

        ' For PDF with three entries: FindFirst leaves pdfIndex at 1. FindNext then returns
        ' entries 1 and 2, moving pdfIndex to 2 and then 3. The next call sees 3 >= 3 and returns
        ' 1, which ends GetArchiveList's loop.
        Select Case ArcMode
            Case eArcMode.Lha
                Return Unlha.UnlhaFindNext(harc, lpSubInfo)

            Case eArcMode.Zip
                Return Unzip.UnZipFindNext(harc, lpSubInfo)

            Case eArcMode.SevenZip
                Return SevenZip.SevenZipFindNext(harc, lpSubInfo)

            Case eArcMode.Rar
                Return Unrar.UnrarFindNext(harc, lpSubInfo)
            Case eArcMode.LRF
                '戻る

            Case eArcMode.PDF
                If PDFPicList Is Nothing OrElse PDFPicList.Count = 0 OrElse pdfIndex >= PDFPicList.Count Then
                    Return 1
                End If
                Dim s As String = CType(PDFPicList(pdfIndex), String)
                Dim sp() As String = s.Split(","c)
                lpSubInfo.szFileName = sp(0)
                lpSubInfo.dwOriginalSize = CUInt(sp(1))
                lpSubInfo.dwCompressedSize = CUInt(sp(1))
                pdfIndex += 1
                Return 0
        End Select
        Return 0

    End Function

    ''' <summary>
    ''' A second named mutex, separate from the GetArchiveMem one. GetArchiveMem_Mutex calls
    ''' ExtractMem while holding its own mutex, so the two are taken in that order.
    ''' </summary>
    Protected Shared mutex_ExtractMem As New Threading.Mutex(False, "ExtractMem")
    Public Shared Function ExtractMem(ArcMode As eArcMode, hWnd As IntPtr, szCmdLine As String, ByRef lpBuffer As Byte, dwSize As UInteger, ByRef lpTime As UInteger, ByRef lpwAttr As UInt16, ByRef lpdwWriteSize As UInteger) As Integer
        Try
            mutex_ExtractMem.WaitOne()
            Return ExtractMem_Mutex(ArcMode, hWnd, szCmdLine, lpBuffer, dwSize, lpTime, lpwAttr, lpdwWriteSize)
        Catch ex As Exception
            ' The Finally block releases the mutex on this path as well.
            Return -1
        Finally
            mutex_ExtractMem.ReleaseMutex()
        End Try
    End Function

    ''' <summary>
    ''' Exceptions from the native call become -1, as do kinds with no in-memory extraction, such as
    ''' PDF and LRF.
    ''' </summary>
    Protected Shared Function ExtractMem_Mutex(ArcMode As eArcMode, hWnd As IntPtr, szCmdLine As String, ByRef lpBuffer As Byte, dwSize As UInteger, ByRef lpTime As UInteger, ByRef lpwAttr As UInt16, ByRef lpdwWriteSize As UInteger) As Integer
        Try
            Select Case ArcMode
                Case eArcMode.Lha
                    Return Unlha.UnlhaExtractMem(hWnd, szCmdLine, lpBuffer, dwSize, lpTime, lpwAttr, lpdwWriteSize)

                Case eArcMode.Zip
                    Return Unzip.UnZipExtractMem(hWnd, szCmdLine, lpBuffer, dwSize, lpTime, lpwAttr, lpdwWriteSize)

                Case eArcMode.SevenZip
                    Return SevenZip.SevenZipExtractMem(hWnd, szCmdLine, lpBuffer, dwSize, lpTime, lpwAttr, lpdwWriteSize)

                Case eArcMode.Rar
                    Return Unrar.UnrarExtractMem(hWnd, szCmdLine, lpBuffer, dwSize, lpTime, lpwAttr, lpdwWriteSize)
            End Select
        Catch ex As Exception
            Return -1
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' メモリ上のファイルデータを圧縮
    ''' </summary>
    ''' <param name="szCmdLine">指定的コマンドと書庫ファイルをセットする</param>
    ''' <param name="lpBuffer">ファイルデータ</param>
    ''' <param name="dwSize">サイズ</param>
    ''' <param name="lpTime">時刻</param>
    ''' <param name="lpwAttr">属性</param>
    ''' <param name="lpdwWriteSize">圧縮時のサイズ</param>
    Public Shared Function CompressMem(ArcMode As eArcMode, hWnd As IntPtr, szCmdLine As String, ByRef lpBuffer As Byte, dwSize As UInteger, lpTime As UInteger, lpwAttr As UInt16, ByRef lpdwWriteSize As UInteger) As Integer


        ' Dispatches in-memory compression to the same per-kind wrappers. Kinds without a backend
        ' return 0.
        Select Case ArcMode
            Case eArcMode.Lha
                Return Unlha.UnlhaCompressMem(hWnd, szCmdLine, lpBuffer, dwSize, lpTime, lpwAttr, lpdwWriteSize)

            Case eArcMode.Zip
                Return Unzip.UnzipCompressMem(hWnd, szCmdLine, lpBuffer, dwSize, lpTime, lpwAttr, lpdwWriteSize)

            Case eArcMode.SevenZip
                Return SevenZip.SevenZipCompressMem(hWnd, szCmdLine, lpBuffer, dwSize, lpTime, lpwAttr, lpdwWriteSize)

            Case eArcMode.Rar
                Return Unrar.UnrarCompressMem(hWnd, szCmdLine, lpBuffer, dwSize, lpTime, lpwAttr, lpdwWriteSize)
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Runs a command line through the kind's DLL. For Zip the Unzip.UnZip entry point is used, and
    ''' kinds without a backend return 0.
    ''' </summary>
    Public Shared Function Melt(ArcMode As eArcMode, hwnd As IntPtr, szCmdLine As String, szOutput As StringBuilder, dwSize As Integer) As Integer
        Select Case ArcMode
            Case eArcMode.Lha
                Return Unlha.RunCommand(hwnd, szCmdLine, szOutput, dwSize)
            Case eArcMode.Zip
                Return Unzip.UnZip(hwnd, szCmdLine, szOutput, dwSize)

            Case eArcMode.SevenZip
                Return SevenZip.RunCommand(hwnd, szCmdLine, szOutput, dwSize)

            Case eArcMode.Rar
                Return Unrar.RunCommand(hwnd, szCmdLine, szOutput, dwSize)
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Same dispatch as Melt, except that Zip goes to ZipJ.Zip.
    ''' </summary>
    Public Shared Function Compress(ArcMode As eArcMode, hwnd As IntPtr, szCmdLine As String, szOutput As StringBuilder, dwSize As Integer) As Integer
        Select Case ArcMode
            Case eArcMode.Lha
                Return Unlha.RunCommand(hwnd, szCmdLine, szOutput, dwSize)

            Case eArcMode.Zip
                Return ZipJ.Zip(hwnd, szCmdLine, szOutput, dwSize)

            Case eArcMode.SevenZip
                Return SevenZip.RunCommand(hwnd, szCmdLine, szOutput, dwSize)

            Case eArcMode.Rar
                Return Unrar.RunCommand(hwnd, szCmdLine, szOutput, dwSize)
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Carries file names to ZipE.ZpArchive in CompressEX.
    ''' </summary>
    Public Structure ZIPnames
        Dim zFiles() As String
    End Structure

    ''' <summary>
    ''' For Zip, the command goes to ZipE.ZpArchive with a fresh ZIPnames, and szOutput and dwSize
    ''' are not used. Other kinds match Compress.
    ''' </summary>
    Public Shared Function CompressEX(ArcMode As eArcMode, hwnd As IntPtr, szCmdLine As String, szOutput As StringBuilder, dwSize As Integer) As Integer
        Select Case ArcMode
            Case eArcMode.Lha
                Return Unlha.RunCommand(hwnd, szCmdLine, szOutput, dwSize)

            Case eArcMode.Zip

                Dim zn As ZIPnames
                Return ZipE.ZpArchive(hwnd, szCmdLine, zn)

            Case eArcMode.SevenZip
                Return SevenZip.RunCommand(hwnd, szCmdLine, szOutput, dwSize)

            Case eArcMode.Rar
                Return Unrar.RunCommand(hwnd, szCmdLine, szOutput, dwSize)
        End Select
        Return 0
    End Function

    Private Shared Function IsInsideFolder(baseDir As String, target As String) As Boolean
        Dim fullBase As String = System.IO.Path.GetFullPath(baseDir)
        ' The trailing separator stops a sibling such as "C:\app\tmp2\x" from matching base
        ' "C:\app\tmp".
        If Not fullBase.EndsWith(IO.Path.DirectorySeparatorChar) Then fullBase &= IO.Path.DirectorySeparatorChar
        Dim fullTarget As String = System.IO.Path.GetFullPath(target)
        ' The target must be strictly longer than the base, so the base folder itself does not
        ' count as inside. The comparison ignores case.
        Return fullTarget.Length > fullBase.Length AndAlso fullTarget.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' GetShortPathName only resolves existing paths. Any failure (result 0) is thrown as an
    ''' exception, which both callers in this class swallow.
    ''' </summary>
    Public Shared Function GetShortPath(path As String) As String
        Dim result As Integer
        ' Capacity 1023 is passed to the API as the buffer size in characters.
        Dim buf = New StringBuilder(1024 - 1)
        result = GetShortPathName(path, buf, buf.Capacity)

        If result = 0 Then
            If g.EN Then
                Throw New Exception("Failed to get short file names.")
            Else
                Throw New Exception("短いファイル名の取得に失敗しました。")
            End If
        End If
        GetShortPath = buf.ToString()
    End Function

    ''' <summary>
    ''' CharSet Auto picks the platform's character variant of the kernel32 function. It returns the
    ''' length of the short path, or 0 on failure.
    ''' </summary>
    <Runtime.InteropServices.DllImport("kernel32.dll", CharSet:=Runtime.InteropServices.CharSet.Auto, entrypoint:="GetShortPathName")> _
  Private Shared Function GetShortPathName( _
       <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> _
         ByVal lpszLongPath As String, _
       <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> _
         ByVal lpszShortPath As StringBuilder, _
    ByVal cchBuffer As Integer) As Integer
    End Function

End Class
