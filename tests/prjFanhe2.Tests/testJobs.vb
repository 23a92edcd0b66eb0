' One test a job (shared/JOBS.md J1-J12), through the program's forms against the server in stubs/.
Module testJobs
    ''' <summary>
    ''' The default instance that frmLogin leads to after a successful login.
    ''' </summary>
    Public ReadOnly Property MainForm As frmMain
        Get
            Return Global.prjFanhe2.My.MyProject.Forms.frmMain
        End Get
    End Property

    '在登录窗口中登录，返回窗口（成功时已销毁）
    Public Function Login(ByVal sUser As String, ByVal sPwd As String, Optional ByVal sKey As String = "", Optional ByVal sSec As String = "",
                          Optional ByVal sServer As String = sStub, Optional ByVal iClicks As Integer = 1) As frmLogin
        ' These globals send every later API call in the run to sServer until the next Login.
        sSYS_APIBase = sServer
        sSYS_OAuthBase = sServer & "oauth/"
        Dim f As New frmLogin
        f.Show()
        f.txtLogin_Usr.Text = sUser
        f.txtLogin_Pwd.Text = sPwd
        f.txtCustomAPI_Key.Text = sKey
        f.txtCustomAPI_Sec.Text = sSec
        For i As Integer = 1 To iClicks
            ' iClicks above 1 presses login repeatedly before waiting; J01 expects two clicks
            ' still to log in.
            f.btnLogin.PerformClick()
        Next
        ' Disposed means success; otherwise wait until the worker has finished and the button is
        ' enabled again.
        WaitFor(Function() f.IsDisposed OrElse (Not f.bw_Login.IsBusy And f.btnLogin.Enabled))
        Return f
    End Function

    Public Sub J01_Login()
        ' An empty password is rejected on the form, with no message box.
        Dim f As frmLogin = Login("test", "")
        Check(f.lblStatus.Text = "请输入完整的登录信息！", "empty field")
        f = Login("test", "wrong")
        Check(LastMsg.Contains("用户名或密码错误"), "wrong password shows the server's text")
        f = Login("test", "123456", "nosuchkey", "x")
        Check(LastMsg.Contains("自定义API信息有误"), "unknown consumer")
        f = Login("test", "123456", iClicks:=2)
        Check(f.IsDisposed And MainForm.Visible And sCU_UID = "test", "logged in, frmMain shown")
    End Sub

    Public Sub J02_Account()
        Login("alice", "alice123")
        ' A new frmMain reads the current-user globals set by Login when shown.
        Dim f As New frmMain
        f.Show()
        Check(f.lblUser_Name.Text = "爱丽丝（alice）" And f.imgUser_Protected.Visible, "name and lock icon")
        Check(f.lblUser_Status.Text = "1" And f.lblUser_Fo.Text = "1" And f.lblUser_Foer.Text = "1", "counts")
        Check(f.imgUser_Avatar.Image IsNot Nothing And f.lblUser_RegDate.Text = dCU_RegDate.ToString, "avatar and registration date")
        f.Hide()
    End Sub

    Public Sub J03_APIInfo()
        Login("test", "123456")
        Dim s1 As String = doSYS_GenerateAPIInfo()
        doAPI_LoadSingleStatus("t1")
        Dim r As Integer = iOA_APIRemaining
        ' r is read after the single-status call, yet the label must show r − 1, so building the
        ' label uses one call itself; e.g. r = 150 gives "API [149/limit]".
        Check(doSYS_GenerateAPIInfo() = "API [" & (r - 1) & "/" & iOA_APILimit & "]" And s1 <> "API [0/0]", "label falls with each call: " & s1)
        MainForm.lblAPI.PerformClick()
        ' The click shows the allowance in a message box, answered and recorded by doAnswer.
        WaitFor(Function() lstMsg.Count > 0)
        Check(LastMsg.Contains("API剩余次数：" & (r - 1)) And LastMsg.Contains("重置时间"), "click shows the allowance")
    End Sub

    Public Sub J04_Debug()
        Login("test", "123456")
        Dim eRight As New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0)
        ' Yes picks GET, then the input box gets the URL; in the POST case below, No is followed
        ' by the URL and then the body.
        qAnswers.Enqueue(DialogResult.Yes) : qAnswers.Enqueue("statuses/show.json?id=t2")
        CallPrivate(MainForm, "lblAPI_MouseUp", MainForm.lblAPI, eRight)
        Check(LastMsg.Contains("返回码: 1") And LastMsg.Contains("""repost_status_id"":""b1"""), "GET shows the raw reply")
        qAnswers.Enqueue(DialogResult.No) : qAnswers.Enqueue("statuses/update.json") : qAnswers.Enqueue("status=debug post")
        CallPrivate(MainForm, "lblAPI_MouseUp", MainForm.lblAPI, eRight)
        Check(LastMsg.Contains("返回码: 1") And LastMsg.Contains("debug post"), "POST shows the raw reply")
        ' Cancel on the first question stops there, so only that one message box is added.
        qAnswers.Enqueue(DialogResult.Cancel)
        Dim n As Integer = lstMsg.Count
        CallPrivate(MainForm, "lblAPI_MouseUp", MainForm.lblAPI, eRight)
        Check(lstMsg.Count = n + 1, "Cancel does nothing")
    End Sub

    Public Sub J05_PostStatus()
        Login("test", "123456", "CustomKey", "CustomSecret")
        qAnswers.Enqueue("来自饭盒的消息")
        ' Right-clicking the avatar opens an input box, which receives the queued text.
        CallPrivate(MainForm, "imgUser_Avatar_MouseClick", MainForm.imgUser_Avatar, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
        Check(LastMsg = "发送成功", "posted")
        ' Reads the account's newest status back, page 1 with one item.
        Dim o As objData = doAPI_LoadStatus("test", 1, 1, "")
        Check(CType(o.oData(0), objFFStatus).sContent = "来自饭盒的消息", "the server holds it: " & CType(o.oData(0), objFFStatus).sContent)
    End Sub

    Public Sub J06_About()
        Login("test", "123456")
        Dim sInfo As String = String.Empty
        ' doAnswer doesn't close forms answered by an Action, so this closes the about form after
        ' reading its label.
        qAnswers.Enqueue(New Action(Of Form)(Sub(f)
                                                 sInfo = f.Controls("lblAppInfo").Text
                                                 f.Close()
                                             End Sub))
        ' Sends the system-menu command straight to WndProc, as if the About item of the system
        ' menu had been chosen.
        CallPrivate(MainForm, "WndProc", Message.Create(MainForm.Handle, frmMain.WM_SYSCOMMAND, New IntPtr(frmMain.MENUITEM_ABOUT), IntPtr.Zero))
        Check(sInfo = sSYS_AppName & " ver " & sSYS_AppVer, "about shows name and version: " & sInfo)
    End Sub
End Module
