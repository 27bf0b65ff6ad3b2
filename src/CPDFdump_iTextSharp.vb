' Lists the image pages of a PDF and decodes them into bitmaps, using one iTextSharp reader kept
' open in shared static state. LoadPDF(file) opens the PDF once and caches one name string per
' page carrying page number, depth, size, rotation and an object number. GetImage parses such a
' name, reloads the reader when another PDF is asked for, decodes the page through the reader
' overload and applies the stored rotation. GetImage does this work under a named mutex because
' the reader, file name and list are shared. Helpers alongside turn raw pixel or fax buffers into
' images, read raw byte ranges from a file, and rewrite a PDF's title, author and subject through
' a temporary copy.
Option Explicit On

Partial Public Class CPDFdump_iTextSharp
    ''' <summary>
    ''' Name of the PDF the cached list belongs to. It is set only after every page has been listed
    ''' and is cleared when a reload starts, so a failed or interrupted load never passes the cache
    ''' test.
    ''' </summary>
    Private Shared CPDFdump_iTextSharp_filename As String = ""
    Private Shared CPDFdump_iTextSharp_imgList As ArrayList  '画像リスト
    ''' <summary>
    ''' The open PdfReader, kept between calls and used late-bound through Object; it stays open
    ''' until a load of another file replaces it.
    ''' </summary>
    Private Shared CPDFdump_iTextSharp_reader As Object
    ''' <summary>
    ''' Message of the exception from the last failed open; it is cleared at the start of every
    ''' reload.
    ''' </summary>
    Public Shared ErrMsg As String = ""

    ''' <summary>
    ''' スレッドの同期を取り、画像取得を行う（iTextSharpはスレッドセーフでも再入可能でもない為スレッドの同期が必要)
    ''' </summary>
    Protected Shared mutex_iTextSharpGetImage As New Threading.Mutex(False, "iTextSharpGetImage")

    ''' <summary>
    ''' iTextSharpでPDFを読み込む
    ''' </summary>
    ''' <param name="file">PDF file</param>
    ''' <returns>画像情報</returns>
    Public Shared Function LoadPDF(ByVal file As String) As ArrayList
        ' A cache hit returns the existing list object itself, so every caller of the same file
        ' shares one list.
        If file = CPDFdump_iTextSharp_filename AndAlso CPDFdump_iTextSharp_reader IsNot Nothing AndAlso CPDFdump_iTextSharp_imgList IsNot Nothing Then Return CPDFdump_iTextSharp_imgList

        ErrMsg = ""
        CPDFdump_iTextSharp_filename = ""
        CPDFdump_iTextSharp_imgList = New ArrayList
        ' The old reader is closed before it is replaced; any error from Close is swallowed so
        ' that a broken reader cannot block loading the new file.
        If CPDFdump_iTextSharp_reader IsNot Nothing Then
            Try
                CPDFdump_iTextSharp_reader.Close()
            Catch ex As Exception
            End Try
            CPDFdump_iTextSharp_reader = Nothing
        End If
        ' If the open fails, the method returns Nothing with ErrMsg set, the reader Nothing and
        ' the file name empty, so the next call tries again.
        Try
            CPDFdump_iTextSharp_reader = New iTextSharp.text.pdf.PdfReader(file)
        Catch ex As Exception
            ErrMsg = ex.Message
            Return Nothing
        End Try

        Dim pages As Integer = CPDFdump_iTextSharp_reader.NumberOfPages

        For p As Integer = 1 To pages
            Dim rotate As Integer = CPDFdump_iTextSharp_reader.GetPageRotation(p)
            Dim objNum As Integer = 0
            Dim width As Integer = 0
            Dim Height As Integer = 0
            Dim Depth As Integer = 0
            Dim Ext As String = ".jpg"

            Dim c As Drawing.Color
            ' The call passes fax level 0 and False. The values left in width, Height, Depth,
            ' objNum and Ext afterwards build the entry; a zero objNum leaves the page out of the
            ' list.
            LoadPDF(CPDFdump_iTextSharp_reader, p, width, Height, Depth, objNum, Ext, 0, c, False)
            If objNum Then
                ' For example, page 3, depth 24, 800 by 600, rotation 90, ".jpg" and object 12
                ' give "I00003-24-800-600-90.jpg,12"; GetImage later reads the page from the first
                ' field and the rotation from the fifth.
                CPDFdump_iTextSharp_imgList.Add("I" & p.ToString("00000") & "-" & Depth.ToString("0") & "-" & width.ToString("0") & "-" & Height.ToString("0") & "-" & rotate.ToString("0") & Ext & "," & objNum.ToString("0"))
            End If
        Next
        CPDFdump_iTextSharp_filename = file
        Return CPDFdump_iTextSharp_imgList
    End Function

    ''' <summary>
    ''' 画像バッファからビットマップを作成する
    ''' </summary>
    ''' <param name="imgBuff">イメージバッファ</param>
    ''' <param name="width">幅</param>
    ''' <param name="Height">高さ</param>
    ''' <param name="depth">色深度</param>
    ''' <returns>画像</returns>
    Public Shared Function Bytes2Image(ByRef imgBuff() As Byte, ByVal width As Integer, ByVal Height As Integer, ByVal depth As Integer) As Drawing.Image
        ' The bitmap is 32bpp ARGB but is locked as 24bpp RGB, so each pixel is written as three
        ' bytes. Stride is the padded row length: a 10-pixel row needs 30 bytes and gets a stride
        ' of 32.
        Dim Bit As New Drawing.Bitmap(width, Height, Imaging.PixelFormat.Format32bppArgb)

        Dim bitDat As Imaging.BitmapData = Bit.LockBits(New Drawing.Rectangle(0, 0, width, Height), Drawing.Imaging.ImageLockMode.WriteOnly, Drawing.Imaging.PixelFormat.Format24bppRgb)
        Dim scan0 As IntPtr = bitDat.Scan0    'ロックされたメモリへのポインタ取得
        Dim iStride As Integer = bitDat.Stride  '24bitは3倍の幅
        Dim Bytes As Integer = bitDat.Height * bitDat.Stride
        ' col starts zeroed, so any pixel the loops never reach stays black.
        Dim col(Bytes - 1) As Byte
        Dim x, y, loc As Integer, PX As Integer
        Select Case depth
            ' For 8-bit gray, source rows are width bytes with no padding, and each byte goes to
            ' blue, green and red alike. With width 10, pixel (2,1) reads source byte 12 and
            ' writes at 32+6=38.
            Case 8
                For y = 0 To Height - 1
                    For x = 0 To width - 1
                        loc = y * width + x
                        ' Exit For leaves only the column loop, but every later row also stops at
                        ' once because loc only grows.
                        If loc >= imgBuff.Length Then Exit For
                        PX = y * iStride + x * 3
                        col(PX) = imgBuff(loc)
                        col(PX + 1) = imgBuff(loc)
                        col(PX + 2) = imgBuff(loc)
                    Next
                Next
            Case 24
                For y = 0 To Height - 1
                    For x = 0 To width - 1
                        ' Source rows are width*3 bytes with no padding, red, green, blue; the
                        ' bitmap holds each pixel as blue, green, red.
                        Dim ip As Integer = y * width * 3 + x * 3   'imgBuffから一次元の位置
                        ' With width 10, pixel (1,1) reads source bytes 33 to 35 and writes bitmap
                        ' bytes 35 to 37.
                        If ip + 2 >= imgBuff.Length Then Exit For
                        Dim bp As Integer = y * iStride + x * 3   'bitmapから一次元の位置
                        col(bp) = imgBuff(ip + 2)
                        col(bp + 1) = imgBuff(ip + 1)
                        col(bp + 2) = imgBuff(ip)
                    Next
                Next
            Case Else
                Dim i, imgindex As Integer
                ' Depth 1 gives a top value of 1 and a factor of 128, depth 2 gives 3 and 64, and
                ' depth 4 gives 15 and 16. The top value is forced to 255 so that white reaches
                ' full brightness: depth 2 maps 0,1,2,3 to 0,64,128,255.
                Dim maxsrc As Byte = CByte(Math.Pow(2, depth) - 1)
                Dim magnification As Integer = CInt(256 / Math.Pow(2, depth))
                Dim maxbmp As Byte = CByte(Math.Pow(2, depth) - 1)
                ' i walks col and imgindex walks the source. loc is the bit offset in the current
                ' source byte, counted from the most significant bit. x counts columns and PX
                ' counts rows; both start at 0 because no other case ran.
                imgindex = 0
                i = 0
                loc = 0
                While i < col.Length And imgindex < imgBuff.Length
                    If depth >= 8 Then
                        col(i) = imgBuff(imgindex)
                        i += 1
                        imgindex += 1
                    Else
                        ' Stops when fewer than three bytes remain for the next pixel.
                        If i + 2 >= col.Length Then Exit While
                        y = imgBuff(imgindex)
                        ' The shift brings the sample at offset loc to the bottom bits: depth 1 at
                        ' loc 0 shifts by 7 to take the top bit, and depth 4 at loc 4 shifts by 0
                        ' to take the low nibble. y is reused here as the sample value.
                        y >>= 8 - depth - loc
                        y = y And maxbmp
                        If y = maxsrc Then
                            y = 255
                        Else
                            y = y * magnification
                            If y > 255 Then y = 255
                        End If
                        col(i) = CByte(y)
                        i += 1
                        col(i) = CByte(y)
                        i += 1
                        col(i) = CByte(y)
                        i += 1
                        loc += depth
                        If loc >= 8 Then
                            loc = 0
                            imgindex += 1
                        End If
                        ' A row ends: the bitmap row is padded to iStride, and the source row to
                        ' a whole byte.
                        x += 1
                        ' With depth 1 and width 10, a row uses 10 bits, so loc is 2 when the row
                        ' ends and the rest of the second byte is skipped; i jumps from 30 to 32
                        ' for the next row.
                        If x = width Then
                            x = 0
                            PX += 1
                            i = PX * iStride
                            If loc <> 0 Then
                                loc = 0
                                imgindex += 1
                            End If
                        End If
                    End If
                End While
        End Select


        ' bit.datの場所にcolの色配列をコピー
        Runtime.InteropServices.Marshal.Copy(col, 0, scan0, col.Length)

        'ロック解除
        Bit.UnlockBits(bitDat)

        ' The pixels were committed by UnlockBits; the bitmap is returned undisposed, and the
        ' caller owns it.
        Return Bit
    End Function

    ''' <summary>
    ''' PDFからファイルライクバッファリング無しで読む
    ''' </summary>
    Public Shared Function ExtractMem(ByVal ArchiveFile As String, ByVal file As String, ByVal len As Integer) As Byte()
        ' A zero length returns Nothing before the file is touched.
        If len = 0 Then Return Nothing
        Dim Abuff() As Byte
        Dim SeekPos As Integer
        Dim stmod As IO.Stream
        Try
            Dim Ext As String = IO.Path.GetExtension(file)
            ' The sixth dash-separated field (index 5) is read with Val as a byte offset into
            ' ArchiveFile, taking its leading number. A missing field or a file that cannot be
            ' opened goes to the Catch and returns Nothing, and so does a zero offset.
            Dim SFile() As String = IO.Path.GetFileNameWithoutExtension(file).Split("-"c)

            ' A leading "A" on the second field is stripped; the result is not used further.
            Dim bAF As Boolean = SFile(1).Substring(0, 1) = "A"
            If bAF Then SFile(1) = SFile(1).Substring(1)

            SeekPos = CInt(Val(SFile(5)))
            If SeekPos = 0 Then Return Nothing
            stmod = New IO.FileStream(ArchiveFile, IO.FileMode.Open, IO.FileAccess.Read)
        Catch ex As Exception
            Return Nothing
        End Try
        ' Seek and Read sit outside the Try, so their exceptions reach the caller. If Read returns
        ' fewer than len bytes, the tail of Abuff stays zero.
        stmod.Seek(SeekPos, IO.SeekOrigin.Begin)

        ReDim Abuff(len - 1)
        stmod.Read(Abuff, 0, len)
        stmod.Close()
        stmod.Dispose()
        Return Abuff
    End Function

    ''' <summary>
    ''' PDFページから画像を取得して返す
    ''' </summary>
    ''' <param name="ArchiveFile">PDF archive file name</param>
    ''' <param name="file">リストファイル名 IxxxxxAyyyy-i-w-h-d.jpg,yyyy</param>
    ''' <param name="len">yyyy:xrefに於けるPDFオブジェクト番号</param>
    ''' <param name="PdfRotate">PDFの指定に従い回転をする場合true</param>
    ''' <param name="faxLevel">FAX補正レベル</param>
    ''' <param name="BackColor">BackGroundColor</param>
    ''' <param name="setRotate">指定回転</param>
    ''' <returns>画像</returns>
    Public Shared Function GetImage(ByVal ArchiveFile As String, ByVal file As String, ByVal len As Integer, ByVal PdfRotate As Boolean, ByVal faxLevel As Integer, ByVal BackColor As Drawing.Color, Optional ByVal setRotate As Integer = -1) As Drawing.Bitmap
        ' The mutex is named, so it is shared system-wide by name. It is held across the reload
        ' and the decoding because both use the shared reader, and the Finally releases it on
        ' every path.
        Try
            'スレッドの同期を取り、画像取得を行う（iTextSharpはスレッドセーフでも再入可能でもない為スレッドの同期が必要)
            mutex_iTextSharpGetImage.WaitOne()
            ' If this reload fails, the reader passed below is Nothing.
            If CPDFdump_iTextSharp_filename <> ArchiveFile Or CPDFdump_iTextSharp_reader Is Nothing Then
                LoadPDF(ArchiveFile)
            End If
            ' Substring(1) drops the leading letter: "I00003-24-800-600-90.jpg" gives the fields
            ' 00003, 24, 800, 600 and 90, so the page is 3.
            Dim SFile() As String = IO.Path.GetFileNameWithoutExtension(file).Substring(1).Split("-"c)
            Dim Page As Integer = CInt(SFile(0))
            Dim rt As Integer = 0
            Dim width As Integer
            Dim Height As Integer
            Dim Depth As Integer
            Dim iPdfRotate As Integer = 0
            Dim Ext As String = ""
            Dim img As Drawing.Image = LoadPDF(CPDFdump_iTextSharp_reader, Page, width, Height, Depth, rt, Ext, faxLevel, BackColor, True)
            If Not img Is Nothing Then
                If PdfRotate Then
                    ' The rotation comes from the name, as recorded at listing time. Only 90, 180
                    ' and 270 are applied; any other value leaves the image as it is.
                    iPdfRotate = CInt(SFile(4))
                    If iPdfRotate Then
                        If iPdfRotate = 90 Then
                            img.RotateFlip(Drawing.RotateFlipType.Rotate90FlipNone)
                        ElseIf iPdfRotate = 180 Then
                            img.RotateFlip(Drawing.RotateFlipType.Rotate180FlipNone)
                        ElseIf iPdfRotate = 270 Then
                            img.RotateFlip(Drawing.RotateFlipType.Rotate270FlipNone)
                        End If
                    End If
                End If
            End If

            ' The cast throws if the image is not a Bitmap; that exception, like any other,
            ' returns Nothing.
            Return CType(img, Drawing.Bitmap)
        Catch ex As Exception
            Return Nothing
        Finally
            'スレッドの同期を元に戻す
            mutex_iTextSharpGetImage.ReleaseMutex()
        End Try

    End Function

#Region "FAX2TIFF"
    ''' <summary>
    ''' The result is exactly retSize + 184 bytes. It holds an 8-byte header, the raw data unchanged
    ''' at offset 8, two 8-byte value pairs, a 2-byte entry count, 13 entries of 12 bytes each and 2
    ''' closing bytes.
    ''' </summary>
    Public Shared Function Fax2Tiff(ByRef buff() As Byte, ByVal width As Integer, ByVal height As Integer) As Byte()
        Dim tempDesc As Integer
        Dim tempOffset As Integer
        Dim tempOffsetY As Integer
        Dim dataSize As Integer
        Dim retSize As Integer
        retSize = buff.Length
        'mallocはCの系統でnewに相当するコマンドであります
        Dim tiff() As Byte = New Byte(retSize + 183) {}
        Dim cnt As Integer     'ポインタをカウント

        cnt = 0
        'Image File Header
        tiff(cnt) = &H49
        cnt = cnt + 1
        tiff(cnt) = &H49
        cnt = cnt + 1
        tiff(cnt) = &H2A
        cnt = cnt + 1
        tiff(cnt) = 0
        cnt = cnt + 1
        'Offset to first IFD
        tiff(cnt) = 0
        cnt = cnt + 1
        tiff(cnt) = 0
        cnt = cnt + 1
        tiff(cnt) = 0
        cnt = cnt + 1
        tiff(cnt) = 0
        cnt = cnt + 1

        ' tempDesc is 8, where the data starts; it becomes the value of the tag 273 entry.
        tempDesc = cnt

        Dim p As Integer
        For p = 0 To retSize - 1
            tiff(cnt) = buff(p)
            cnt = cnt + 1
        Next

        ' tempOffset and tempOffsetY mark where the two value pairs start; the tag 282 and 283
        ' entries point there. Each pair is two 4-byte numbers whose unset bytes remain zero from
        ' array creation.
        tempOffset = cnt

        'IFD for iOffsetXResolution
        tiff(cnt) = &H6
        cnt = cnt + 1
        tiff(cnt) = 0
        cnt = cnt + 1
        tiff(cnt) = 0
        cnt = cnt + 1
        tiff(cnt) = 0
        cnt = cnt + 1
        ' A RATIONAL is two LONGs: the denominator 1 follows.
        tiff(cnt) = 1
        cnt = cnt + 4

        tempOffsetY = cnt

        'IFD for iOffsetYResolution
        tiff(cnt) = &H6
        cnt = cnt + 1
        tiff(cnt) = 0
        cnt = cnt + 1
        tiff(cnt) = 0
        cnt = cnt + 1
        tiff(cnt) = 0
        cnt = cnt + 1
        tiff(cnt) = 1
        cnt = cnt + 4
        ' dataSize is the offset of the entry table. It is patched into bytes 4 to 7 at the end,
        ' because it is known only after the data has been copied.
        dataSize = cnt

        'NO of Directories in this table = 0x0D
        tiff(cnt) = &HD
        cnt = cnt + 1
        tiff(cnt) = 0
        cnt = cnt + 1

        ' Each call writes 12 bytes and advances cnt. CUInt throws OverflowException for a
        ' negative width or height.
        SetIFD(tiff, cnt, 254, 4, 1, 0)
        SetIFD(tiff, cnt, 256, 3, 1, CUInt(width))
        SetIFD(tiff, cnt, 257, 3, 1, CUInt(height))
        SetIFD(tiff, cnt, 258, 3, 1, 1)
        SetIFD(tiff, cnt, 259, 3, 1, 4)
        SetIFD(tiff, cnt, 262, 3, 1, 0)
        SetIFD(tiff, cnt, 273, 4, 1, CUInt(tempDesc))
        SetIFD(tiff, cnt, 277, 3, 1, 1)
        SetIFD(tiff, cnt, 278, 4, 1, CUInt(height))

        SetIFD(tiff, cnt, 279, 4, 1, CUInt(retSize))
        SetIFD(tiff, cnt, 282, 5, 1, CUInt(tempOffset))
        SetIFD(tiff, cnt, 283, 5, 1, CUInt(tempOffsetY))
        SetIFD(tiff, cnt, 296, 3, 1, 2)

        'End of IFD table
        tiff(cnt) = 0
        cnt = cnt + 1
        tiff(cnt) = 0
        cnt = cnt + 1
        'NEXTIFD
        Dim ch() As Byte = System.BitConverter.GetBytes(dataSize)
        tiff(4) = ch(0)
        tiff(5) = ch(1)
        tiff(6) = ch(2)
        tiff(7) = ch(3)

        Return tiff
    End Function

    ''' <summary>
    ''' Writes the tag and the type as 2 bytes each, then the count and the value as 4 bytes each,
    ''' in BitConverter's machine byte order. pos is passed ByRef so the caller can chain calls.
    ''' </summary>
    Private Shared Sub SetIFD(ByRef tiff() As Byte, ByRef pos As Integer, ByVal tag As UShort, ByVal type As UShort, ByVal len As UInteger, ByVal value As UInteger)
        Dim bytes As Byte()

        bytes = System.BitConverter.GetBytes(tag)
        tiff(pos) = bytes(0)
        pos = pos + 1
        tiff(pos) = bytes(1)
        pos = pos + 1
        bytes = System.BitConverter.GetBytes(type)
        tiff(pos) = bytes(0)
        pos = pos + 1
        tiff(pos) = bytes(1)
        pos = pos + 1
        bytes = System.BitConverter.GetBytes(len)
        tiff(pos) = bytes(0)
        pos = pos + 1
        tiff(pos) = bytes(1)
        pos = pos + 1
        tiff(pos) = bytes(2)
        pos = pos + 1
        tiff(pos) = bytes(3)
        pos = pos + 1
        bytes = System.BitConverter.GetBytes(value)
        tiff(pos) = bytes(0)
        pos = pos + 1
        tiff(pos) = bytes(1)
        pos = pos + 1
        tiff(pos) = bytes(2)
        pos = pos + 1
        tiff(pos) = bytes(3)
        pos = pos + 1
    End Sub
