''' <summary>Job 6 (the barcode drop area) on every container, and the PDF parts it rests on.</summary>
Public Class BarcodeTests

    ''' <summary>
    ''' Drops one path in BarCode mode and returns the form for the caller to dispose.
    ''' </summary>
    Private Shared Function DropOnBarcodeArea(path As String) As frmMain
        Dim f As frmMain = NewForm()
        f.SetRenameFiles({path}, Cini.eDropMode.BarCode, False)
        Return f
    End Function

    <Fact>
    Public Sub Job6_FindsTheIsbnInEveryContainer()
        WriteIni()
        Dim dir As String = NewFolder()
        Dim images As String = Path.Combine(dir, "book")
        Directory.CreateDirectory(Path.Combine(images, "sub"))
        ' The expected value ends in 7, the EAN check digit of these 12 digits: weighting the
        ' digits 1 and 3 alternately sums to 53, and 10 - 3 = 7.
        WriteBarcodes(Path.Combine(images, "sub", "p1.png"), "978400000001")
        RunTool("bsdtar", "-a -cf ../book.zip sub", images)
        RunTool("bsdtar", "--format 7zip -cf ../book.7z sub", images)
        RunTool("lha", "-a ../book.lzh sub/p1.png", images)
        WriteRar(Path.Combine(dir, "book.rar"), "sub\p1.png", File.ReadAllBytes(Path.Combine(images, "sub", "p1.png")))
        WritePdf(Path.Combine(dir, "book.pdf"), Nothing, JpegOf(Path.Combine(images, "sub", "p1.png")))
        ' The archives already hold sub/p1.png, and the loose file moves to the top of the book
        ' folder; its size is read back below.
        File.Move(Path.Combine(images, "sub", "p1.png"), Path.Combine(images, "p1.png"))

        For Each container As String In {"book", "book.zip", "book.lzh", "book.rar", "book.7z", "book.pdf"}
            Using f As frmMain = DropOnBarcodeArea(Path.Combine(dir, container))
                Assert.Equal("9784000000017", f.txtIsbn.Text)
                Assert.Equal("星の航海 第03巻 (ソラ・コミックス)", f.txtTitle.Text)
            End Using
        Next

        ' The archive DLL gives back the entry's size through its pointer.
        Dim size As Long = New FileInfo(Path.Combine(images, "p1.png")).Length
        ' data(0) is passed ByRef as the start of a buffer sized exactly to the entry.
        Dim data(CInt(size) - 1) As Byte, time As UInteger, attr As UShort, written As UInteger
        ' A return value of 0 means success, and written must equal the entry's full size.
        Assert.Equal(0, Arc.ExtractMem(Arc.eArcMode.Zip, IntPtr.Zero, "--i """ & Path.Combine(dir, "book.zip") & """ ""sub/p1.png""", data(0), CUInt(size), time, attr, written))
        Assert.Equal(CUInt(size), written)
    End Sub

    <Fact>
    Public Sub Job6_NoBarcodeOrIsbnWithCCode()
        WriteIni()
        Dim blank As String = NewFolder()
        Using b As New Bitmap(300, 200)
            Graphics.FromImage(b).Clear(Color.White)
            b.Save(Path.Combine(blank, "p1.png"), Imaging.ImageFormat.Png)
        End Using
        Using f As frmMain = DropOnBarcodeArea(blank)
            Assert.Contains("バーコード取得が出来ませんでした", f.TextBox1.Text)
            Assert.Equal("", f.txtIsbn.Text)
        End Using

        Dim both As String = NewFolder()
        ' The same check-digit rule gives 4 for the ISBN digits (sum 56) and 8 for the C-code
        ' digits (sum 72).
        WriteBarcodes(Path.Combine(both, "cover.png"), "978400000002", "192007900400")
        Using f As frmMain = DropOnBarcodeArea(both)
            Assert.Equal("9784000000024", f.txtIsbn.Text)
            Assert.Equal("1920079004008", f.txtCCode.Text)
            Assert.Equal({"一般", "単行本", "芸術･生活", "コミックス･劇画"}, {f.txtCcode1.Text, f.txtCcode2.Text, f.txtCcode3.Text, f.txtCcode4.Text})
        End Using
    End Sub

    <Fact>
    Public Sub PdfImageListNamesEachImagePageAndGivesItsImage()
        Dim pdf As String = Path.Combine(NewFolder(), "list.pdf")
        Dim jpg As Byte()
        Using b As New Bitmap(64, 48), ms As New MemoryStream
            Graphics.FromImage(b).Clear(Color.Gray)
            b.Save(ms, Imaging.ImageFormat.Jpeg)
            jpg = ms.ToArray()
        End Using
        WritePdf(pdf, Nothing, jpg)

        ' Page 1 has no image, so the single entry is page 2, with depth 24 (8 bits times 3 for
        ' DeviceRGB), size 64x48 and rotation 0.
        Dim list = Assert.IsType(Of ArrayList)(Arc.GetArchiveList(Arc.eArcMode.PDF, IntPtr.Zero, pdf))
        Dim entry = CType(Assert.Single(list), Arc.INDIVIDUALINFO)
        Assert.Equal("I00002-24-64-48-0.jpg", entry.szFileName)
        ' GetImage reads the page and the rotation from the name; with a rotation of 0, PdfRotate
        ' leaves the 64x48 size unchanged.
        Using img As Bitmap = CPDFdump_iTextSharp.GetImage(pdf, entry.szFileName, CInt(entry.dwOriginalSize), True, 0, Color.White)
            Assert.Equal(New Size(64, 48), img.Size)
        End Using
    End Sub

    <Fact>
    Public Sub PdfPageSamplesKeepTheirColoursAndRows()
        ' The source is red, green, blue and is stored as blue, green, red, so GetPixel must still
        ' report red.
        Using img As Bitmap = CPDFdump_iTextSharp.Bytes2Image({255, 0, 0}, 1, 1, 24)
            Assert.Equal(Color.Red.ToArgb, img.GetPixel(0, 0).ToArgb)
        End Using
        ' 1 bit, 10 pixels a row, each row padded to 2 bytes: a black row, then a white one.
        Using img As Bitmap = CPDFdump_iTextSharp.Bytes2Image({0, 0, 255, 192}, 10, 2, 1)
            ' Row 0's zero bits give 0 (black). In row 1, 255 gives eight top values and 192
            ' (11000000) two more, each mapping to 255; the row's padding bits are skipped.
            Assert.Equal({Color.Black.ToArgb, Color.Black.ToArgb, Color.White.ToArgb, Color.White.ToArgb},
                         {img.GetPixel(0, 0).ToArgb, img.GetPixel(9, 0).ToArgb, img.GetPixel(0, 1).ToArgb, img.GetPixel(9, 1).ToArgb})
        End Using
    End Sub

    <Fact>
    Public Sub Job5_PdfPropertiesWrittenWithOrWithoutBackup()
        Dim dir As String = NewFolder()
        For Each backup As Boolean In {True, False}
            ' Concatenating the Boolean gives bookTrue.pdf and bookFalse.pdf, so each mode has its
            ' own file and backup name.
            Dim pdf As String = Path.Combine(dir, "book" & backup & ".pdf")
            WritePdf(pdf, New Byte()() {Nothing})
            Assert.True(CPDFInfo.SetProperty(pdf, "題名", "著者", "9784000000017", backup))
            Dim reader As New iTextSharp.text.pdf.PdfReader(pdf)
            Assert.Equal({"題名", "著者", "9784000000017"}, {reader.Info("Title"), reader.Info("Author"), reader.Info("Subject")})
            reader.Close()
            ' A .bak file exists only when backup is True.
            Assert.Equal(backup, File.Exists(Path.ChangeExtension(pdf, ".PDF.bak")))
        Next
    End Sub

End Class
