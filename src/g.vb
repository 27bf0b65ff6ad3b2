' Parses the command-line switches, then either runs once as a console batch job or starts the
' main window. In batch mode it attaches to a console, then either prints usage or loads the INI
' and category files into the form, falling back to the copies beside the executable when a load
' fails. It then picks a drop mode and passes the input path to the form's rename routine before
' freeing the console and ending the process. Otherwise it enables visual styles depending on the
' OS version, hands the raw arguments to the form and runs its message loop.
Option Strict On
Option Explicit On

Imports System.IO

Module g
    ''' <summary>
    ''' Public and set only while parsing arguments, before the form runs.
    ''' </summary>
    Public bBatch As Boolean = False
    Public EN As Boolean = False

    <STAThread()>
    Sub main(ByVal args() As String)
        Dim f As frmMain = New frmMain
        Dim bHelp As Boolean = False
        ' -1 means no -m0 or -m1 switch was given; it is later replaced by the INI's IconDropMode.
        Dim vDropMode As Integer = -1
        Dim sInput As String = ""
        ' The defaults sit beside the executable, and YenMark supplies the separator: folder
        ' C:\App gives C:\App\default.ini.
        Dim sIniFilename As String = YenMark(GetAppPath) & "default.ini"
        Dim sCatFilename As String = YenMark(GetAppPath) & "category.txt"
        Dim i As Integer

        For i = 0 To args.Length - 1
            ' LCase makes the switches case-insensitive, so -B matches -b; unrecognised arguments
            ' are skipped silently.
            Select Case LCase(args(i))
                Case "-?", "-h"
                    bHelp = True
                    bBatch = True
                Case "-b"
                    bBatch = True
                Case "-m0"
                    vDropMode = 0
                Case "-m1"
                    vDropMode = 1
                ' -i, -ini and -cat take the following argument as their value; at the end of the
                ' line they keep the value they had.
                Case "-i"
                    i += 1
                    If i < args.Length Then sInput = args(i)
                Case "-ini"
                    i += 1
                    If i < args.Length Then sIniFilename = args(i)
                Case "-cat"
                    i += 1
                    If i < args.Length Then sCatFilename = args(i)
            End Select
        Next i

        If bBatch Then
            ' UInteger.MaxValue is passed as the process id; if the call returns False, Console
            ' keeps its default writer.
            If Win32.AttachConsole(UInteger.MaxValue) Then
                ' Shift-JIS is used to encode the Japanese help text. AutoFlush pushes each line
                ' out at once, since End later terminates the process abruptly.
                Dim stdout = New StreamWriter(System.Console.OpenStandardOutput(), System.Text.Encoding.GetEncoding("SHIFT-JIS"))
                stdout.AutoFlush = True
                Console.SetOut(stdout)
            End If
            If bHelp Then
                Console.WriteLine("usage: ISBNTitler [OPTION]...")
                Console.WriteLine("-b                      バッチモード")
                Console.WriteLine("-m[0|1]                 処理モード 0:ファイル名からISBN検索 1:バーコード画像からISBN検索")
                Console.WriteLine("-i <入力ファイル> または <入力フォルダ>")
                Console.WriteLine("-ini <INIファイル>      指定しない場合は自動的にdefault.iniを読み込み")
                Console.WriteLine("-cat <カテゴリファイル> 指定しない場合は自動的にcatgory.iniを読み込み")
            Else
                ' An explicit empty -ini value skips INI loading altogether.
                If sIniFilename.Length > 0 Then
                    If Path.GetFileName(sIniFilename).ToLower <> "default.ini" Then
                        Console.WriteLine("ini=" & Path.GetFileName(sIniFilename))
                    End If
                    ' If the named file fails to load, the default.ini beside the executable is
                    ' loaded instead; the result of that second load is not checked.
                    If Not f.ini.Load(sIniFilename) Then
                        Console.WriteLine("*Read error " & Path.GetFileName(sIniFilename))
                        f.ini.Load(YenMark(GetAppPath) & "default.ini")
                    End If
                End If
                If sCatFilename.Length > 0 Then
                    If Path.GetFileName(sCatFilename).ToLower <> "category.txt" Then
                        Console.WriteLine("catgory=" & Path.GetFileName(sCatFilename))
                    End If
                    If Not f.LoadCategory(sCatFilename) Then
                        Console.WriteLine("*Read error " & Path.GetFileName(sCatFilename))
                        f.LoadCategory(YenMark(GetAppPath) & "category.txt")
                    End If
                End If
                ' This must follow the INI load, because DefaultCategory comes from whichever INI
                ' file was loaded.
                f.cmbCategory.Text = f.ini.DefaultCategory
                If vDropMode = -1 Then
                    vDropMode = CInt(f.ini.IconDropMode)
                End If
                ' Without -i, sInput stays empty, so both checks fail and the not-found message is
                ' printed.
                If File.Exists(sInput) OrElse Directory.Exists(sInput) Then
                    f.SetRenameFiles(New String() {sInput}, CType(vDropMode, Cini.eDropMode), True)
                Else
                    Console.WriteLine("Input file not found. " & sInput)
                End If
            End If
            ' End stops the process here, so in batch mode the window is never shown.
            Win32.FreeConsole()
            End
        End If

        If XPStyle() Then Application.EnableVisualStyles()
        If args IsNot Nothing Then
            If 0 < args.Length Then
                ' The form receives every argument, including the switches already handled above.
                f.AutoExec = args
            End If
        End If
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.Run(f)
    End Sub


    ''' <summary>
    ''' Returns True for NT 5.1, for NT major 6 or higher, and for unrecognised platforms. It
    ''' returns False for NT 3.x, 4.x, 5.0 and 5.2, for the Win32Windows family and for Win32s. For
    ''' example, version 5.2 matches Case 5 but not Minor 1, so it stays False.
    ''' </summary>
    Function XPStyle() As Boolean
        Dim myOSVersion As System.OperatingSystem
        myOSVersion = System.Environment.OSVersion
        XPStyle = False
        Select Case myOSVersion.Platform
            Case PlatformID.Win32NT
                Select Case myOSVersion.Version.Major
                    Case 3
                        Select Case myOSVersion.Version.Minor
                            Case 0 ' Windows NT 3.0
                            Case 1 ' Windows NT 3.1
                            Case 5 ' Windows NT 3.5
                            Case 51 ' Windows NT 3.51
                        End Select
                    Case 4 ' Windows NT 4.0
                        Select Case myOSVersion.Version.Minor
                            Case 0
                        End Select
                    Case 5 ' Windows 2000=5.0, XP=5.1, Server 2003=5.2
                        Select Case myOSVersion.Version.Minor
                            Case 0 ' 2000
                            Case 1 ' XP
                                XPStyle = True
                        End Select
                    Case 6 ' Windows Vista=6.0
                        Select Case myOSVersion.Version.Minor
                            Case 0
                        End Select
                        XPStyle = True
                    Case Else
                        XPStyle = True
                End Select
            Case PlatformID.Win32Windows
                If myOSVersion.Version.Major >= 4 Then
                    Select Case myOSVersion.Version.Minor
                        Case 0 ' Windows 95
                        Case 10 ' Windows 98
                        Case 90 ' Windows Me

                    End Select
                End If
            Case PlatformID.Win32S
            Case Else
                XPStyle = True
        End Select
    End Function

    ''' <summary>
    ''' Appends a backslash unless the text is empty or already ends in one: "C:\App" gives
    ''' "C:\App\", while "" stays "".
    ''' </summary>
    Public Function YenMark(ByVal txt As String) As String
        If txt.Length = 0 Then Return txt
        If txt.Substring(txt.Length - 1) = "\" Then Return txt
        Return txt & "\"
    End Function

    Public Function GetAppPath() As String
        ' The folder is taken from the executing assembly's file location.
        Return System.IO.Path.GetDirectoryName(GetAppFile())
    End Function

    Public Function GetAppFile() As String
        Return System.Reflection.Assembly.GetExecutingAssembly.Location
    End Function

    Public Function ProgramFilesx86() As String
        ' A 64-bit process, or a 32-bit process whose PROCESSOR_ARCHITEW6432 variable is set (as
        ' WOW64 does), reads ProgramFiles(x86). Any other process reads ProgramFiles.
        If IntPtr.Size = 8 Or Not String.IsNullOrEmpty(Environment.GetEnvironmentVariable("PROCESSOR_ARCHITEW6432")) Then
            Return System.Environment.GetEnvironmentVariable("ProgramFiles(x86)")
        End If

        Return System.Environment.GetEnvironmentVariable("ProgramFiles")
    End Function

End Module