#End Region

End Class

Public Class CPDFInfo

    Public Const ITEXTSHARPDLL As String = "iTextSharp.LGPLv2.Core.dll"
    Public Shared Function ExistsiTextSharp() As Boolean
        ' Returns True when the DLL is found at the path built from GetAppPath and YenMark;
        ' otherwise it shows a warning box and returns False.
        If IO.File.Exists(YenMark(GetAppPath()) & ITEXTSHARPDLL) Then Return True
        Dim msg As String
        msg = "iTextSharp.dllが見つからないため、PDFプロパティ反映は利用できません。" & vbCrLf & _
              "http://sourceforge.jp/projects/sfnet_itextsharp/"
        MsgBox(msg, MsgBoxStyle.Exclamation)
        Return False
    End Function


    ''' <summary>
    ''' PDFファイル情報の書き込み（必要性無し）
    ''' </summary>
    ''' <param name="ReadFile">PDFファイル名</param>
    ''' <param name="title">Title</param>
    ''' <param name="author">Author</param>
    ''' <param name="subject">Subject</param>
    ''' <param name="bBackup">ReadFile.PDF.bakが存在しない場合作成（上書き）</param>
    ''' <remarks>iTextSharpの書式を反映</remarks>
    Public Shared Function SetProperty(ByVal ReadFile As String, ByVal title As String, ByVal author As String, ByVal subject As String, ByVal bBackup As Boolean) As Boolean
        ' ChangeExtension replaces the last extension, so "doc.pdf" gives "doc.PDF.bak" and
        ' "doc.PDF.new".
        Dim bakfile As String = System.IO.Path.ChangeExtension(ReadFile, ".PDF.bak")
        Dim newfile As String
        newfile = System.IO.Path.ChangeExtension(ReadFile, ".PDF.new")
        If IO.File.Exists(ReadFile) = False Then Return False

        Dim reader As Object = Nothing
        Dim Stamper As Object
        Dim fs As System.IO.FileStream = Nothing
        ' If creating the reader, the output stream or the stamper fails, whatever was opened is
        ' closed and the method returns False.
        Try
            reader = New iTextSharp.text.pdf.PdfReader(ReadFile)
            fs = New System.IO.FileStream(newfile, System.IO.FileMode.Create)
            Stamper = New iTextSharp.text.pdf.PdfStamper(reader, fs)
        Catch ex As Exception
            If fs IsNot Nothing Then fs.Close()
            If reader IsNot Nothing Then reader.Close()
            Return False
        End Try

        Try
            ' The Title, Author and Subject entries of reader.Info are overwritten, other keys are
            ' kept, and the map is handed to the stamper.
            Dim map = reader.Info
            map("Title") = title
            map("Author") = author
            map("Subject") = subject
            Stamper.MoreInfo = map

        Catch ex As Exception
            Try
                Stamper.Close()
                reader.Close()
            Catch ex2 As Exception
            End Try
            ' Closed already, so Finally leaves them.
            Stamper = Nothing
            If System.IO.File.Exists(newfile) Then System.IO.File.Delete(newfile)
            Return False
        Finally
            ' Closing the stamper writes the new file. The reader is closed too, which releases
            ' ReadFile before it is moved or deleted below.
            If Stamper IsNot Nothing Then
                Stamper.Close()
                reader.Close()
            End If
        End Try

        ' With bBackup, any existing .bak is deleted and the original becomes the .bak; otherwise
        ' the original is deleted. The new file then takes the original name. A failure at any
        ' step returns False and leaves the moves already done in place.
        If System.IO.File.Exists(newfile) Then
            Try
                If bBackup = True Then
                    If System.IO.File.Exists(bakfile) Then System.IO.File.Delete(bakfile)
                    System.IO.File.Move(ReadFile, bakfile)
                Else '利用しない
                    System.IO.File.Delete(ReadFile)

                End If
                System.IO.File.Move(newfile, ReadFile)
            Catch ex As Exception
                Return False
            End Try
            Return True
        Else
            Return False
        End If
    End Function


End Class
