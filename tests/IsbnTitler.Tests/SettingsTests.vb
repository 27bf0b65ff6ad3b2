''' <summary>The rules of the settings file that every job reads.</summary>
Public Class SettingsTests

    ''' <summary>
    ''' Writes the lines to a new file and loads it. Load's return value is ignored, so tests see
    ''' whatever settings were read.
    ''' </summary>
    Private Shared Function Loaded(ParamArray lines() As String) As Cini
        Dim file As String = Path.Combine(NewFolder(), "s.ini")
        IO.File.WriteAllLines(file, lines)
        Dim ini As New Cini
        ini.Load(file)
        Return ini
    End Function

    <Fact>
    Public Sub SavedFileLoadsBackTheSameValues()
        Dim ini As New Cini With {.DefaultFilter = "%t=%a", .BarcodeMaxLimit = 12, .bFolderZip = True, .IconDropMode = Cini.eDropMode.RenameOnly, .ProxyUrl = "127.0.0.1"}
        ' Dropping the first built-in pair shows that the saved list is written out and read back,
        ' not rebuilt from the built-in pairs.
        ini.Okikae.RemoveAt(0)
        Dim file As String = Path.Combine(NewFolder(), "s.ini")
        Assert.True(ini.Save(file))
        Dim back As New Cini
        Assert.True(back.Load(file))
        Assert.Equal("%t=%a", back.DefaultFilter)
        Assert.Equal(12, back.BarcodeMaxLimit)
        Assert.True(back.bFolderZip)
        Assert.Equal(Cini.eDropMode.RenameOnly, back.IconDropMode)
        Assert.Equal("127.0.0.1", back.ProxyUrl)
        Assert.Equal({"一般単行本", "成年文庫"}, back.Okikae.Select(Function(o) o.Key))
    End Sub

    <Fact>
    Public Sub OkikaeLinesReplaceTheBuiltInPairsAndSkipEmptySides()
        ' Any Okikae line removes the built-in pairs. A line with an empty side or with no comma
        ' is skipped, and "a,b,c" keeps only its first two parts.
        Dim ini As Cini = Loaded("Okikae=上,下", "Okikae=,x", "Okikae=a,b,c", "Okikae=nocomma")
        Assert.Equal({"上=下", "a=b"}, ini.Okikae.Select(Function(o) o.Key & "=" & o.Value))
    End Sub

    <Fact>
    Public Sub BarcodeMaxLimitIsHeldTo1To100()
        ' Values out of range are clamped to the nearest end: 0 becomes 1 and 250 becomes 100.
        Assert.Equal(1, Loaded("BarcodeMaxLimit=0").BarcodeMaxLimit)
        Assert.Equal(100, Loaded("BarcodeMaxLimit=250").BarcodeMaxLimit)
    End Sub

    <Fact>
    Public Sub UnreadableValueEndsReadingAtThatLine()
        Dim file As String = Path.Combine(NewFolder(), "s.ini")
        ' "maybe" cannot be read as a Boolean, so Load returns False. The line before it is
        ' applied, but the line after is not, so DefaultCategory keeps its default.
        IO.File.WriteAllLines(file, {"DefaultFilter=%t", "bFolderZip=maybe", "DefaultCategory=後"})
        Dim ini As New Cini
        Assert.False(ini.Load(file))
        Assert.Equal("%t", ini.DefaultFilter)
        Assert.Equal("一般コミック", ini.DefaultCategory)
    End Sub

End Class
