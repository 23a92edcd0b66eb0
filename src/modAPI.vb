Imports System.Net
Imports Newtonsoft.Json.Linq

''' <summary>
''' 饭否API：OAuth签名、xAuth登录、API额度、当前用户信息及各接口调用
''' </summary>
Public Module modAPI

#Region "OAuth及API额度"
    ''' <summary>
    ''' sOA_SKey is sent in every Authorization header; sOA_SSec is never sent and only forms the
    ''' first half of the HMAC key in doOA_GenerateSignature.
    ''' </summary>
    Public sOA_SKey As String = "YOUR_CONSUMER_KEY"
    Public sOA_SSec As String = "YOUR_CONSUMER_SECRET"
    ''' <summary>
    ''' Both token values stay empty until doAPI_XAuth succeeds; while they are empty, no
    ''' oauth_token is sent and the signing key ends in a bare "&amp;".
    ''' </summary>
    Public sOA_Token As String = String.Empty
    Public sOA_TokenSec As String = String.Empty
    ''' <summary>
    ''' Only doOA_LoadAPIInfo sets these; when it fails they keep their previous values, which are 0
    ''' and the zero date before the first success.
    ''' </summary>
    Public iOA_APIRemaining As Integer
    Public iOA_APILimit As Integer
    Public dOA_APIReset As Date

    '服务器地址，见程序的配置文件
    Public sSYS_APIBase As String = System.Configuration.ConfigurationManager.AppSettings("APIBase")
    ''' <summary>
    ''' Both bases are joined directly to paths such as "account/verify_credentials.json" and
    ''' "access_token", so the configured values must end with "/".
    ''' </summary>
    Public sSYS_OAuthBase As String = System.Configuration.ConfigurationManager.AppSettings("OAuthBase")
#End Region

#Region "当前用户"
    Public sCU_UID As String, sCU_Name As String, oCU_AvatarImage As Image
    Public iCU_Fo As Integer, iCU_Foer As Integer, iCU_Status As Integer, iCU_Fav As Integer
    Public dCU_RegDate As Date, iCU_RegPeriod As Integer, iCU_StatusFreq As Double, iCU_Fanli As Integer
    Public bCU_Locked As Boolean
    Public sCU_Location As String, sCU_URL As String, sCU_Description As String
    Public sCU_PF_BGImageURL As String, sCU_PF_BGColor As String, sCU_PF_TextColor As String, sCU_PF_LinkColor As String
    Public sCU_PF_SideFillColor As String, sCU_PF_SideBorderColor As String, bCU_PF_BGTile As Boolean
#End Region

#Region "OAuth签名"
    'RFC 3986 百分号编码
    Public Function doOA_Encode(ByVal s As String) As String
        Dim sb As New Text.StringBuilder
        For Each b As Byte In Text.Encoding.UTF8.GetBytes(s)
            ' Each UTF-8 byte is tested on its own. ChrW gives the code point with the same
            ' number, so only ASCII letters, digits and "-._~" pass through. Every other byte
            ' becomes "%" plus two uppercase hex digits, for example "a b" gives "a%20b" and "é"
            ' (C3 A9) gives "%C3%A9".
            Dim c As Char = ChrW(b)
            If (c >= "A"c And c <= "Z"c) Or (c >= "a"c And c <= "z"c) Or (c >= "0"c And c <= "9"c) Or "-._~".Contains(c) Then
                sb.Append(c)
            Else
                sb.Append("%" & b.ToString("X2"))
            End If
        Next
        Return sb.ToString
    End Function

    '把“a=1&b=2”拆成未编码的键值对
    Public Function doOA_ParseQuery(ByVal s As String) As List(Of KeyValuePair(Of String, String))
        Dim l As New List(Of KeyValuePair(Of String, String))
        For Each sPair As String In s.Split("&"c)
            ' Empty pieces, from "&&" or a leading or trailing "&", are skipped; a piece with no
            ' "=" becomes a key with an empty value.
            If sPair = "" Then Continue For
            Dim i As Integer = sPair.IndexOf("="c)
            ' Splitting at the first "=" keeps any later "=" in the value, so "b=x=y" gives key
            ' "b" and value "x=y".
            Dim k As String = If(i < 0, sPair, sPair.Substring(0, i))
            Dim v As String = If(i < 0, "", sPair.Substring(i + 1))
            ' "+" becomes a space before unescaping, so a literal plus must arrive as "%2B", which
            ' is what doOA_Encode produces.
            l.Add(New KeyValuePair(Of String, String)(Uri.UnescapeDataString(k.Replace("+", " ")), Uri.UnescapeDataString(v.Replace("+", " "))))
        Next
        Return l
    End Function

    '生成HMAC-SHA1签名，lstParams含全部oauth_及请求参数（未编码）
    Public Function doOA_GenerateSignature(ByVal sMethod As String, ByVal sURL As String,
                                           ByVal lstParams As List(Of KeyValuePair(Of String, String)),
                                           ByVal sConsumerSec As String, ByVal sTokenSec As String) As String
        ' Pairs are encoded before sorting, and the sort compares whole "key=value" strings
        ' ordinally, by encoded bytes.
        Dim lstEnc = lstParams.Select(Function(p) doOA_Encode(p.Key) & "=" & doOA_Encode(p.Value)).ToList
        lstEnc.Sort(AddressOf String.CompareOrdinal)
        ' The joined parameters are encoded a second time, so their "&" and "=" become %26 and
        ' %3D; sURL must carry no query, and doAPI_Call ensures this by moving GET parameters into
        ' lstParams.
        Dim sBase As String = sMethod.ToUpper & "&" & doOA_Encode(sURL) & "&" & doOA_Encode(String.Join("&", lstEnc))
        ' The key is the encoded consumer secret, then "&", then the encoded token secret; before
        ' login the key ends with "&".
        Using h As New System.Security.Cryptography.HMACSHA1(Text.Encoding.ASCII.GetBytes(doOA_Encode(sConsumerSec) & "&" & doOA_Encode(sTokenSec)))
            Return Convert.ToBase64String(h.ComputeHash(Text.Encoding.ASCII.GetBytes(sBase)))
        End Using
    End Function

    '生成Authorization头
    Private Function doOA_MakeHeader(ByVal sMethod As String, ByVal sURL As String, ByVal lstParams As List(Of KeyValuePair(Of String, String))) As String
        Dim lstOA As New List(Of KeyValuePair(Of String, String))
        lstOA.Add(New KeyValuePair(Of String, String)("oauth_consumer_key", sOA_SKey))
        lstOA.Add(New KeyValuePair(Of String, String)("oauth_nonce", Guid.NewGuid.ToString("N")))
        lstOA.Add(New KeyValuePair(Of String, String)("oauth_signature_method", "HMAC-SHA1"))
        lstOA.Add(New KeyValuePair(Of String, String)("oauth_timestamp", CLng((Date.UtcNow - New Date(1970, 1, 1)).TotalSeconds).ToString))
        lstOA.Add(New KeyValuePair(Of String, String)("oauth_version", "1.0"))
        If sOA_Token <> "" Then lstOA.Add(New KeyValuePair(Of String, String)("oauth_token", sOA_Token))
        ' The request parameters are signed together with the oauth_ values. Only the oauth_
        ' values and the signature go into the header; the request parameters travel in the query
        ' or body.
        Dim sSig As String = doOA_GenerateSignature(sMethod, sURL, lstOA.Concat(lstParams).ToList, sOA_SSec, sOA_TokenSec)
        lstOA.Add(New KeyValuePair(Of String, String)("oauth_signature", sSig))
        Return "OAuth " & String.Join(", ", lstOA.Select(Function(p) p.Key & "=""" & doOA_Encode(p.Value) & """"))
    End Function

    '读取API额度，成功时返回True
    Public Function doOA_LoadAPIInfo() As Boolean
        Dim o As objReturn = doAPI_Call("GET", sSYS_APIBase & "account/rate_limit_status.json", "")
        If o.iCode <> 1 Then Return False
        Dim j As JObject = JObject.Parse(o.sText)
        iOA_APIRemaining = j("remaining_hits")
        iOA_APILimit = j("hourly_limit")
        ' reset_time_in_seconds is read as UTC seconds after the Unix epoch and stored in local
        ' time for display.
        dOA_APIReset = New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddSeconds(j("reset_time_in_seconds")).ToLocalTime
        Return True
    End Function
#End Region

#Region "请求"
    '发送一个签名的请求，sData为“a=1&b=2”形式；成功时sText为服务器返回的原文
    Private Function doAPI_Call(ByVal sMethod As String, ByVal sURL As String, ByVal sData As String) As objReturn
        Dim o As New objReturn
        ' The data is parsed and then encoded again, so the query or body carries exactly the
        ' encoding that was signed; values that callers encoded beforehand are decoded here first
        ' and are not encoded twice.
        Dim lstParams = doOA_ParseQuery(sData)
        Dim sEncoded As String = String.Join("&", lstParams.Select(Function(p) doOA_Encode(p.Key) & "=" & doOA_Encode(p.Value)))
        ' Only a timeout leads to another pass; every other outcome returns at once. With 3 passes
        ' of 15000 ms, an unresponsive server gives -1 after about 45 seconds.
        For i As Integer = 1 To iSYS_MaxRetry
            Try
                Dim req As HttpWebRequest = WebRequest.Create(sURL & IIf(sMethod = "GET" And sEncoded <> "", "?" & sEncoded, ""))
                req.Method = sMethod
                req.Timeout = iSYS_TimeOut
                req.ReadWriteTimeout = iSYS_TimeOut
                ' The header is rebuilt on every pass, so a retry gets a fresh nonce and
                ' timestamp.
                req.Headers(HttpRequestHeader.Authorization) = doOA_MakeHeader(sMethod, sURL, lstParams)
                If sMethod = "POST" Then
                    Dim b() As Byte = Text.Encoding.UTF8.GetBytes(sEncoded)
                    req.ContentType = "application/x-www-form-urlencoded"
                    req.ContentLength = b.Length
                    Using st As IO.Stream = req.GetRequestStream
                        st.Write(b, 0, b.Length)
                    End Using
                End If
                Using resp As WebResponse = req.GetResponse, sr As New IO.StreamReader(resp.GetResponseStream, Text.Encoding.UTF8)
                    o.sText = sr.ReadToEnd
                End Using
                '返回为空时按服务器拒绝处理，文字为空
                o.iCode = IIf(o.sText = "", 0, 1)
                Return o
            Catch ex As WebException When ex.Status = WebExceptionStatus.Timeout
                Continue For
            Catch ex As WebException When ex.Response IsNot Nothing
                Using sr As New IO.StreamReader(ex.Response.GetResponseStream, Text.Encoding.UTF8)
                    o.sText = sr.ReadToEnd
                End Using
                ' If the body is not JSON or has no "error" field, the exception is ignored and
                ' the raw body stays in sText.
                Try
                    o.sText = JObject.Parse(o.sText)("error").ToString
                Catch
                End Try
                o.iCode = 0
                '被拒绝时查看API额度是否已用尽
                If sOA_Token <> "" And Not sURL.EndsWith("rate_limit_status.json") Then
                    ' -3 is set only when the fresh lookup succeeds and reports zero hits left;
                    ' otherwise the refusal stays 0.
                    If doOA_LoadAPIInfo() And iOA_APIRemaining = 0 Then o.iCode = -3
                End If
                Return o
            Catch ex As Exception
                o.iCode = -2
                o.sText = ex.Message
                Return o
            End Try
        Next
        o.iCode = -1
        o.sText = "连接超时"
        Return o
    End Function

    '读取一个列表接口，每项由fParse转换；列表为空时返回-5
    Private Function doAPI_LoadList(ByVal sPath As String, ByVal sData As String, ByVal fParse As Func(Of JObject, Object)) As Object
        Dim o As objReturn = doAPI_Call("GET", sSYS_APIBase & sPath, sData)
        If o.iCode <> 1 Then Return o
        Try
            Dim d As New objData
            ' The body must be a JSON array of objects. A parse error, an item that is not an
            ' object, or an exception inside fParse all end in the Catch with -2 and the exception
            ' text.
            For Each j As JObject In JArray.Parse(o.sText)
                d.oData.Add(fParse(j))
            Next
            ' An empty array returns the objReturn, now -5, with the raw response still in sText;
            ' callers therefore test TypeOf objData first and only then read iCode.
            If d.oData.Count = 0 Then
                o.iCode = -5
                Return o
            End If
            Return d
        Catch ex As Exception
            o.iCode = -2
            o.sText = ex.Message
            Return o
        End Try
    End Function

    '饭否的时间格式，如“Sat Jun 13 12:00:00 +0000 2009”
    Private Function doAPI_ParseDate(ByVal s As String) As Date
        ' "+0000" is matched literally, so only UTC stamps parse; on a UTC+8 machine, 12:00 UTC is
        ' returned as 20:00.
        Return Date.ParseExact(s, "ddd MMM dd HH:mm:ss +0000 yyyy", Globalization.CultureInfo.InvariantCulture,
                               Globalization.DateTimeStyles.AssumeUniversal Or Globalization.DateTimeStyles.AdjustToUniversal).ToLocalTime
    End Function

    Private Function doAPI_ParseStatus(ByVal j As JObject) As Object
        Dim o As New objFFStatus
        ' Missing string fields become Nothing. rawid and favorited are converted to Long and
        ' Boolean, which throws when they are absent; the list and single-status callers turn that
        ' into -2.
        o.sID = j("id")
        o.lRawID = j("rawid")
        o.bFavorited = j("favorited")
        o.sSND_UID = j("user")("id")
        o.sSND_USN = j("user")("screen_name")
        o.sSND_Avatar = j("user")("profile_image_url")
        o.dCreatedAt = doAPI_ParseDate(j("created_at"))
        ' The text arrives HTML-escaped and is decoded once here, so sContent holds plain text.
        o.sContent = Net.WebUtility.HtmlDecode(j("text"))
        o.sSource = j("source")
        o.sIRT_ID = j("in_reply_to_status_id")
        o.sIRT_USN = j("in_reply_to_screen_name")
        o.sRP_ID = j("repost_status_id")
        o.sRP_USN = j("repost_screen_name")
        If j("repost_status") IsNot Nothing Then o.objRepost = doAPI_ParseStatus(j("repost_status"))
        If j("photo") IsNot Nothing Then o.sIMG_URL = j("photo")("largeurl")
        Return o
    End Function

    Private Function doAPI_ParsePM(ByVal j As JObject) As Object
        Dim o As New objFFPM
        o.lID = j("id")
        o.dCreatedAt = doAPI_ParseDate(j("created_at"))
        o.sContent = Net.WebUtility.HtmlDecode(j("text"))
        o.sSND_UID = j("sender_id")
        o.sSND_USN = j("sender_screen_name")
        ' The sender and recipient objects are indexed without a check, so both must be present;
        ' only in_reply_to is optional.
        o.sSND_Avatar = j("sender")("profile_image_url")
        o.sRCV_UID = j("recipient_id")
        o.sRCV_USN = j("recipient_screen_name")
        o.sRCV_Avatar = j("recipient")("profile_image_url")
        If j("in_reply_to") IsNot Nothing Then o.objIRT = doAPI_ParsePM(j("in_reply_to"))
        Return o
    End Function

    Private Function doAPI_ParseUser(ByVal j As JObject) As Object
        Dim u As New objFFUserSimple
        u.sID = j("id")
        u.sName = j("screen_name")
        u.sAvatar = j("profile_image_url")
        Return u
    End Function

    '把用户信息写入当前用户
    Private Sub doAPI_ReadCurrentUser(ByVal j As JObject)
        sCU_UID = j("id")
        sCU_Name = j("screen_name")
        sCU_Location = j("location")
        sCU_URL = j("url")
        sCU_Description = j("description")
        iCU_Fo = j("friends_count")
        iCU_Foer = j("followers_count")
        iCU_Status = j("statuses_count")
        iCU_Fav = j("favourites_count")
        bCU_Locked = j("protected")
        dCU_RegDate = doAPI_ParseDate(j("created_at"))
        sCU_PF_BGImageURL = j("profile_background_image_url")
        sCU_PF_BGColor = j("profile_background_color")
        sCU_PF_TextColor = j("profile_text_color")
        sCU_PF_LinkColor = j("profile_link_color")
        sCU_PF_SideFillColor = j("profile_sidebar_fill_color")
        sCU_PF_SideBorderColor = j("profile_sidebar_border_color")
        bCU_PF_BGTile = j("profile_background_tile")

        iCU_RegPeriod = (Now.Date - dCU_RegDate.Date).Days
        ' Example: a user registered after the cutoff with 1000 statuses over 400 days gets 2.5 a
        ' day, and with 300 followers the fanli below is Int(300 × 2.5) = 750.
        iCU_StatusFreq = doAPI_CalculateStatusFreq(iCU_Status, dCU_RegDate, iCU_RegPeriod)
        '饭粒：关注者数乘以每天的消息数
        iCU_Fanli = Int(iCU_Foer * iCU_StatusFreq)
    End Sub

    '每天的消息数；2009年6月8日前注册的用户剔除饭否维护的505天
    Public Function doAPI_CalculateStatusFreq(ByVal iStatus As Integer, ByVal dRegDate As Date, ByVal iRegPeriod As Integer) As Double
        Dim iDays As Integer = iRegPeriod
        If dRegDate < Date.Parse("2009-06-08 00:00:00") Then iDays = iDays - 505
        ' Math.Max keeps the divisor at least 1, both for same-day users and for early users whose
        ' days minus 505 is 0 or less. Example: an early user with 10 statuses and 600 days gets
        ' 95 days, and 10 / 95 rounds to 0.11.
        Return Math.Round(iStatus / Math.Max(iDays, 1), 2)
    End Function
#End Region

#Region "接口"
    'xAuth登录，取得Access Token
    Public Function doAPI_XAuth(ByVal sUser As String, ByVal sPassword As String) As objReturn
        ' The old token is cleared first, so the access_token request is signed with the consumer
        ' secret alone and carries no oauth_token; a failed login leaves no token behind.
        sOA_Token = String.Empty
        sOA_TokenSec = String.Empty
        ' The values are encoded here, then decoded and encoded again by doAPI_Call before
        ' signing, so characters such as "&" or "=" in a password survive.
        Dim o As objReturn = doAPI_Call("POST", sSYS_OAuthBase & "access_token",
                                        "x_auth_username=" & doOA_Encode(sUser) & "&x_auth_password=" & doOA_Encode(sPassword) & "&x_auth_mode=client_auth")
        If o.iCode = 1 Then
            For Each p In doOA_ParseQuery(o.sText)
                If p.Key = "oauth_token" Then sOA_Token = p.Value
                If p.Key = "oauth_token_secret" Then sOA_TokenSec = p.Value
            Next
        End If
        Return o
    End Function

    '读取当前用户信息及头像
    Public Function doAPI_VerifyCredentials() As objReturn
        Dim o As objReturn = doAPI_Call("GET", sSYS_APIBase & "account/verify_credentials.json", "")
        If o.iCode <> 1 Then Return o
        Try
            Dim j As JObject = JObject.Parse(o.sText)
            ' The current-user globals are written before the avatar download, so a failed
            ' download leaves them set while the result becomes -2.
            doAPI_ReadCurrentUser(j)
            ' The avatar is fetched with an unsigned WebClient; copying it into a new Bitmap lets
            ' the image outlive the MemoryStream that Using closes.
            Using wc As New WebClient, ms As New IO.MemoryStream(wc.DownloadData(j("profile_image_url_large").ToString))
                oCU_AvatarImage = New Bitmap(Image.FromStream(ms))
            End Using
        Catch ex As Exception
            o.iCode = -2
            o.sText = ex.Message
        End Try
        Return o
    End Function

    Public Function doAPI_PostStatus(ByVal sText As String, ByVal sIRT_ID As String, ByVal sRepostID As String) As objReturn
        Dim sData As String = "status=" & doOA_Encode(sText)
        If sIRT_ID <> "" Then sData &= "&in_reply_to_status_id=" & doOA_Encode(sIRT_ID)
        If sRepostID <> "" Then sData &= "&repost_status_id=" & doOA_Encode(sRepostID)
        Return doAPI_Call("POST", sSYS_APIBase & "statuses/update.json", sData)
    End Function

    'sPath为API地址之后的部分，可带“?”及参数
    Public Function doAPI_DebugGET(ByVal sPath As String) As objReturn
        ' The part after the first "?" is passed as data so that it is signed as parameters;
        ' "statuses/show.json?id=abc" calls statuses/show.json with id "abc".
        Dim i As Integer = sPath.IndexOf("?"c)
        If i < 0 Then Return doAPI_Call("GET", sSYS_APIBase & sPath, "")
        Return doAPI_Call("GET", sSYS_APIBase & sPath.Substring(0, i), sPath.Substring(i + 1))
    End Function

    Public Function doAPI_DebugPOST(ByVal sPath As String, ByVal sData As String) As objReturn
        Return doAPI_Call("POST", sSYS_APIBase & sPath, sData)
    End Function

    '用户的消息，sMaxID不为空时只取该消息及更早的消息
    Public Function doAPI_LoadStatus(ByVal sUID As String, ByVal iCount As Integer, ByVal iPage As Integer, ByVal sMaxID As String) As Object
        Return doAPI_LoadList("statuses/user_timeline.json", "id=" & doOA_Encode(sUID) & "&count=" & iCount & "&page=" & iPage &
                              IIf(sMaxID = "", "", "&max_id=" & doOA_Encode(sMaxID)), AddressOf doAPI_ParseStatus)
    End Function

    Public Function doAPI_LoadFavorites(ByVal sUID As String, ByVal iCount As Integer, ByVal iPage As Integer) As Object
        Return doAPI_LoadList("favorites/id.json", "id=" & doOA_Encode(sUID) & "&count=" & iCount & "&page=" & iPage, AddressOf doAPI_ParseStatus)
    End Function

    Public Function doAPI_LoadPM(ByVal bInbox As Boolean, ByVal iCount As Integer, ByVal iPage As Integer) As Object
        Return doAPI_LoadList(IIf(bInbox, "direct_messages/inbox.json", "direct_messages/sent.json"), "count=" & iCount & "&page=" & iPage, AddressOf doAPI_ParsePM)
    End Function

    Public Function doAPI_LoadSingleStatus(ByVal sID As String) As Object
        ' The function returns an objFFStatus on success and the objReturn otherwise, so callers
        ' test the type, as with the list calls.
        Dim o As objReturn = doAPI_Call("GET", sSYS_APIBase & "statuses/show.json", "id=" & doOA_Encode(sID))
        If o.iCode <> 1 Then Return o
        Try
            Return doAPI_ParseStatus(JObject.Parse(o.sText))
        Catch ex As Exception
            o.iCode = -2
            o.sText = ex.Message
            Return o
        End Try
    End Function

    Public Function doAPI_DestroyStatus(ByVal sID As String) As objReturn
        Return doAPI_Call("POST", sSYS_APIBase & "statuses/destroy.json", "id=" & doOA_Encode(sID))
    End Function

    '用户关注的人
    Public Function doAPI_LoadFriends(ByVal sUID As String, ByVal iCount As Integer, ByVal iPage As Integer) As Object
        Return doAPI_LoadList("users/friends.json", "id=" & doOA_Encode(sUID) & "&count=" & iCount & "&page=" & iPage, AddressOf doAPI_ParseUser)
    End Function

    Public Function doAPI_DestroyFriendship(ByVal sUID As String) As objReturn
        Return doAPI_Call("POST", sSYS_APIBase & "friendships/destroy.json", "id=" & doOA_Encode(sUID))
    End Function

    '搜索公开消息
    Public Function doAPI_SearchStatus(ByVal sKeyword As String) As Object
        Return doAPI_LoadList("search/public_timeline.json", "q=" & doOA_Encode(sKeyword) & "&count=60", AddressOf doAPI_ParseStatus)
    End Function

    '修改资料，成功后更新当前用户信息
    Public Function doAPI_UpdateProfile(ByVal sName As String, ByVal sLocation As String, ByVal sURL As String, ByVal sDescription As String) As objReturn
        Dim o As objReturn = doAPI_Call("POST", sSYS_APIBase & "account/update_profile.json",
                                        "name=" & doOA_Encode(sName) & "&location=" & doOA_Encode(sLocation) &
                                        "&url=" & doOA_Encode(sURL) & "&description=" & doOA_Encode(sDescription))
        ' The reply is the updated user, so the sCU_ globals, including the derived counts and
        ' fanli, are refreshed from it.
        If o.iCode = 1 Then doAPI_ReadCurrentUser(JObject.Parse(o.sText))
        Return o
    End Function
#End Region

End Module
