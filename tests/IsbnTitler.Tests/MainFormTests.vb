Imports System.Text

''' <summary>The jobs of the main window, driven in-process against the stand-in book site.</summary>
Public Class MainFormTests

    ''' <summary>
    ''' Fills the ISBN box and clicks the search button. The click runs on the test thread, so all
    ''' fields are set when this returns.
    ''' </summary>
    Private Shared Sub Search(f As frmMain, isbn As String)
        f.txtIsbn.Text = isbn
        f.btnSerch.PerformClick()
    End Sub

    <Fact>
    Public Sub Job1_StartListsCategoriesAndSelectsTheSavedOne()
        ' The program lists the categories in the order shown here, and then selects the saved
        ' DefaultCategory.
        WriteIni("DefaultCategory=一般文庫")
        Using f As frmMain = NewForm()
            Assert.Equal({"一般コミック", "一般文庫", "一般単行本", "成年文庫"}, f.cmbCategory.Items.Cast(Of String))
            Assert.Equal("一般文庫", f.cmbCategory.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Job2_SearchFillsEveryFieldTidiedBySettings()
        ' The three settings tidy what is read from the page. The raw title "星の航海 第03巻 (ソラ・コミックス)"
        ' becomes "星の航海 03": the volume is written with format 00 and the bracket is removed. The
        ' space in "山田 太郎" is also dropped.
        WriteIni("DefaultTitleVolumnFormat=00", "DefaultRemoveTitleKakko=True", "DefaultRemoveAuthorSpace=True")
        Using f As frmMain = NewForm()
            ' A hyphenated ISBN-13 is accepted. The expected ISBN-10 is the same book with the
            ' standard check digit: 4×10 + 1×2 = 42, 42 mod 11 = 9, and 11 − 9 = 2, which gives
            ' 4000000012.
            Search(f, "978-4-00-000001-7")
            Assert.Equal("星の航海 03", f.txtTitle.Text)
            Assert.Equal("山田太郎", f.txtAuthor.Text)
            Assert.Equal("架空社", f.txtPublisher.Text)
            Assert.Equal("2010-3-4", f.txtDate.Text)
            Assert.Equal("4000000012", f.txtISBN10.Text)
            Assert.Equal("978-4000000017", f.txtISBN13.Text)
            Assert.Equal("17.4 x 11.4 x 2 cm", f.txtScale.Text)
            Assert.Equal("コミック", f.txtType.Text)
            Assert.Equal("http://www.amazon.co.jp/dp/4000000012", f.txtUrl.Text)

            ' Only the first of two authors; the publisher without its bracket.
            Search(f, "4000000020")
            Assert.Equal("佐藤花子", f.txtAuthor.Text)
            Assert.Equal("見本書房", f.txtPublisher.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Job2_SearchErrors()
        WriteIni()
        Using f As frmMain = NewForm()
            ' An empty search comes after a good one. The assertion shows that the earlier result
            ' stays in the fields.
            Search(f, "4000000012")
            Search(f, "")
            Assert.Equal("4000000012", f.txtISBN10.Text)

            ' An ISBN the server does not know puts the no-match text in TextBox1 and leaves the
            ' title empty.
            Search(f, "9784999999990")
            Assert.Contains("検索に一致する商品はありませんでした", f.TextBox1.Text)
            Assert.Equal("", f.txtTitle.Text)

            ' Listed on the results page, but its detail page is gone.
            Search(f, "9784000000048")
            Assert.Contains("詳細データが不明でした", f.TextBox1.Text)
            ' The info-copy button stays disabled when no detail page could be read.
            Assert.False(f.btnClipInfo.Enabled)

            ' FreePort returns a port that nothing listens on, so the proxy connection fails.
            ' Answering closes the single error box that results and returns its text.
            f.ini.ProxyPort = CStr(FreePort())
            Dim msgs = Answering(Sub() Search(f, "4000000012"))
            Assert.Contains("Amazonへのアクセスに失敗しました", Assert.Single(msgs))
            Assert.False(f.btnClipInfo.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub PageTextKeepsSemicolonsAndTextBesideCommentsAndDecodesShortReferences()
        ' The decoding test covers numeric and named references, and checks that a plain semicolon
        ' is left as it is. TrimComment removes each comment block, both with and without inner
        ' spaces, and keeps the tags and text around it.
        Assert.Equal("a;b 'c' <d>", CAmazon.ChangeKigou("a;b &#39;c&#39; &lt;d&gt;"))
        Assert.Equal("<b>x</b>y<i>", CAmazon.TrimComment("<b>x</b><!-- c -->y<!--d--><i>"))
    End Sub

    <Fact>
    Public Sub Job3_CCodeFillsTheFourFields()
        ' With CCodeInput on, the C code typed beside the ISBN fills the four code boxes. The
        ' title keeps its volume and bracket because this default.ini has no tidy settings.
        WriteIni("CCodeInput=True")
        Using f As frmMain = NewForm()
            f.txtIsbn.Text = "9784000000017"
            f.txtCCode.Text = "C0079"
            f.btnSerch.PerformClick()
            Assert.Equal({"一般", "単行本", "芸術･生活", "コミックス･劇画"}, {f.txtCcode1.Text, f.txtCcode2.Text, f.txtCcode3.Text, f.txtCcode4.Text})
            Assert.Equal("星の航海 第03巻 (ソラ・コミックス)", f.txtTitle.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Job4_AdultItemStopsOrFollowsTheWarning()
        ' Without Default18Over, the search stops at the adult warning. The flag, title and date
        ' still come from the results list, but ISBN10 stays empty because the detail page is not
        ' read. Copying the file name is still allowed.
        WriteIni("Default18KinText=成年")
        Using f As frmMain = NewForm()
            Search(f, "9784000000031")
            Assert.True(f.chkAdult.Checked)
            Assert.Equal("成年", f.txtAdult.Text)
            Assert.Equal("夜更けの手紙 (上)", f.txtTitle.Text)
            Assert.Equal("2008-7-1", f.txtDate.Text)
            Assert.Equal("", f.txtISBN10.Text)
            Assert.True(f.btnClipFile.Enabled)

            ' This changes the form's loaded settings directly, so the next search goes past the
            ' warning and fills the detail fields.
            f.ini.Default18Over = True
            Search(f, "9784000000031")
            Assert.True(f.chkAdult.Checked)
            Assert.Equal("4000000039", f.txtISBN10.Text)
            Assert.Equal("月影文庫", f.txtPublisher.Text)
            Assert.Equal("文庫", f.txtType.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Job5_FileAndFolderRenamedByTemplateAndFolderZipped()
        ' The Okikae lines replace the built-in pairs, so 一般コミック becomes COMIC in the name. With
        ' bFolderZip on, the renamed folder is also zipped.
        WriteIni("Okikae=一般書籍,BOOK", "Okikae=一般コミック,COMIC", "bFolderZip=True", "DefaultFilter=(%8%y) %t [%a]")
        Dim dir As String = NewFolder()
        Dim file As String = Path.Combine(dir, "9784000000024.txt")
        IO.File.WriteAllText(file, "x")
        Dim folder As String = Path.Combine(dir, "9784000000017")
        Directory.CreateDirectory(folder)
        IO.File.WriteAllText(Path.Combine(folder, "p1.txt"), "page")
        Using f As frmMain = NewForm()
            ' In FileName mode, each ISBN is read from the name of the file or folder. A file and
            ' a folder are handled in the same call.
            f.SetRenameFiles({file, folder}, Cini.eDropMode.FileName, True)
        End Using
        ' 一般単行本 is no longer replaced: the file's pairs took the place of the built-in ones.
        Assert.True(IO.File.Exists(Path.Combine(dir, "(一般単行本) はじめての料理帖 [佐藤 花子].txt")))
        Dim renamed As String = Path.Combine(dir, "(COMIC) 星の航海 第03巻 (ソラ・コミックス) [山田 太郎]")
        Assert.True(Directory.Exists(renamed))
        ' The zip sits beside the renamed folder with the same name plus .zip. Its entries are the
        ' folder's contents, without the folder name in front.
        Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(renamed & ".zip")
            Assert.Equal({"p1.txt"}, zip.EntryFileNames)
        End Using
    End Sub

    <Fact>
    Public Sub Job7_RenameOnlyNeedsASearchAndOneFile()
        WriteIni("DefaultFilter=%t")
        Dim dir As String = NewFolder()
        Dim a As String = Path.Combine(dir, "a.txt")
        Dim b As String = Path.Combine(dir, "b.txt")
        IO.File.WriteAllText(a, "a")
        IO.File.WriteAllText(b, "b")
        Using f As frmMain = NewForm()
            ' RenameOnly needs a search first. Without one, a single message box appears and the
            ' file is left alone.
            Dim msgs = Answering(Sub() f.SetRenameFiles({a}, Cini.eDropMode.RenameOnly, True))
            Assert.Contains("ISBN検索が行われていません", Assert.Single(msgs))
            Search(f, "4000000020")
            ' With two files, RenameOnly shows one refusal message and neither file is renamed.
            msgs = Answering(Sub() f.SetRenameFiles({a, b}, Cini.eDropMode.RenameOnly, True))
            Assert.Contains("複数ファイルのリネームには対応しません", Assert.Single(msgs))
            Assert.True(IO.File.Exists(a))

            ' With a search done and exactly one file, the file takes its name from the searched
            ' book, not from its own name.
            f.SetRenameFiles({a}, Cini.eDropMode.RenameOnly, True)
        End Using
        Assert.False(IO.File.Exists(a))
        Assert.True(IO.File.Exists(Path.Combine(dir, "はじめての料理帖.txt")))
    End Sub

    <Fact>
    Public Sub Job8_CsvRewrittenFromItsHeaderTemplate()
        WriteIni()
        ' The CSV is written and read back as Shift-JIS. Its header row is the template for each
        ' data row.
        Dim sjis As Encoding = Encoding.GetEncoding("SHIFT-JIS")
        Dim csv As String = Path.Combine(NewFolder(), "list.csv")
        IO.File.WriteAllLines(csv, {"%w,%t,%a,%p", "9784000000017,old title", "", "9784999999990,unknown"}, sjis)
        Using f As frmMain = NewForm()
            f.SetRenameFiles({csv}, Cini.eDropMode.BarCode, True)
        End Using
        ' The known ISBN's row is rebuilt from the template. The blank row is gone, and the
        ' unknown ISBN's row keeps only the ISBN.
        Assert.Equal({"%w,%t,%a,%p", "9784000000017,星の航海 第03巻 (ソラ・コミックス),山田 太郎,架空社", "9784999999990"}, IO.File.ReadAllLines(csv, sjis))
    End Sub

    <Fact>
    Public Sub Job9_ClipboardTakesTheFieldsAndTheNewName()
        ' With bAutoClipboard on, a search puts the new name on the clipboard straight away.
        WriteIni("DefaultFilter=%t [%a]", "bAutoClipboard=True", "bClipFile=True")
        Using f As frmMain = NewForm()
            Search(f, "4000000012")
            Assert.Equal("星の航海 第03巻 (ソラ・コミックス) [山田 太郎]", Clipboard.GetText())

            ' The info copy writes one line per field: the tag and label, a tab, then the value,
            ' ending with a newline. The last line is the new name.
            f.btnClipInfo.PerformClick()
            Dim info As String = Clipboard.GetText()
            Assert.Contains("[%t]タイトル" & vbTab & "星の航海 第03巻 (ソラ・コミックス)" & Environment.NewLine, info)
            Assert.Contains("[%p]出版社" & vbTab & "架空社" & Environment.NewLine, info)
            Assert.Contains("リネーム結果" & vbTab & "星の航海 第03巻 (ソラ・コミックス) [山田 太郎]" & Environment.NewLine, info)

            ' The clipboard is set to "-" first, so the next assertion shows that btnClipFile
            ' wrote the name itself.
            Clipboard.SetText("-")
            f.btnClipFile.PerformClick()
            Assert.Equal("星の航海 第03巻 (ソラ・コミックス) [山田 太郎]", Clipboard.GetText())
        End Using
    End Sub

    <Fact>
    Public Sub Job11_SettingsDialogWritesBackAndSaves()
        WriteIni()
        Dim version As String = ""
        Using f As frmMain = NewForm()
            ' Starting from the three built-in pairs, Add appends 甲=乙, Change rewrites the value
            ' at index 0 to 小説, and Delete removes the pair at index 1. That leaves the three
            ' pairs asserted below.
            Answering(Sub() f.btnSetting.PerformClick(),
                      Sub(o)
                          Dim s = CType(o, frmSetting)
                          version = s.labVer.Text
                          s.txtFilter.Text = "%t (%a)"
                          s.numBarcodeMaxLimit.Value = 7
                          s.radBarCode.Checked = True
                          s.rad18Over.Checked = True
                          s.txtOkikaeKey.Text = "甲"
                          s.txtOkikaeValue.Text = "乙"
                          s.btnOkikaeAdd.PerformClick()
                          s.lstOkikae.SelectedIndex = 0
                          s.txtOkikaeValue.Text = "小説"
                          s.btnOkikaeChange.PerformClick()
                          s.lstOkikae.SelectedIndex = 1
                          s.btnOkikaeDelete.PerformClick()
                          s.btnApply.PerformClick()
                      End Sub)
            Assert.StartsWith("Ver. ", version)
            ' Loading default.ini again shows that Apply both updated f.ini and saved the file.
            Dim saved As New Cini
            Assert.True(saved.Load(Path.Combine(AppDir, "default.ini")))
            For Each ini As Cini In {f.ini, saved}
                Assert.Equal("%t (%a)", ini.DefaultFilter)
                Assert.Equal(7, ini.BarcodeMaxLimit)
                Assert.Equal(Cini.eDropMode.BarCode, ini.IconDropMode)
                Assert.True(ini.Default18Over)
                Assert.Equal({"一般文庫=小説", "成年文庫=官能小説", "甲=乙"}, ini.Okikae.Select(Function(o) o.Key & "=" & o.Value))
            Next
        End Using
    End Sub

End Class
