' The rules that the jobs rest on: the signature, the return codes, the 505-day rule, and the
' backup's page slice, empty-reply retry, allowance wait and invalid-data filter.
Module testRules
    ''' <summary>
    ''' The RFC 5849 example request's eight parameters are parsed one by one into a single list, so
    ''' the signature is computed over the same parameter set as the published example.
    ''' </summary>
    Public Sub R01_Signature()
        '见RFC 5849的示例
        Dim l As New List(Of KeyValuePair(Of String, String))
        For Each s In {"file=vacation.jpg", "size=original", "oauth_consumer_key=dpf43f3p2l4k3l03", "oauth_token=nnpp935s01sl7vtp",
                       "oauth_signature_method=HMAC-SHA1", "oauth_timestamp=1191242096", "oauth_nonce=kllo9940pd9333jh", "oauth_version=1.0"}
            l.AddRange(doOA_ParseQuery(s))
        Next
        ' Both the consumer secret and the token secret are passed, because HMAC-SHA1 keys on the
        ' two secrets joined together.
        Check(doOA_GenerateSignature("GET", "http://photos.example.net/photos", l, "kd94hf93k423kf44", "pfkkdhi9sl3r4s00") = "tR3+Ty81lMeYAr/Fid0kMTYa/WM=", "HMAC-SHA1 signature")
        ' Space must become %20 rather than +, + must be escaped, the Chinese character becomes
        ' its three UTF-8 bytes, and ~ stays as is because it is unreserved.
        Check(doOA_Encode("a b+中~") = "a%20b%2B%E4%B8%AD~", "percent encoding")
    End Sub

    Public Sub R02_ReturnCodes()
        Login("test", "123456")
        ' Page 99 at 60 per page is past the end of the account's data, so the empty result must
        ' come back as code -5 rather than as an empty list.
        Check(CType(doAPI_LoadPM(True, 60, 99), objReturn).iCode = -5, "-5 for an empty page")
        Dim o As objReturn = doAPI_LoadSingleStatus("nosuch")
        Check(o.iCode = 0 And o.sText = "消息不存在", "0 with the server's text")
        ' Port 0 lets the system pick a free port; the listener accepts the connection but never
        ' answers, so each request can only end by timing out.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        sSYS_APIBase = "http://127.0.0.1:" & CType(l.LocalEndpoint, Net.IPEndPoint).Port & "/"
        ' A 300 ms time-out keeps the repeated timed-out tries short; the value is put back to
        ' 15000 right after so later checks are not cut short.
        iSYS_TimeOut = 300
        Check(CType(doAPI_LoadSingleStatus("t1"), objReturn).iCode = -1, "-1 after the time-out tries")
        iSYS_TimeOut = 15000
        l.Stop()
        ' Once the listener is stopped the base points at port 1, where the test expects no
        ' listener, so the request fails outright (-2) instead of timing out (-1).
        sSYS_APIBase = "http://127.0.0.1:1/"
        Check(CType(doAPI_LoadSingleStatus("t1"), objReturn).iCode = -2, "-2 when the request cannot be made")
        Login("test", "123456", sServer:=sStubLimited)
        ' The limited stub allows three calls; the fourth must return -3 and set dOA_APIReset to a
        ' moment less than four seconds ahead.
        For i As Integer = 1 To 3
            Check(TypeOf doAPI_LoadSingleStatus("t1") Is objFFStatus, "within the allowance")
        Next
        o = doAPI_LoadSingleStatus("t1")
        Check(o.iCode = -3 And dOA_APIReset > Now And dOA_APIReset < Now.AddSeconds(4), "-3 with the reset time")
    End Sub

    Public Sub R03_StatusFreq()
        ' Going by the check messages, the first argument is the status count and the third the
        ' day count: before 2009-06-08 the 505 days are dropped, so 1000 / (1505 - 505) = 1.
        Check(doAPI_CalculateStatusFreq(1000, #6/7/2009#, 1505) = 1, "505 days left out before 2009-06-08")
        Check(doAPI_CalculateStatusFreq(1000, #6/8/2009#, 1000) = 1, "counted in full from 2009-06-08")
        ' 505 - 505 leaves 0 days, which is raised to one day, so 5 / 1 = 5 instead of a division
        ' by zero.
        Check(doAPI_CalculateStatusFreq(5, #6/1/2009#, 505) = 5, "at least one day")
    End Sub

    Public Sub R04_PageRange()
        Login("test", "123456")
        Dim sExpected As String = String.Empty, sLog As String = ""
        ' Pages 2 to 4 at 20 per page are statuses 21 to 80, which straddle the first two
        ' 60-status pages, so the backup has to cut its slice across a page boundary.
        For p As Integer = 2 To 4
            sExpected &= String.Concat(CType(doAPI_LoadStatus("test", 20, p, ""), objData).oData.Cast(Of objFFStatus).Select(Function(s) "," & s.sID))
        Next
        Dim x As XmlDocument = LoadXML(Backup("optDataType_Status", sLog, 2, 4, False))
        ' Each expected ID carries a leading comma, so one comma is put in front of the joined
        ' backup IDs to make the two strings line up.
        Check("," & IDs(x, "/data/statuses/status") = sExpected, "pages 2 to 4 read from 60-status pages")
    End Sub

    Public Sub R05_EmptyReplyRetry()
        Login("test", "123456")
        '只回答一次空白的服务器
        Dim iCalls As Integer = 0
        ' A fixed port is used because the backup's base address is set by hand further down.
        Dim l As New Net.HttpListener
        l.Prefixes.Add("http://127.0.0.1:18090/")
        l.Start()
        Dim t As New Threading.Thread(Sub()
                                          Do While l.IsListening
                                              Dim c As Net.HttpListenerContext
                                              Try
                                                  ' GetContext throws once the listener is aborted,
                                                  ' which is how this serving loop ends.
                                                  c = l.GetContext
                                              Catch ex As Net.HttpListenerException
                                                  Exit Do
                                              End Try
                                              Dim s As String = "[]"
                                              ' One remaining hit and a zero reset time keep the
                                              ' backup from stopping to wait for the allowance.
                                              If c.Request.Url.AbsolutePath.Contains("rate_limit") Then s = "{""remaining_hits"":1,""hourly_limit"":1,""reset_time_in_seconds"":0}"
                                              If c.Request.Url.AbsolutePath.Contains("user_timeline") Then
                                                  iCalls += 1
                                                  ' Only the first timeline request gets an empty
                                                  ' body; the second gets one status, and any later
                                                  ' request gets "[]", which marks the end of the
                                                  ' data.
                                                  If iCalls = 1 Then s = ""
                                                  If iCalls = 2 Then s = "[{""id"":""x1"",""rawid"":1,""favorited"":false,""created_at"":""Sat Jun 13 12:00:00 +0000 2009"",""text"":""重试后的消息"",""source"":""网页"",""user"":{""id"":""test"",""screen_name"":""测试用户"",""profile_image_url"":""""}}]"
                                              End If
                                              Dim b() As Byte = Text.Encoding.UTF8.GetBytes(s)
                                              c.Response.OutputStream.Write(b, 0, b.Length)
                                              c.Response.Close()
                                          Loop
                                      End Sub) With {.IsBackground = True}
        t.Start()
        sSYS_APIBase = "http://127.0.0.1:18090/"
        Dim sLog As String = ""
        Dim x As XmlDocument = LoadXML(Backup("optDataType_Status", sLog))
        l.Abort()
        Check(sLog.Contains("服务器返回为空，正在重试") And IDs(x, "/data/statuses/status") = "x1", "the empty reply is asked again")
    End Sub

    Public Sub R06_AllowanceWait()
        Login("test", "123456", sServer:=sStubLimited)
        Dim sLog As String = ""
        Dim x As XmlDocument = LoadXML(Backup("optDataType_Status", sLog))
        ' Finding every one of the account's iCU_Status statuses shows that the backup waited for
        ' the reset and went on afterwards, rather than stopping at the limit.
        Check(sLog.Contains("API额度已用尽") And sLog.Contains("恢复时间：") And x.SelectNodes("/data/statuses/status").Count = iCU_Status, "waits and goes on to the end")
    End Sub

    Public Sub R07_InvalidFilter()
        Login("test", "123456")
        Dim sLog As String = ""
        Dim sFile As String = Backup("optDataType_Status", sLog, 1, 1, False)
        Dim x As XmlDocument = LoadXML(sFile)
        ' Blanking the first status's content makes exactly one entry that the invalid-data filter
        ' should drop.
        x.SelectSingleNode("/data/statuses/status/content").InnerText = ""
        x.Save(sFile)
        Dim f As New frmBackup
        f.Show()
        f.chkExport_HTML_100perPage.Checked = False
        For Each b In {True, False}
            f.optSettings_DoNotExportInvalid.Checked = b
            ' The tick count gives each pass its own output folder, so the second export cannot
            ' read the first one's page.
            Dim sOut As String = IO.Path.Combine(IO.Path.GetTempPath, "invalid" & Now.Ticks)
            CallPrivate(f, "doExportData", enumBackupExportType.HTML, sFile, sOut & "/")
            ' The export writes into a subfolder of the given path, so the page is read from the
            ' first directory found there.
            Dim sPage As String = IO.File.ReadAllText(IO.Directory.GetDirectories(sOut)(0) & "/index.html")
            '消息框的模板按存储的原样写出
            Dim iBoxes As Integer = (sPage.Length - sPage.Replace("PGRpdiBjbGFzcz0iY29sZmlsbGVyIj48L2Rpdj4NCgkJPGRpdiBjbGFzcz0ic3RhdHVzYm94IHNoYWRvdyI+", "").Length) \ 84
            ' With the filter on, the blanked status is left out, so there is one box fewer than
            ' with it off.
            Check(iBoxes = If(b, 19, 20), "empty statuses left out only when asked: " & iBoxes)
        Next
        f.Close()
    End Sub
End Module
