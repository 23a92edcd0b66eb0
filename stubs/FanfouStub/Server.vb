' Stand-in for the Fanfou server (its API and its OAuth), for runs and tests on this machine.
' A small HTTP server on 127.0.0.1: FanfouStub.exe PORT [ALLOWANCE [WINDOW_SECONDS]].
' Its users, statuses, favourites, friends, private messages and consumers are read from data.json
' beside it; what is posted is kept in memory until it stops.
Module modStub
    Private oData As JObject
    Private sBase As String
    Private iLimit As Integer = 150
    Private iWindow As Integer = 3600
    Private dicUsers As New Dictionary(Of String, JObject)
    Private lstStatuses As New List(Of JObject)
    Private lstDMs As New List(Of JObject)
    '令牌 → {令牌密钥, 用户, 消费者}
    Private dicTokens As New Dictionary(Of String, String())
    '令牌 → {本时段开始时间, 已用次数}
    Private dicHits As New Dictionary(Of String, Object())
    Private iRawID As Long = 0

    Sub Main(ByVal args() As String)
        Dim iPort As Integer = CInt(args(0))
        If args.Length > 1 Then iLimit = CInt(args(1))
        If args.Length > 2 Then iWindow = CInt(args(2))
        sBase = "http://127.0.0.1:" & iPort & "/"
        oData = JObject.Parse(IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.json")))
        For Each u As JObject In oData("users")
            dicUsers(u("id").ToString) = u
            '每个用户另有filler条普通消息，每小时一条，早于data.json中的消息
            For i As Integer = 1 To CInt(u("filler"))
                lstStatuses.Add(New JObject From {{"id", u("id").ToString & "-" & i}, {"user", u("id")},
                                {"text", u("name").ToString & "的第" & i & "条消息"},
                                {"created_at", New Date(2012, 1, 1).AddHours(i - 1000).ToString("yyyy-MM-dd HH:mm:ss")}})
            Next
        Next
        For Each s As JObject In oData("statuses")
            lstStatuses.Add(s)
        Next
        For Each s As JObject In lstStatuses.OrderBy(Function(x) CDate(x("created_at")))
            iRawID += 1
            s("rawid") = iRawID
        Next
        For Each d As JObject In oData("dms")
            lstDMs.Add(d)
        Next

        Dim l As New HttpListener
        l.Prefixes.Add(sBase)
        l.Start()
        Console.WriteLine("Fanfou stand-in listening on " & sBase)
        Do
            Dim c As HttpListenerContext = l.GetContext
            Try
                doHandle(c)
            Catch ex As Exception
                doReply(c, 500, New JObject From {{"request", c.Request.Url.AbsolutePath}, {"error", ex.Message}})
            End Try
        Loop
    End Sub

#Region "OAuth"
    Private Function doEncode(ByVal s As String) As String
        Dim sb As New Text.StringBuilder
        For Each b As Byte In Text.Encoding.UTF8.GetBytes(s)
            If (b >= 48 And b <= 57) Or (b >= 65 And b <= 90) Or (b >= 97 And b <= 122) Or b = 45 Or b = 46 Or b = 95 Or b = 126 Then
                sb.Append(ChrW(b))
            Else
                sb.Append("%" & b.ToString("X2"))
            End If
        Next
        Return sb.ToString
    End Function

    Private Function doSign(ByVal sMethod As String, ByVal sURL As String, ByVal p As List(Of String()), ByVal sKey As String) As String
        Dim l As List(Of String) = p.Select(Function(x) doEncode(x(0)) & "=" & doEncode(x(1))).ToList
        ' The joined name=value strings are sorted as wholes. OAuth 1.0 sorts by encoded name
        ' first and then by value. The two orders differ when one name is a prefix of another:
        ' "a1=x" sorts before "a=x" here, since '1' is below '=', while OAuth 1.0 puts "a" first.
        l.Sort(AddressOf String.CompareOrdinal)
        Dim sBaseString As String = sMethod & "&" & doEncode(sURL) & "&" & doEncode(String.Join("&", l))
        Using h As New Security.Cryptography.HMACSHA1(Text.Encoding.ASCII.GetBytes(sKey))
            Return Convert.ToBase64String(h.ComputeHash(Text.Encoding.ASCII.GetBytes(sBaseString)))
        End Using
    End Function
#End Region

#Region "Handling"
    Private Sub doHandle(ByVal c As HttpListenerContext)
        Dim req As HttpListenerRequest = c.Request
        Dim sPath As String = req.Url.AbsolutePath.TrimStart("/"c)
        If sPath.StartsWith("img/") Then
            Dim f As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "img", IO.Path.GetFileName(sPath))
            If Not IO.File.Exists(f) Then doReply(c, 404, doError(sPath, "文件不存在")) : Exit Sub
            Dim b() As Byte = IO.File.ReadAllBytes(f)
            c.Response.ContentType = "image/png"
            c.Response.OutputStream.Write(b, 0, b.Length)
            c.Response.Close()
            Exit Sub
        End If

        '请求参数：地址中的及表单中的
        Dim p As New Dictionary(Of String, String)
        Dim lstSigned As New List(Of String())
        Dim sBody As String = New IO.StreamReader(req.InputStream, Text.Encoding.UTF8).ReadToEnd
        ' The body is split into parameters and signed whatever its content type, whereas OAuth
        ' 1.0 includes body parameters in the signature only when the body is form-encoded.
        For Each s As String In (req.Url.Query.TrimStart("?"c) & "&" & sBody).Split("&"c)
            If s = "" Then Continue For
            Dim kv() As String = (s & "=").Split("="c)
            Dim k As String = Uri.UnescapeDataString(kv(0).Replace("+", " ")), v As String = Uri.UnescapeDataString(kv(1).Replace("+", " "))
            p(k) = v
            lstSigned.Add({k, v})
        Next

        '检查签名
        Dim oa As New Dictionary(Of String, String)
        Dim sAuth As String = req.Headers("Authorization")
        If sAuth Is Nothing OrElse Not sAuth.StartsWith("OAuth ") Then doReply(c, 401, doError(sPath, "Invalid consumer: no OAuth header")) : Exit Sub
        ' OAuth parameters are read only from the Authorization header. OAuth 1.0 also lets a
        ' client send them in the query string or a form body; such a request gets 401 here
        ' because no consumer key is found.
        For Each s As String In sAuth.Substring(6).Split(","c)
            Dim i As Integer = s.IndexOf("="c)
            oa(s.Substring(0, i).Trim) = Uri.UnescapeDataString(s.Substring(i + 1).Trim.Trim(""""c))
        Next
        Dim sConsumer As String = If(oa.ContainsKey("oauth_consumer_key"), oa("oauth_consumer_key"), "")
        If oData("consumers")(sConsumer) Is Nothing Then doReply(c, 401, doError(sPath, "Invalid consumer key")) : Exit Sub
        Dim sToken As String = If(oa.ContainsKey("oauth_token"), oa("oauth_token"), "")
        Dim sTokenSec As String = String.Empty, sUser As String = String.Empty
        If sToken <> "" Then
            If Not dicTokens.ContainsKey(sToken) OrElse dicTokens(sToken)(2) <> sConsumer Then doReply(c, 401, doError(sPath, "Invalid access token")) : Exit Sub
            sTokenSec = dicTokens(sToken)(0)
            sUser = dicTokens(sToken)(1)
        End If
        For Each kv In oa
            If kv.Key <> "oauth_signature" And kv.Key <> "realm" Then lstSigned.Add({kv.Key, kv.Value})
        Next
        ' Only the signature is verified. oauth_nonce and oauth_timestamp are never compared with
        ' earlier requests, and oauth_signature_method is ignored, with HMAC-SHA1 always used.
        ' Under OAuth 1.0 the server refuses a nonce and timestamp pair it has already seen.
        Dim sSig As String = doSign(req.HttpMethod, req.Url.GetLeftPart(UriPartial.Path), lstSigned, doEncode(oData("consumers")(sConsumer).ToString) & "&" & doEncode(sTokenSec))
        If Not oa.ContainsKey("oauth_signature") OrElse oa("oauth_signature") <> sSig Then doReply(c, 401, doError(sPath, "Invalid signature")) : Exit Sub

        If sPath = "oauth/access_token" Then
            Dim u As JObject = Nothing
            If p.ContainsKey("x_auth_username") Then dicUsers.TryGetValue(p("x_auth_username"), u)
            If u Is Nothing OrElse Not p.ContainsKey("x_auth_password") OrElse u("password").ToString <> p("x_auth_password") Then
                doReply(c, 401, doError(sPath, "用户名或密码错误")) : Exit Sub
            End If
            Dim t As String = Guid.NewGuid.ToString("N"), ts As String = Guid.NewGuid.ToString("N")
            dicTokens(t) = {ts, u("id").ToString, sConsumer}
            doReplyText(c, 200, "oauth_token=" & t & "&oauth_token_secret=" & ts)
            Exit Sub
        End If
        If sUser = "" Then doReply(c, 401, doError(sPath, "Invalid access token")) : Exit Sub

        'API额度
        If Not dicHits.ContainsKey(sToken) OrElse (Now - CDate(dicHits(sToken)(0))).TotalSeconds >= iWindow Then dicHits(sToken) = {Now, 0}
        Dim dReset As Date = CDate(dicHits(sToken)(0)).AddSeconds(iWindow)
        If sPath = "account/rate_limit_status.json" Then
            doReply(c, 200, New JObject From {{"reset_time", doFormatDate(dReset.ToUniversalTime)}, {"remaining_hits", iLimit - CInt(dicHits(sToken)(1))},
                                              {"hourly_limit", iLimit}, {"reset_time_in_seconds", CLng((dReset.ToUniversalTime - New Date(1970, 1, 1)).TotalSeconds)}})
            Exit Sub
        End If
        If dicHits(sToken)(1) >= iLimit Then doReply(c, 400, doError(sPath, "API请求次数超过限制")) : Exit Sub
        dicHits(sToken)(1) += 1

        doRoute(c, sPath, req.HttpMethod, p, sUser)
    End Sub

    Private Sub doRoute(ByVal c As HttpListenerContext, ByVal sPath As String, ByVal sMethod As String, ByVal p As Dictionary(Of String, String), ByVal sUser As String)
        Dim sID As String = doParam(p, "id", sUser)
        Dim iCount As Integer = Val(doParam(p, "count", "20"))
        Dim iPage As Integer = Val(doParam(p, "page", "1"))
        iCount = Math.Min(Math.Max(iCount, 1), 60)
        iPage = Math.Max(iPage, 1)
        Dim bPost As Boolean = (sMethod = "POST")
        Select Case sPath
            Case "account/verify_credentials.json"
                doReply(c, 200, doUserJson(sUser))
            Case "statuses/user_timeline.json"
                If Not dicUsers.ContainsKey(sID) Then doReply(c, 404, doError(sPath, "用户不存在")) : Exit Sub
                Dim l = doTimeline(sID)
                If p.ContainsKey("max_id") Then l = l.SkipWhile(Function(s) s("id").ToString <> p("max_id")).ToList
                doReply(c, 200, doPage(l, iCount, iPage, Function(s) doStatusJson(s, sUser, True)))
            Case "favorites/id.json"
                Dim ids = doList("favorites", sID)
                doReply(c, 200, doPage(lstStatuses.Where(Function(s) ids.Contains(s("id").ToString)).OrderByDescending(Function(s) CDate(s("created_at"))).ToList,
                                       iCount, iPage, Function(s) doStatusJson(s, sUser, True)))
            Case "direct_messages/inbox.json", "direct_messages/sent.json"
                Dim sField As String = IIf(sPath.EndsWith("inbox.json"), "to", "from")
                doReply(c, 200, doPage(lstDMs.Where(Function(d) d(sField).ToString = sUser).OrderByDescending(Function(d) CDate(d("created_at"))).ToList,
                                       iCount, iPage, Function(d) doDMJson(d, True)))
            Case "statuses/show.json"
                Dim s = doFindStatus(sID)
                If s Is Nothing Then doReply(c, 404, doError(sPath, "消息不存在")) Else doReply(c, 200, doStatusJson(s, sUser, True))
            Case "search/public_timeline.json"
                Dim q As String = doParam(p, "q")
                doReply(c, 200, doPage(lstStatuses.Where(Function(s) q <> "" And Not CBool(dicUsers(s("user").ToString)("protected")) And s("text").ToString.IndexOf(q, StringComparison.OrdinalIgnoreCase) >= 0).
                                       OrderByDescending(Function(s) CDate(s("created_at"))).ToList, iCount, 1, Function(s) doStatusJson(s, sUser, True)))
            Case "users/friends.json"
                doReply(c, 200, doPage(doList("friends", sID).ToList, iCount, iPage, Function(u) doUserJson(u)))
            Case "statuses/update.json"
                If Not bPost Then doReply(c, 400, doError(sPath, "请使用POST")) : Exit Sub
                If doParam(p, "status") = "" Then doReply(c, 400, doError(sPath, "消息内容不能为空")) : Exit Sub
                iRawID += 1
                Dim s As New JObject From {{"id", "n" & iRawID}, {"rawid", iRawID}, {"user", sUser}, {"text", Left(p("status"), 140)},
                                           {"created_at", Date.UtcNow.ToString("yyyy-MM-dd HH:mm:ss")}}
                If doParam(p, "in_reply_to_status_id") <> "" Then s("reply_to") = p("in_reply_to_status_id")
                If doParam(p, "repost_status_id") <> "" Then s("repost_of") = p("repost_status_id")
                lstStatuses.Add(s)
                doReply(c, 200, doStatusJson(s, sUser, True))
            Case "statuses/destroy.json"
                Dim s = doFindStatus(sID)
                If Not bPost OrElse s Is Nothing OrElse s("user").ToString <> sUser Then doReply(c, 403, doError(sPath, "只能删除自己的消息")) : Exit Sub
                lstStatuses.Remove(s)
                doReply(c, 200, doStatusJson(s, sUser, True))
            Case "friendships/destroy.json"
                Dim l = doList("friends", sUser)
                If Not bPost OrElse Not l.Remove(sID) Then doReply(c, 403, doError(sPath, "你没有关注此用户")) : Exit Sub
                oData("friends")(sUser) = New JArray(l)
                doReply(c, 200, doUserJson(sID))
            Case "account/update_profile.json"
                If Not bPost Then doReply(c, 400, doError(sPath, "请使用POST")) : Exit Sub
                Dim u As JObject = dicUsers(sUser)
                For Each k In {"name", "location", "url", "description"}
                    If p.ContainsKey(k) Then u(k) = p(k)
                Next
                doReply(c, 200, doUserJson(sUser))
            Case Else
                doReply(c, 404, doError(sPath, "没有这个API"))
        End Select
    End Sub

    Private Function doParam(ByVal p As Dictionary(Of String, String), ByVal k As String, Optional ByVal sDefault As String = "") As String
        Dim v As String = Nothing
        If p.TryGetValue(k, v) Then Return v
        Return sDefault
    End Function

    Private Function doList(ByVal sName As String, ByVal sUser As String) As List(Of String)
        If oData(sName)(sUser) Is Nothing Then Return New List(Of String)
        Return oData(sName)(sUser).Select(Function(x) x.ToString).ToList
    End Function

    Private Function doTimeline(ByVal sUser As String) As List(Of JObject)
        Return lstStatuses.Where(Function(s) s("user").ToString = sUser).OrderByDescending(Function(s) CDate(s("created_at"))).ThenByDescending(Function(s) CLng(s("rawid"))).ToList
    End Function

    Private Function doFindStatus(ByVal sID As String) As JObject
        Return lstStatuses.FirstOrDefault(Function(s) s("id").ToString = sID)
    End Function

    Private Function doPage(Of T)(ByVal l As List(Of T), ByVal iCount As Integer, ByVal iPage As Integer, ByVal f As Func(Of T, JToken)) As JArray
        Return New JArray(l.Skip((iPage - 1) * iCount).Take(iCount).Select(f))
    End Function
#End Region

#Region "JSON"
    Private Function doFormatDate(ByVal d As Date) As String
        Return d.ToString("ddd MMM dd HH:mm:ss +0000 yyyy", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function doError(ByVal sPath As String, ByVal sText As String) As JObject
        Return New JObject From {{"request", "/" & sPath}, {"error", sText}}
    End Function

    Private Function doURL(ByVal s As JToken) As String
        If s Is Nothing OrElse s.ToString = "" Then Return ""
        Return sBase & s.ToString
    End Function

    Private Function doUserJson(ByVal sID As String) As JObject
        Dim u As JObject = dicUsers(sID)
        Dim clr() As String = If(u("colors") Is Nothing, {"#acdae5", "#222222", "#0066cc", "#e2f2da", "#b2d1a3"}, u("colors").Select(Function(x) x.ToString).ToArray)
        Return New JObject From {
            {"id", sID}, {"name", u("name")}, {"screen_name", u("name")}, {"location", u("location")}, {"url", u("url")},
            {"description", u("description")}, {"protected", u("protected")},
            {"followers_count", dicUsers.Keys.Where(Function(k) doList("friends", k).Contains(sID)).Count},
            {"friends_count", doList("friends", sID).Count}, {"favourites_count", doList("favorites", sID).Count},
            {"statuses_count", lstStatuses.Where(Function(s) s("user").ToString = sID).Count},
            {"created_at", doFormatDate(CDate(u("created_at")))},
            {"profile_image_url", doURL(u("avatar"))}, {"profile_image_url_large", doURL(u("avatar"))},
            {"profile_background_image_url", doURL(u("background"))}, {"profile_background_color", clr(0)},
            {"profile_text_color", clr(1)}, {"profile_link_color", clr(2)}, {"profile_sidebar_fill_color", clr(3)},
            {"profile_sidebar_border_color", clr(4)}, {"profile_background_tile", u("tile") IsNot Nothing AndAlso CBool(u("tile"))}}
    End Function

    Private Function doStatusJson(ByVal s As JObject, ByVal sViewer As String, ByVal bNested As Boolean) As JObject
        Dim j As New JObject From {
            {"id", s("id")}, {"rawid", s("rawid")}, {"created_at", doFormatDate(CDate(s("created_at")))},
            {"text", Security.SecurityElement.Escape(s("text").ToString)}, {"source", "网页"}, {"truncated", False},
            {"favorited", doList("favorites", sViewer).Contains(s("id").ToString)}, {"user", doUserJson(s("user").ToString)}}
        Dim o As JObject = If(s("reply_to") Is Nothing, Nothing, doFindStatus(s("reply_to").ToString))
        If o IsNot Nothing Then
            j("in_reply_to_status_id") = o("id") : j("in_reply_to_user_id") = o("user")
            j("in_reply_to_screen_name") = dicUsers(o("user").ToString)("name")
        End If
        o = If(s("repost_of") Is Nothing, Nothing, doFindStatus(s("repost_of").ToString))
        If o IsNot Nothing Then
            j("repost_status_id") = o("id") : j("repost_user_id") = o("user")
            j("repost_screen_name") = dicUsers(o("user").ToString)("name")
            If bNested Then j("repost_status") = doStatusJson(o, sViewer, False)
        End If
        If s("photo") IsNot Nothing Then
            j("photo") = New JObject From {{"imageurl", doURL(s("photo"))}, {"thumburl", doURL(s("photo"))}, {"largeurl", doURL(s("photo"))}}
        End If
        Return j
    End Function

    Private Function doDMJson(ByVal d As JObject, ByVal bNested As Boolean) As JObject
        Dim j As New JObject From {
            {"id", d("id")}, {"text", Security.SecurityElement.Escape(d("text").ToString)}, {"created_at", doFormatDate(CDate(d("created_at")))},
            {"sender_id", d("from")}, {"recipient_id", d("to")},
            {"sender_screen_name", dicUsers(d("from").ToString)("name")}, {"recipient_screen_name", dicUsers(d("to").ToString)("name")},
            {"sender", doUserJson(d("from").ToString)}, {"recipient", doUserJson(d("to").ToString)}}
        Dim o As JObject = If(d("reply_to") Is Nothing, Nothing, lstDMs.FirstOrDefault(Function(x) x("id").ToString = d("reply_to").ToString))
        If bNested And o IsNot Nothing Then j("in_reply_to") = doDMJson(o, False)
        Return j
    End Function

    Private Sub doReply(ByVal c As HttpListenerContext, ByVal iStatus As Integer, ByVal j As JToken)
        c.Response.ContentType = "application/json; charset=utf-8"
        doReplyText(c, iStatus, j.ToString(Newtonsoft.Json.Formatting.None))
    End Sub

    Private Sub doReplyText(ByVal c As HttpListenerContext, ByVal iStatus As Integer, ByVal s As String)
        Dim b() As Byte = Text.Encoding.UTF8.GetBytes(s)
        c.Response.StatusCode = iStatus
        c.Response.ContentLength64 = b.Length
        c.Response.OutputStream.Write(b, 0, b.Length)
        c.Response.Close()
    End Sub
#End Region

End Module
