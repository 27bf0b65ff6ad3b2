''' <summary>Job 12: IsbnTitler.exe started with arguments, as a user starts it.</summary>
Public Class CommandLineTests

    <Fact>
    Public Sub Job12_HelpPrintsTheUsage()
        ' The -h option makes the program print its usage text to standard output, which RunExe
        ' captures. The test checks the first usage line and the line for the category option.
        Dim output As String = RunExe("-h")
        Assert.StartsWith("usage: ISBNTitler [OPTION]...", output)
        Assert.Contains("-cat <カテゴリファイル>", output)
    End Sub

    <Fact>
    Public Sub Job12_BatchRenamesAndPrintsTheFields()
        ' WriteIni points the proxy at the local book server that TestEnv starts. With no
        ' DefaultFilter line, the name in the assertion below is what the program makes from its
        ' own built-in template.
        WriteIni()
        Dim dir As String = NewFolder()
        Dim file As String = Path.Combine(dir, "9784000000017.txt")
        IO.File.WriteAllText(file, "x")
        ' Each path is wrapped in quotes so that a temp folder with spaces in its name stays a
        ' single argument.
        Dim output As String = RunExe("-b -m0 -i """ & file & """")
        Assert.Contains("[%t]タイトル" & vbTab & "星の航海 第03巻 (ソラ・コミックス)", output)
        Assert.Contains("ファイルのリネーム完了", output)
        Assert.True(IO.File.Exists(Path.Combine(dir, "(一般コミック) [山田 太郎] 星の航海 第03巻 (ソラ・コミックス) (2010-3-4)(9784000000017).txt")))
    End Sub

    <Fact>
    Public Sub Job12_IniAndCategoryOptionsTakeTheirFiles()
        WriteIni()
        Dim dir As String = NewFolder()
        Dim ini As String = Path.Combine(dir, "mine.ini")
        ' This file replaces default.ini for the run, so it has to repeat the proxy lines itself.
        ' Its DefaultCategory is listed in mine.txt, and that is the value %g puts into the new
        ' name.
        IO.File.WriteAllLines(ini, {"bProxy=True", "ProxyUrl=127.0.0.1", "ProxyPort=" & Port, "DefaultFilter=%g - %t", "DefaultCategory=自作"})
        Dim cat As String = Path.Combine(dir, "mine.txt")
        IO.File.WriteAllLines(cat, {"自作"})
        Dim file As String = Path.Combine(dir, "4000000020.txt")
        IO.File.WriteAllText(file, "x")
        Dim output As String = RunExe("-b -ini """ & ini & """ -cat """ & cat & """ -i """ & file & """")
        ' The program reports only the file names of the settings and category files, not their
        ' full paths. The text is matched exactly as the program prints it.
        Assert.Contains("ini=mine.ini", output)
        Assert.Contains("catgory=mine.txt", output)
        Assert.DoesNotContain("*Read error", output)
        Assert.True(IO.File.Exists(Path.Combine(dir, "自作 - はじめての料理帖.txt")))

        ' When the settings file does not exist, the program reports it by file name after the
        ' read-error marker.
        output = RunExe("-b -ini """ & Path.Combine(dir, "none.ini") & """ -i """ & file & """")
        Assert.Contains("*Read error none.ini", output)
    End Sub

    <Fact>
    Public Sub Job12_FileArgumentsAreProcessedAtStart()
        WriteIni("DefaultFilter=%t")
        Dim dir As String = NewFolder()
        Dim file As String = Path.Combine(dir, "9784000000024.txt")
        IO.File.WriteAllText(file, "x")
        ' A bare path with no options is still treated as a file to rename when the program
        ' starts.
        RunExe("""" & file & """")
        Assert.True(IO.File.Exists(Path.Combine(dir, "はじめての料理帖.txt")))
    End Sub

End Class
