' Fetches pages from the site at AmazonBaseURL, cleans the returned HTML and pulls links, meta
' tags, image data and plain text out of it with simple character scanners. The shared fields
' RefererURL, cHeaders and ErrMsg carry state from one request to the next, so each call sends the
' referer and cookies left by the previous response and overwrites them with its own. HttpAccess
' returns the page after TrimComment and then ChangeKigou have run on it. HttpAccessAsync instead
' reads the body through ResponseCallback and ReadCallback and delivers it through the
' RecvHtmlString event. The parsing helpers work on strings and do not touch the network.
Imports System.Web
Imports System.Net
Imports System.IO
Imports System.Text

Public Class CAmazon
    ''' <summary>
    ''' Chunk size in bytes for each Read in Download.
    ''' </summary>
    Const BUFF_SIZE As Integer = 32767
    ''' <summary>
    ''' One image found by AppendImageTag: the src, alt, width and height attribute values, plus the
    ''' text of the link that follows the image.
    ''' </summary>
    Structure sImgAlt
        Dim alt As String
        Dim src As String
        Dim width As String
        Dim height As String
        Dim Title As String
    End Structure
    ''' <summary>
    ''' Request paths are resolved against this base, so the leading "/" in AmazonSearchURL replaces
    ''' any path in it.
    ''' </summary>
    Public Shared AmazonBaseURL As String = "http://www.amazon.co.jp/"
    Public Shared AmazonSearchURL As String = "/gp/search?field-keywords={0}&index={1}&tag=mozillajapan-fx-22&sourceid=Mozilla-search"
    ''' <summary>
    ''' Updated after every response and read at the start of the next request, in both the blocking
    ''' and the event-based paths.
    ''' </summary>
    Public Shared RefererURL As String = ""
    Public Shared cHeaders As String = ""
    ''' <summary>
    ''' Cleared at the start of each public request method and set to the exception message when
    ''' that method fails, so it describes only the most recent call.
    ''' </summary>
    Public Shared ErrMsg As String = ""
    ''' <summary>
    ''' Returns the page HTML for a keyword search in a category, or "" with ErrMsg set on failure.
    ''' </summary>
    Public Shared Function AmazonSerch(ByVal Title As String, ByVal category As String, ByRef ini As Cini) As String
        Try
            ErrMsg = ""
            ' Both values are URL-encoded before they fill {0} and {1}, so a title of "a b" is
            ' sent as "a+b".
            Dim url As String = String.Format(AmazonSearchURL, HttpUtility.UrlEncode(Title), HttpUtility.UrlEncode(category))
            Return HttpAccess(url, ini)
        Catch ex As Exception
            ErrMsg = ex.Message
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Performs one GET for a path relative to AmazonBaseURL and returns the body with comments
    ''' removed and entities decoded, reusing and then replacing the shared referer and cookie
    ''' state.
    ''' </summary>
    Public Shared Function HttpAccess(ByVal url As String, ByRef ini As Cini) As String
        Dim oEnc As System.Text.Encoding
        Dim pr As WebProxy = Nothing

        ' Any failure returns "" with the message in ErrMsg, as AmazonSerch does.
        ErrMsg = ""
        Try
            ' The proxy address is built as "url:port" from ini, and the same proxy credentials
            ' are used for every request.
            If ini.bProxy = True Then
                pr = New WebProxy(ini.ProxyUrl + ":" + ini.ProxyPort)
                pr.Credentials = New NetworkCredential(ini.ProxyID, ini.ProxyPW)
            End If

            Dim strHtml As String
            'アクセスするURI
            Dim uriGood As Uri = New Uri(New Uri(AmazonBaseURL), url)
            'WebRequestの作成
            Dim webreq As HttpWebRequest = WebRequest.Create(uriGood)
            'メソッドをGETにする
            webreq.Method = "GET"
            'User-Agentを指定してあげる
            webreq.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:7.0.1) Gecko/20100101 Firefox/7.0.1"
            ' The first call sends an empty referer; later calls send the address of the previous
            ' response.
            webreq.Referer = RefererURL
            ' Redirects are not followed, so the response handled below is the first one the
            ' server sends.
            webreq.AllowAutoRedirect = False
            webreq.Proxy = pr
            webreq.CookieContainer = New CookieContainer


            ' The saved Set-Cookie text is sent as a request header and also split into single
            ' cookies for the container.
            If cHeaders <> "" Then
                '「Set-Cookie」にCookieを追加するには、Headersのメソッドを使う
                webreq.Headers.Add("Set-Cookie", cHeaders)
                ' クッキーを取り出す
                Dim c As String() = cHeaders.Split(",")
                For i As Integer = 0 To c.Length - 1
                    If c(i).Contains(";") Then
                        ' Only the part before the first ";" is kept, so "id=5; path=/" becomes
                        ' "id=5" and attributes such as path are dropped.
                        c(i) = c(i).Substring(0, c(i).IndexOf(";"))
                    End If
                    'httpクライアントのCookieに追加
                    Try
                        ' A piece the container rejects is skipped, and the remaining cookies are
                        ' still added.
                        webreq.CookieContainer.SetCookies(uriGood, c(i))
                    Catch ex As Exception
                    End Try
                Next
            End If
            'サーバーからの応答を受信するためのHttpWebResponseを取得
            Dim webres As HttpWebResponse = CType(webreq.GetResponse(), HttpWebResponse)
            RefererURL = webres.ResponseUri.AbsoluteUri

            ' Cleared first, so a response without Set-Cookie leaves no cookies for the next
            ' request.
            cHeaders = ""
            For Each header As String In webres.Headers
                If header = "Set-Cookie" Then
                    ' Headers.Get joins repeated Set-Cookie values with commas, which is why the
                    ' next request splits on ",".
                    cHeaders = webres.Headers.Get(header)
                End If
            Next
            'サーバーから送信されたファイル形式（たぶん）
            oEnc = System.Text.Encoding.GetEncoding(webres.CharacterSet)


            '応答データを受信するためのStreamを取得
            Dim resStream As Stream = webres.GetResponseStream()
            '受信して表示
            Dim sr As New StreamReader(resStream, oEnc)
            ' The whole body is read at once with the charset the server reported; a charset that
            ' GetEncoding does not know throws and ends in the Catch.
            strHtml = sr.ReadToEnd()
            '後片付け
            sr.Close()
            resStream.Close()

            ' Comments are stripped before entities are decoded, so an escaped "&lt;!--" in page text
            ' is never mistaken for a real comment and removed.
            strHtml = TrimComment(strHtml)
            strHtml = ChangeKigou(strHtml)

            Return strHtml
        Catch ex As Exception
            ErrMsg = ex.Message
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Decodes HTML character references in one pass: numeric forms and five named ones are
    ''' replaced, and anything else stays as written.
    ''' </summary>
    Public Shared Function ChangeKigou(ByVal html As String) As String
        Dim sb As Text.StringBuilder = New System.Text.StringBuilder
        Dim s, txt As String
        Dim bFlag As Boolean
        txt = ""
        bFlag = False
        ' bFlag is set while txt holds a candidate reference that starts at the last "&" and has
        ' not yet reached ";".
        For Each s In html
            Select Case s
                Case Is = "&"
                    ' A second "&" before any ";" means the earlier one began no reference, so its
                    ' pending text is written out unchanged.
                    If bFlag Then
                        sb.Append(txt)
                    End If
                    bFlag = True
                    txt = s
                Case Is = ";"
                    If bFlag Then
                        txt = txt + s
                        ' At least one character must lie between "&#" and ";".
                        If txt.Length > 3 AndAlso txt.Substring(1, 1) = "#" Then
                            ' t is the text between "&#" and ";": "&#39;" gives 39 and
                            ' "&#x3042;" gives "x3042", read as hex 3042. "&#;" has no digits and
                            ' stays as text.
                            Dim t As String = txt.Substring(2, txt.Length - 3)
                            If IsNumeric(t) Then
                                Try
                                    ' ChrW accepts only values from -32768 to 65535; anything
                                    ' outside that range makes the call throw, and the reference
                                    ' is kept as text.
                                    sb.Append(ChrW(CInt(t)))
                                Catch ex As Exception
                                    sb.Append(txt)
                                End Try
                            Else
                                ' Only a lowercase "x" marks hex, so "&#X41;" is not decoded and
                                ' stays as text.
                                If t.Substring(0, 1) = "x" Then
                                    Try
                                        sb.Append(ChrW(CInt("&H" + t.Substring(1))))
                                    Catch ex As Exception
                                        sb.Append(txt)
                                    End Try
                                Else
                                    sb.Append(txt)
                                End If
                            End If
                        Else
                            ' Decoded output is never scanned again, so "&amp;lt;" yields "&lt;"
                            ' rather than "<".
                            Select Case txt
                                Case Is = "&lt;"
                                    sb.Append("<")
                                Case Is = "&gt;"
                                    sb.Append(">")
                                Case Is = "&amp;"
                                    sb.Append("&")
                                Case Is = "&quot;"
                                    sb.Append("""")
                                Case Is = "&nbsp;"
                                    sb.Append(" ")
                                Case Else
                                    sb.Append(txt)
                            End Select
                        End If
                        txt = ""
                        bFlag = False
                    Else
                        sb.Append(s)
                    End If
                Case Else
                    If bFlag Then
                        txt = txt + s
                    Else
                        sb.Append(s)
                    End If
            End Select
        Next
        ' Text that starts with "&" but never reaches a ";" before the end of the input is kept as
        ' it was.
        If bFlag Then
            sb.Append(txt)
        End If
        Return sb.ToString
    End Function


#Region "非同期アクセス"
    ''' <summary>
    ''' Raised once per HttpAccessAsync call, from ReadCallback, after the whole body has been
    ''' received.
    ''' </summary>
    Public Event RecvHtmlString(ByRef s As String)
    ''' <summary>
    ''' Returns True when the request has started and the HTML will come through RecvHtmlString, or
    ''' False with ErrMsg set when starting it throws.
    ''' </summary>
    Public Function AmazonSerchAsync(ByVal Title As String, ByVal category As String, ByRef ini As Cini) As Boolean
        Try
            ErrMsg = ""
            Dim url As String = String.Format(AmazonSearchURL, HttpUtility.UrlEncode(Title), HttpUtility.UrlEncode(category))

            Return HttpAccessAsync(url, ini)

        Catch ex As Exception
            ErrMsg = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Has no Try of its own, so any exception here reaches the Catch in AmazonSerchAsync when
    ''' called from there. The blocking GetResponse below updates the referer, cookies and
    ''' requestEncoding before the body is requested with BeginGetResponse.
    ''' </summary>
    Public Function HttpAccessAsync(ByVal url As String, ByRef ini As Cini) As Boolean
        Dim pr As WebProxy = Nothing

        If ini.bProxy = True Then
            pr = New WebProxy(ini.ProxyUrl + ":" + ini.ProxyPort)
            pr.Credentials = New NetworkCredential(ini.ProxyID, ini.ProxyPW)
        End If

        'アクセスするURI
        Dim uriGood As Uri = New Uri(New Uri(AmazonBaseURL), url)
        'WebRequestの作成
        Dim webreq As HttpWebRequest = WebRequest.Create(uriGood)
        'メソッドをGETにする
        webreq.Method = "GET"
        webreq.Referer = RefererURL
        webreq.AllowAutoRedirect = False
        webreq.Proxy = pr
        webreq.CookieContainer = New CookieContainer


        If cHeaders <> "" Then
            '「Set-Cookie」にCookieを追加するには、Headersのメソッドを使う
            webreq.Headers.Add("Set-Cookie", cHeaders)
            ' クッキーを取り出す
            Dim c As String() = cHeaders.Split(",")
            For i As Integer = 0 To c.Length - 1
                If c(i).Contains(";") Then
                    c(i) = c(i).Substring(0, c(i).IndexOf(";"))
                End If
                'httpクライアントのCookieに追加
                Try
                    webreq.CookieContainer.SetCookies(uriGood, c(i))
                Catch ex As Exception
                End Try
            Next
        End If
        'サーバーからの応答を受信するためのHttpWebResponseを取得
        Dim webres As HttpWebResponse = CType(webreq.GetResponse(), HttpWebResponse)
        RefererURL = webres.ResponseUri.AbsoluteUri

        cHeaders = ""
        For Each header As String In webres.Headers
            If header = "Set-Cookie" Then
                cHeaders = webres.Headers.Get(header)
            End If
        Next
        'サーバーから送信されたファイル形式（たぶん）
        requestEncoding = System.Text.Encoding.GetEncoding(webres.CharacterSet)
        'サーバーから応答があった時に、呼ばれるイベントを設定する
        webreq.BeginGetResponse(New AsyncCallback(AddressOf ResponseCallback), webreq)
        ' True only means the request was started; the page arrives later through the event.
        Return True
    End Function

    ''' <summary>
    ''' State shared by ResponseCallback and ReadCallback for the request in progress, so one
    ''' instance can serve only one asynchronous request at a time before these are overwritten.
    ''' </summary>
    Dim requestEncoding As Encoding
    Dim requestData As MemoryStream
    Dim bufferData() As Byte

    ''' <summary>
    ''' Ends the pending request, starts a fresh MemoryStream and begins the first read;
    ''' ReadCallback then keeps the reads going.
    ''' </summary>
    Private Sub ResponseCallback(ByVal ar As IAsyncResult)
        Dim req As HttpWebRequest = ar.AsyncState
        ' サーバーからの応答を受信するためのHttpWebResponseを取得
        Dim response As HttpWebResponse = CType(req.EndGetResponse(ar), HttpWebResponse)
        'レスポンスの応答データを受信するStreamを取得する
        Dim httpStream As Stream = response.GetResponseStream()
        'MemoryStreamオブジェクトを作成する
        requestData = New MemoryStream
        ' データ保存用の配列を作成する
        bufferData = New Byte(1024) {}
        ' データをすべて受信するメソッドの呼び出し
        httpStream.BeginRead(bufferData, 0, bufferData.Length, New AsyncCallback(AddressOf Me.ReadCallback), httpStream)
    End Sub

    ''' <summary>
    ''' Each completed read appends its bytes and starts the next read, until EndRead returns 0 at
    ''' the end of the stream.
    ''' </summary>
    Private Sub ReadCallback(ByVal ar As IAsyncResult)
        Dim stream As Stream = CType(ar.AsyncState, Stream)
        ' 1回の呼び出しで受信できたバイト数
        Dim readData As Integer = stream.EndRead(ar)
        ' Bytes are only gathered here and decoded once at the end, so a multi-byte character
        ' split across two reads is still decoded correctly.
        If 0 < readData Then
            ' 読み込んだ分のデータをMemoryStreamに書き込む
            requestData.Write(bufferData, 0, readData)
            ' データをすべて受信するメソッドの再呼び出し
            stream.BeginRead(bufferData, 0, bufferData.Length, New AsyncCallback(AddressOf Me.ReadCallback), stream)
            Return
        End If

        'すべてのデータを受信し終わった時の処理
        ' 受信したデータを、文字列に変換して戻す
        Dim html As String = requestEncoding.GetString(requestData.ToArray())

        ' 後始末
        stream.Close()
        ' Unlike HttpAccess, this path does not run TrimComment or ChangeKigou on the body.
        requestData.Close()

        ' Only these five entities are replaced here, and comments are not stripped. "&amp;" comes
        ' after "&lt;", so "&amp;lt;" ends as "&lt;", not "<".
        html = html.Replace("&lt;", "<")
        html = html.Replace("&gt;", ">")
        html = html.Replace("&amp;", "&")
        html = html.Replace("&quot;", """")
        html = html.Replace("&nbsp;", " ")

        RaiseEvent RecvHtmlString(html)
    End Sub
#End Region
    ''' <summary>
    ''' Returns the href value of the first "&lt;a " tag whose id equals pagnNextLink, ignoring
    ''' case, or "" when no tag matches.
    ''' </summary>
    Public Shared Function GetPagnNextLink(ByVal html As String, ByVal pagnNextLink As String) As String



        Dim tags As ArrayList = GetHrefTag(html)
        Dim s As String

        For Each s In tags
            If s = "" Then
                Continue For
            End If
            Dim ps As Integer
            ' InStr is 1-based, so ps + 4 used as a 0-based index points just past "href=". For
            ' "<a href=x>", ps is 4 and index 8 is "x".
            ps = InStr(LCase(s), "href=")
            If ps <> 0 Then
                Dim ss As String
                ss = GetSubText(s, ps + 4)
                Dim id As String

                Dim ii As Integer
                ' The search for "id=" starts after the href value, so only an id written after
                ' href is found.
                ii = InStr(ps + 4 + ss.Length, LCase(s), "id=")
                If ii <> 0 Then
                    ' ii + 2 is the 0-based index just past "id=" in the same way.
                    id = GetSubText(s, ii + 2)

                    If LCase(id) = LCase(pagnNextLink) Then
                        Return ss
                    End If
                End If
            End If
        Next

        Return ""
    End Function

    'HTMLからコメントを取り除く
    Public Shared Function TrimComment(ByVal html As String) As String
        ' Removes every "<!--" ... "-->" block with a four-character window. pc is the character
        ' that drops out of the window, and text is written one character behind as pc, not when
        ' it is first read.
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
        Dim c(3) As String
        c(0) = ""
        c(1) = ""
        c(2) = ""
        c(3) = ""
        Dim b As Boolean = False
        Dim skipCount As Integer = 0
        Dim pc As String
        ' Four spaces push the real last four characters out as pc; the padding itself never
        ' leaves the window, so it is not written.
        html += "    "
        For Each s As String In html
            pc = c(0)
            c(0) = c(1)
            c(1) = c(2)
            c(2) = c(3)
            c(3) = s
            If c(0) = "<" AndAlso c(1) = "!" AndAlso c(2) = "-" AndAlso c(3) = "-" Then
                ' The character just before "<!--" leaves the window now and is still text.
                If b = False AndAlso skipCount = 0 Then sb.Append(pc)
                b = True
            ElseIf c(0) = "-" AndAlso c(1) = "-" AndAlso c(2) = ">" Then
                b = False
                ' The four characters dropping out next are the last one inside the comment and
                ' "-->", and all four are skipped. In "a<!--x-->b" they are "x", "-", "-" and ">",
                ' leaving "ab". A comment that is never closed removes everything after "<!--".
                skipCount = 4
            End If
            If b = True Then
                Continue For
            Else
                If skipCount > 0 Then
                    skipCount -= 1
                Else
                    sb.Append(pc)
                End If
            End If
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Collects each whole "&lt;a " tag, matched case-insensitively, from "&lt;" to "&gt;"; text
    ''' between tags is ignored.
    ''' </summary>
    Public Shared Function GetHrefTag(ByVal html As String) As ArrayList
        Dim aryBuff As ArrayList = New ArrayList
        Dim bFlag As Boolean = False
        Dim tag As String = ""
        For Each s As String In html
            Select Case s
                Case Is = "<"
                    bFlag = True
                    tag += "<"
                Case Is = ">"
                    bFlag = False
                    tag += ">"
                    ' A space is required after "a", so "<abbr>" and "<a\nhref>" are not
                    ' collected.
                    If tag.Length > 2 Then
                        If LCase(tag).Substring(0, 3) = "<a " Then
                            aryBuff.Add(tag)
                        End If
                    End If
                    tag = ""
                Case Else
                    If bFlag Then
                        tag += s
                    End If
            End Select
        Next
        Return aryBuff
    End Function
    'HREF属性を含むＡタグを取得する
    Public Shared Function GetHrefTagEX(ByVal html As String) As ArrayList
        ' Collects each anchor from its opening "<a " tag up to the closing tag, with the inner
        ' text and tags included, so `<a href="x">Next</a>` is added as written.
        Dim aryBuff As ArrayList = New ArrayList
        Dim bFlag As Boolean = False
        Dim bHrefFlag As Boolean = False
        Dim tag As String = ""
        ' tag holds only the current tag, while tagA gathers everything read since the anchor
        ' opened.
        Dim tagA As String = ""
        For Each s As String In html
            Select Case s
                Case Is = "<"
                    bHrefFlag = True
                    tag += s
                    tagA += s
                Case Is = ">"
                    bHrefFlag = False
                    tag += s
                    tagA += s
                    ' A new opening anchor restarts tagA, so text before it and an earlier
                    ' unclosed anchor are dropped.
                    If tag.Length >= 8 AndAlso LCase(tag).Substring(0, 3) = "<a " Then
                        bFlag = True
                        tagA = tag
                    ElseIf tag.Length >= 3 AndAlso LCase(tag).Substring(0, 3) = "</a" Then
                        ' A closing tag with no open anchor is discarded.
                        If bFlag = True Then
                            aryBuff.Add(tagA)
                            bFlag = False
                        End If
                        tagA = ""
                    End If
                    tag = ""
                Case Else
                    tagA += s
                    If bHrefFlag = True Then
                        tag += s
                    End If
            End Select
        Next
        Return aryBuff
    End Function

    ''' <summary>
    ''' Collects each whole "&lt;meta " tag in the same way GetHrefTag collects anchors.
    ''' </summary>
    Public Shared Function GetMetaTag(ByVal html As String) As ArrayList
        Dim aryBuff As ArrayList = New ArrayList
        Dim bFlag As Boolean = False
        Dim tag As String = ""
        For Each s As String In html
            Select Case s
                Case Is = "<"
                    bFlag = True
                    tag += "<"
                Case Is = ">"
                    bFlag = False
                    tag += ">"
                    If tag.Length >= 6 Then
                        If LCase(tag).Substring(0, 6) = "<meta " Then
                            aryBuff.Add(tag)
                        End If
                    End If
                    tag = ""
                Case Else
                    If bFlag Then
                        tag += s
                    End If
            End Select
        Next
        Return aryBuff
    End Function

    ''' <summary>
    ''' Appends an sImgAlt for each img tag that mentions ".jpg" and has both src= and alt=, then
    ''' takes the first text run after the next "&lt;a href" tag as that image's Title.
    ''' </summary>
    Public Shared Sub AppendImageTag(ByRef tags As ArrayList, ByVal html As String)
        Dim b As Boolean = False
        Dim flagA As Boolean = False
        Dim flagTitle As Boolean = False
        Dim tagA As String = ""
        Dim tagTitle As String = ""

        For Each s As String In html
            Select Case s
                Case Is = "<"
                    flagA = True
                    tagA += "<"
                    ' Text after the link tag is collected until the next "<"; a run made only of
                    ' spaces ends the search and leaves the default Title.
                    If flagTitle And tagTitle <> "" Then
                        tagTitle = Trim(tagTitle)
                        If tagTitle <> "" And tags.Count > 0 Then
                            ' sImgAlt is a structure, so the ArrayList returns a copy, which is
                            ' changed and stored back.
                            Dim s1 As sImgAlt = tags(tags.Count - 1)
                            s1.Title = tagTitle
                            tags(tags.Count - 1) = s1
                        End If
                        tagTitle = ""
                        flagTitle = False
                    End If

                Case Is = ">"
                    flagA = False
                    tagA += ">"
                    ' Tags of 7 characters or fewer are skipped, which also keeps Substring(0, 7)
                    ' below in range.
                    If tagA.Length > 7 Then
                        If LCase(tagA).Substring(0, 4) = "<img" And LCase(tagA).Contains(".jpg") Then
                            Dim pos1, pos2, pos3, pos4 As Integer
                            pos1 = InStr(LCase(tagA), "src=")
                            pos2 = InStr(LCase(tagA), "alt=")
                            pos3 = InStr(LCase(tagA), "width=")
                            pos4 = InStr(LCase(tagA), "height=")
                            ' tagA is cleared here because Continue For skips the reset at the end
                            ' of this branch.
                            If pos1 = 0 Or pos2 = 0 Then
                                tagA = ""
                                Continue For
                            End If
                            Dim imgtag As sImgAlt

                            ' Offsets follow the InStr rule in GetPagnNextLink: position + length
                            ' - 1 of each attribute name is the first character of its value.
                            imgtag.src = GetSubText(tagA, pos1 + 3)
                            imgtag.alt = GetSubText(tagA, pos2 + 3)
                            imgtag.width = IIf(pos3 = 0, "", GetSubText(tagA, pos3 + 5))
                            imgtag.height = IIf(pos4 = 0, "", GetSubText(tagA, pos4 + 6))
                            ' Default Title, kept when no link text follows the image.
                            imgtag.Title = "不明"
                            tags.Add(imgtag)
                            b = True
                        ElseIf b AndAlso LCase(tagA).Substring(0, 7) = "<a href" Then
                            b = False
                            flagTitle = True
                        End If
                    End If
                    tagA = ""
                Case Else
                    If flagA Then
                        tagA += s
                    ElseIf flagTitle Then
                        tagTitle += s
                    End If
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Reads an attribute value from the 0-based index pos until an unquoted space or "&gt;".
    ''' Double quotes group text and are dropped, so for `"a b"&gt;` at pos it returns "a b".
    ''' </summary>
    Public Shared Function GetSubText(ByVal tag As String, ByVal pos As Integer) As String
        Dim s As String
        Dim sub1 As String = ""
        Dim flg As Boolean = False
        For i As Integer = pos To tag.Length - 1
            s = tag.Substring(i, 1)
            Select Case s
                Case Is = """"
                    flg = Not flg
                Case Is = " "
                    If flg Then
                        sub1 += s
                    Else
                        Exit For
                    End If
                Case Is = ">"
                    If flg Then
                        sub1 += s
                    Else
                        Exit For
                    End If
                Case Else
                    sub1 += s
            End Select
        Next
        Return sub1
    End Function

    ''' <summary>
    ''' Returns the text of txt from the 0-based index start with tags removed, after "&lt;br&gt;"
    ''' and "&lt;BR&gt;" become line breaks. For `&lt;b
    ''' class="x&gt;y"&gt;Hi&lt;/b&gt;&lt;br&gt;there` it returns "Hi", a line break, then "there".
    ''' Other spellings such as "&lt;br/&gt;" are removed like any other tag.
    ''' </summary>
    Public Shared Function GetNoneTag(txt As String, start As Integer) As String
        Dim quotflg As Boolean = False
        Dim tagflg As Boolean = False
        Dim s As String = ""

        txt = txt.Replace("<br>", vbCrLf)
        txt = txt.Replace("<BR>", vbCrLf)
        For i As Integer = start To txt.Length - 1
            Dim c As Char = txt.Substring(i, 1)
            ' Quotes are tracked so that "<" or ">" inside a quoted attribute does not change the
            ' tag state.
            If c = """" Then
                quotflg = Not quotflg
                If tagflg = False Then s += c
            ElseIf quotflg = False Then
                Select Case c
                    Case "<"c
                        tagflg = True
                    Case ">"c
                        tagflg = False
                    Case Else
                        If tagflg = False Then s += c
                End Select
            End If
        Next
        Return s
    End Function

    ''' <summary>
    ''' Finds prp, matched case-insensitively, and returns the value after it up to an unquoted
    ''' space or "&gt;", dropping a "/" that directly comes before "&gt;". For tag "&lt;img
    ''' src=a.jpg/&gt;" and prp "src=" it returns "a.jpg".
    ''' </summary>
    Public Shared Function GetInnerText(ByVal tag As String, ByVal prp As String) As String
        Dim s As String
        Dim pos As Integer
        pos = InStr(LCase(tag), LCase(prp))
        If pos <= 0 Then
            Return ""
        End If
        Dim flg As Boolean = False
        Dim strtag As String = ""
        Dim isClose = False
        ' pos is 1-based, so pos + prp.Length - 1 is the 0-based index of the first character
        ' after prp.
        For i As Integer = pos + prp.Length - 1 To tag.Length - 1
            s = tag.Substring(i, 1)
            If s = """" Then
                flg = Not flg
            ElseIf flg Then
                strtag += s
            Else
                Select Case s
                    Case " "
                        Exit For
                    Case ">"
                        If isClose = False Then
                            Exit For
                        Else
                            strtag = strtag.Substring(0, strtag.Length - 1)
                            Exit For
                        End If
                    Case Else
                        strtag += s
                        ' isClose records whether the last unquoted character kept was "/", so
                        ' that "/>" can be told apart from ">".
                        isClose = s = "/"
                End Select
            End If
        Next
        Return strtag
    End Function

    ''' <summary>
    ''' Downloads url into a new temporary file and returns it as a Bitmap, or Nothing when the
    ''' download or the decoding fails; the file is deleted on every path.
    ''' </summary>
    Public Function DownloadImage(ByVal url As String, ByRef ini As Cini) As Bitmap
        Dim temp As String = Path.GetTempFileName()
        If Download(url, temp, ini) Then
            Try
                ' Read through memory, so the temporary file can be deleted.
                Dim bm As New Bitmap(New MemoryStream(File.ReadAllBytes(temp)))
                File.Delete(temp)
                Return bm
            Catch ex As Exception
            End Try
        End If
        File.Delete(temp)
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes the body at url to the file temp, replacing its contents. Returns True on success, or
    ''' False with ErrMsg set.
    ''' </summary>
    Public Function Download(ByVal url As String, ByVal temp As String, ByRef ini As Cini) As Boolean
        ErrMsg = ""
        Try
            Dim wr As HttpWebRequest = WebRequest.Create(url)
            If ini.bProxy = True Then

                Dim proxyObj As New WebProxy(ini.ProxyUrl + ":" + ini.ProxyPort)
                proxyObj.Credentials = New NetworkCredential(ini.ProxyID, ini.ProxyPW)
                wr.Proxy = proxyObj
            End If

            ' Using closes both streams and the response when the loop throws as well.
            Using res As HttpWebResponse = wr.GetResponse(), fs As System.IO.FileStream = _
            New System.IO.FileStream(temp, FileMode.Create, FileAccess.Write), st As System.IO.Stream = res.GetResponseStream()
                Dim rSize As Integer

                Do
                    ' Each pass reads at most BUFF_SIZE bytes, and the loop stops when Read
                    ' returns 0 at the end of the stream.
                    Dim readBuff As Byte() = New Byte(BUFF_SIZE - 1) {}
                    rSize = st.Read(readBuff, 0, BUFF_SIZE)
                    If rSize > 0 Then
                        fs.Write(readBuff, 0, rSize)
                    End If
                Loop While Not rSize = 0
            End Using
        Catch ex As Exception
            ErrMsg = ex.Message
            Return False
        End Try
        Return True

    End Function
End Class
