Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text

''' <summary>
''' What the tests share: the folder of IsbnTitler.exe, the stand-in book site on a free port,
''' default.ini, windows answered while the program waits on them, and the test data they make.
''' </summary>
Public Module TestEnv
    ''' <summary>
    ''' Module fields are set in the order they are written: FindRoot needs AppDir, and StartServer
    ''' needs Root.
    ''' </summary>
    Public ReadOnly AppDir As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
    Public ReadOnly Root As String = FindRoot()
    Public ReadOnly Port As Integer = StartServer()

    Private Function FindRoot() As String
        Dim d As String = AppDir
        ' Walks up from the exe folder, one parent at a time, until it finds a folder that holds
        ' stubs/bookserver.py.
        Do Until File.Exists(Path.Combine(d, "stubs", "bookserver.py"))
            d = Path.GetDirectoryName(d)
        Loop
        Return d
    End Function

    Public Function FreePort() As Integer
        ' Binding to port 0 lets the system choose a free port. Stopping the listener releases it,
        ' so the next caller can bind it.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    Private Function StartServer() As Integer
        Dim p As Integer = FreePort()
        ' Starts the book server under python3 on the chosen port. It is killed when the test
        ' process exits.
        Dim server As Process = Process.Start(New ProcessStartInfo("python3", """" & Path.Combine(Root, "stubs", "bookserver.py") & """ " & p) With {.UseShellExecute = False})
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() server.Kill()
        ' Tries to connect up to 100 times, 100 ms apart (about 10 seconds), so tests start only
        ' once the server accepts connections.
        For i As Integer = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", p)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Return p
    End Function

    ''' <summary>Writes default.ini beside the exe: the proxy to the stand-in site, then lines.</summary>
    Public Sub WriteIni(ParamArray lines() As String)
        ' The proxy lines always come first, pointing every search at the local server, and the
        ' caller's lines are added after them.
        File.WriteAllLines(Path.Combine(AppDir, "default.ini"), {"bProxy=True", "ProxyUrl=127.0.0.1", "ProxyPort=" & Port}.Concat(lines))
    End Sub

    ''' <summary>The main window, created and shown as g.main does.</summary>
    Public Function NewForm() As frmMain
        Dim f As New frmMain
        ' Showing the form and pumping messages lets its Load event run, so the categories and
        ' settings are in place before any test uses it.
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Runs work while a timer answers each modal window that opens: a message box is closed and
    ''' its text kept, any other window goes to answer. Returns the message box texts.
    ''' </summary>
    Public Function Answering(work As Action, Optional answer As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim done As New HashSet(Of Form)
        ' A Windows Forms timer ticks on the UI thread. Its ticks are delivered by the message
        ' loop of any modal window that work opens, even though work itself blocks.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each o As Form In Application.OpenForms
                                   ' The done set makes sure each window is handled only once,
                                   ' even if it stays open across later ticks.
                                   If Not o.Modal OrElse done.Contains(o) Then Continue For
                                   done.Add(o)
                                   ' A window counts as a message box when its type has a
                                   ' non-public instance field named msgbox_text. That field's
                                   ' value is kept as the box's text.
                                   Dim text As FieldInfo = o.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                   If text IsNot Nothing Then
                                       texts.Add(CStr(text.GetValue(o)))
                                       o.Close()
                                   Else
                                       answer(o)
                                   End If
                                   ' Only one window is handled per tick, because closing a form
                                   ' changes OpenForms while it is being enumerated.
                                   Exit For
                               Next
                           End Sub
        t.Start()
        Try
            work()
        Finally
            ' Disposing the timer in Finally stops it even when work throws, so it cannot answer
            ' windows of later tests.
            t.Dispose()
        End Try
        Return texts
    End Function

    ''' <summary>Runs IsbnTitler.exe with arguments and returns what it printed.</summary>
    Public Function RunExe(args As String) As String
        ' The exe runs under mono, and its standard output is read as UTF-8 so the Japanese text
        ' comes back intact.
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(AppDir, "IsbnTitler.exe") & """ " & args) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Encoding.UTF8}
        Using p As Process = Process.Start(psi)
            ' Reading to the end before waiting stops the child from blocking on a full output
            ' pipe. The wait then allows up to 120 seconds.
            Dim output As String = p.StandardOutput.ReadToEnd()
            Assert.True(p.WaitForExit(120000))
            Return output
        End Using
    End Function

    Public Function NewFolder() As String
        ' A GUID in "N" format (32 hex digits, no hyphens) gives each call its own empty temp
        ' folder.
        Dim d As String = Path.Combine(Path.GetTempPath(), "isbntitler-test-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    Public Sub RunTool(file As String, args As String, dir As String)
        ' Runs the tool in dir and fails the test if it exits with anything but 0.
        Using p As Process = Process.Start(New ProcessStartInfo(file, args) With {.UseShellExecute = False, .WorkingDirectory = dir})
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
        End Using
    End Sub

    ''' <summary>A PNG of the EAN-13 barcodes of codes (12 digits each, zint adds the check digit) side by side.</summary>
    Public Sub WriteBarcodes(png As String, ParamArray codes() As String)
        Dim bars As New List(Of Bitmap)
        For i As Integer = 0 To codes.Length - 1
            Dim one As String = png & i & ".png"
            ' zint writes one barcode image per code to a temp file.
            RunTool("zint", "-b 13 --scale=2 -d " & codes(i) & " -o """ & one & """", Path.GetTempPath())
            ' The bitmap is made from the file's bytes, not from the file itself, so it does not
            ' keep the file open and the file can be deleted on the next line.
            bars.Add(New Bitmap(New MemoryStream(File.ReadAllBytes(one))))
            File.Delete(one)
        Next
        ' Leaves 40 pixels before, between and after the barcodes, and 40 pixels above and below.
        ' For example, two barcodes 200 wide and 100 high give a page of 520 × 180.
        Using page As New Bitmap(bars.Sum(Function(b) b.Width + 40) + 40, bars.Max(Function(b) b.Height) + 80)
            Using g As Graphics = Graphics.FromImage(page)
                g.Clear(Color.White)
                Dim x As Integer = 40
                For Each b As Bitmap In bars
                    g.DrawImage(b, x, 40, b.Width, b.Height)
                    x += b.Width + 40
                    ' Each barcode bitmap is disposed once it has been drawn, because the page is
                    ' the only image saved.
                    b.Dispose()
                Next
            End Using
            page.Save(png, Imaging.ImageFormat.Png)
        End Using
    End Sub

    Public Function JpegOf(png As String) As Byte()
        ' Encodes the PNG again as JPEG bytes, the form WritePdf embeds as a DCT stream.
        Using b As New Bitmap(png), ms As New MemoryStream
            b.Save(ms, Imaging.ImageFormat.Jpeg)
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' A PDF of one page per item: a JPEG image (its bytes as a DCT stream), or Nothing for a page
    ''' with text only.
    ''' </summary>
    Public Sub WritePdf(pdf As String, ParamArray jpegs As Byte()())
        Dim objs As New List(Of Byte())
        Dim a As Func(Of String, Byte()) = Function(s) Encoding.ASCII.GetBytes(s)
        ' Object 1 is the catalog and object 2 is the page list. Each page then takes three
        ' objects: the page, its image and its content. So page i is object 3 + 3i, and two pages
        ' give "3 0 R 6 0 R".
        Dim kids As String = String.Join(" ", Enumerable.Range(0, jpegs.Length).Select(Function(i) (3 + i * 3) & " 0 R"))
        objs.Add(a("<< /Type /Catalog /Pages 2 0 R >>"))
        objs.Add(a("<< /Type /Pages /Kids [" & kids & "] /Count " & jpegs.Length & " >>"))
        For Each jpg As Byte() In jpegs
            Dim n As Integer = objs.Count + 1
            Dim content As String = "BT /F1 12 Tf 10 10 Td (text) Tj ET"
            ' A text-only page still gets an empty image object, so that every page keeps the
            ' three-object numbering.
            Dim image As Byte() = a("<< /Length 0 >>" & vbLf & "stream" & vbLf & vbLf & "endstream")
            If jpg IsNot Nothing Then
                Using b As New Bitmap(New MemoryStream(jpg))
                    content = "q " & b.Width & " 0 0 " & b.Height & " 0 0 cm /Im0 Do Q"
                    image = a("<< /Type /XObject /Subtype /Image /Width " & b.Width & " /Height " & b.Height & " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length " & jpg.Length & " >>" & vbLf & "stream" & vbLf).Concat(jpg).Concat(a(vbLf & "endstream")).ToArray()
                End Using
            End If
            ' n is the page's own object number. Its image and content streams are the next two
            ' objects.
            objs.Add(a("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 600 400] /Resources << /XObject << /Im0 " & (n + 1) & " 0 R >> >> /Contents " & (n + 2) & " 0 R >>"))
            objs.Add(image)
            ' The stream length is content.Length, because the content is ASCII and one byte per
            ' character.
            objs.Add(a("<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf & content & vbLf & "endstream"))
        Next
        Using ms As New MemoryStream
            Dim offsets As New List(Of Long)
            ' The header "%PDF-1.4" plus a line feed is exactly 9 bytes.
            ms.Write(a("%PDF-1.4" & vbLf), 0, 9)
            For i As Integer = 0 To objs.Count - 1
                ' Each object's byte offset is recorded before it is written, for the
                ' cross-reference table.
                offsets.Add(ms.Position)
                Dim body As Byte() = a((i + 1) & " 0 obj" & vbLf).Concat(objs(i)).Concat(a(vbLf & "endobj" & vbLf)).ToArray()
                ms.Write(body, 0, body.Length)
            Next
            Dim xref As Long = ms.Position
            ' The table counts one entry more than there are objects, because entry 0 is the
            ' standard free entry. Each offset is written as 10 digits.
            Dim tail As New StringBuilder("xref" & vbLf & "0 " & (objs.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
            For Each o As Long In offsets
                tail.Append(o.ToString("0000000000") & " 00000 n " & vbLf)
            Next
            tail.Append("trailer" & vbLf & "<< /Size " & (objs.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
            ' tail.Length works as a byte count because the trailer is all ASCII.
            ms.Write(a(tail.ToString), 0, tail.Length)
            File.WriteAllBytes(pdf, ms.ToArray())
        End Using
    End Sub

    ''' <summary>A RAR 4 archive holding one stored (uncompressed) entry.</summary>
    Public Sub WriteRar(rar As String, name As String, data As Byte())
        Dim n As Byte() = Encoding.ASCII.GetBytes(name)
        Using w As New BinaryWriter(File.Create(rar))
            w.Write(New Byte() {&H52, &H61, &H72, &H21, &H1A, &H7, 0})
            WriteRarBlock(w, New Byte() {&H73, 0, 0, 13, 0, 0, 0, 0, 0, 0, 0})
            Using h As New MemoryStream, hw As New BinaryWriter(h)
                ' The header size is 32 fixed bytes plus the name. The data length is written
                ' twice because the entry is stored, so its packed and unpacked sizes are the
                ' same.
                hw.Write(CByte(&H74)) : hw.Write(CUShort(&H8000)) : hw.Write(CUShort(32 + n.Length))
                hw.Write(data.Length) : hw.Write(data.Length) : hw.Write(CByte(0)) : hw.Write(Crc32(data))
                hw.Write(0) : hw.Write(CByte(20)) : hw.Write(CByte(&H30)) : hw.Write(CUShort(n.Length)) : hw.Write(&H20) : hw.Write(n)
                WriteRarBlock(w, h.ToArray())
            End Using
            w.Write(data)
            w.Write(New Byte() {&HC4, &H3D, &H7B, 0, &H40, 7, 0})
        End Using
    End Sub

    Private Sub WriteRarBlock(w As BinaryWriter, body As Byte())
        ' Each block starts with the low 16 bits of the CRC-32 of its body.
        w.Write(CUShort(Crc32(body) And &HFFFFUI))
        w.Write(body)
    End Sub

    Private Function Crc32(data As Byte()) As UInteger
        ' This is the standard reflected CRC-32: start at all ones, take the polynomial EDB88320
        ' one bit at a time, and invert the result.
        Dim crc As UInteger = &HFFFFFFFFUI
        For Each b As Byte In data
            crc = crc Xor b
            For k As Integer = 1 To 8
                crc = If((crc And 1UI) <> 0, (crc >> 1) Xor &HEDB88320UI, crc >> 1)
            Next
        Next
        Return Not crc
    End Function
End Module
