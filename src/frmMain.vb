''' <summary>
''' Main window shown once the current user's data is loaded. On load it fills a user-info panel
''' from shared current-user values, lays out the labels and five function buttons in code, and adds
''' an About entry to the window's system menu. WndProc watches system commands for that entry's ID
''' and opens the About dialog when it appears. Four function buttons hide this window and show
''' another form, and the profile button opens a modal dialog. Right clicks on the avatar and on the
''' API label open prompts for posting a message and for sending raw GET or POST API calls.
''' </summary>
Public Class frmMain

    Public Const WM_SYSCOMMAND As Integer = &H112
    Public Const MF_BYPOSITION As Integer = &H400
    ''' <summary>
    ''' Command ID given to the inserted system-menu item. WndProc compares WM_SYSCOMMAND's WParam
    ''' against this same value, so the two uses must stay in step.
    ''' </summary>
    Public Const MENUITEM_ABOUT As Integer = 1000
    ''' <summary>
    ''' Handle of this window's system menu, read once in doInitializeForm and then passed to
    ''' InsertMenu.
    ''' </summary>
    Private hSysMenu As Long

    Private Declare Function GetSystemMenu Lib "user32" (ByVal hwnd As Integer, ByVal bRevert As Integer) As Integer
    Public Declare Function InsertMenu Lib "user32" Alias "InsertMenuA" _
        (ByVal hMenu As IntPtr, ByVal nPosition As Integer, ByVal wFlags As Integer, _
        ByVal wIDNewItem As Integer, ByVal lpNewItem As String) As Boolean

    ''' <summary>
    ''' The base handler runs first, so default system-command processing still happens. Only
    ''' afterwards is the custom About ID checked, and other commands fall through the Select
    ''' untouched.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If m.Msg = WM_SYSCOMMAND Then
            Select Case m.WParam.ToInt32
                Case MENUITEM_ABOUT
                    frmAbout.ShowDialog()
            End Select
        End If
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        doInitializeForm()
    End Sub

    Private Sub frmMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        doSYS_DrawWndBG(Me, e)
    End Sub

    ''' <summary>
    ''' End stops the whole application, so forms left shown by the function buttons, or this hidden
    ''' form, cannot keep the process alive once this window is disposed.
    ''' </summary>
    Private Sub frmMain_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        End
    End Sub

    Private Sub btnFunc_Backup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFunc_Backup.Click
        ' Hiding rather than closing keeps this form alive. Closing it would dispose it and,
        ' through the Disposed handler, end the program.
        Me.Hide()
        frmBackup.Show()
    End Sub

    Private Sub btnFunc_DataManage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFunc_DataManage.Click
        Me.Hide()
        frmDataMan.Show()
    End Sub

    Private Sub btnFunc_FollowManage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFunc_FollowManage.Click
        Me.Hide()
        frmFollowMan.Show()
    End Sub

    Private Sub btnFunc_Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFunc_Search.Click
        Me.Hide()
        frmSearch.Show()
    End Sub

    Private Sub btnFunc_Profile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFunc_Profile.Click
        ' Unlike the other buttons, profile editing is modal and leaves this window visible.
        frmProfile.ShowDialog()
    End Sub

    Private Sub lblAPI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAPI.Click
        doSYS_ShowAPIInfo(lblAPI)
    End Sub

    Private Sub imgUser_Avatar_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles imgUser_Avatar.MouseClick
        ' Posting is offered on a right click, only when both the consumer key and the secret
        ' differ from the placeholder values.
        If e.Button = Windows.Forms.MouseButtons.Right And sOA_SKey <> "YOUR_CONSUMER_KEY" And sOA_SSec <> "YOUR_CONSUMER_SECRET" Then
            Dim sStatusText As String, objReturn As objReturn
            sStatusText = InputBox("请输入消息内容，超过140字的部分将被服务器自动截断" & vbCrLf & "注：1个全角或半角字符均计为1个字符。", "发送消息")
            ' InputBox returns an empty string on Cancel, so cancelling and entering nothing both
            ' abort without posting.
            If String.IsNullOrEmpty(sStatusText) Then Exit Sub
            objReturn = doAPI_PostStatus(sStatusText, "", "")
            ' An iCode of 1 is the only value reported as success; any other code shows the
            ' server's text.
            If objReturn.iCode = 1 Then
                MsgBox("发送成功", MsgBoxStyle.Information, "提示")
            Else
                MsgBox("发送失败，服务器返回以下信息：" + objReturn.sText, MsgBoxStyle.Exclamation, "错误")
            End If
        End If
    End Sub

    Private Sub lblAPI_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblAPI.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim iMsgBox As MsgBoxResult
            iMsgBox = MsgBox("请选择提交方式，「是」为GET，「否」为POST", _
                           MsgBoxStyle.Information Or MsgBoxStyle.YesNoCancel, _
                           "Debug")
            ' Yes selects GET and No selects POST. Only Cancel aborts before the API path is
            ' requested.
            If iMsgBox <> MsgBoxResult.Cancel Then
                Dim sDebugAPI As String, objResult As objReturn
                sDebugAPI = InputBox("请输入待调试的API（从http://api.fanfou.com/向后开始）", "Debug")

                If Not String.IsNullOrEmpty(sDebugAPI) Then
                    If iMsgBox = MsgBoxResult.Yes Then
                        objResult = doAPI_DebugGET(sDebugAPI)
                    Else
                        Dim sDebugPOSTData As String
                        sDebugPOSTData = InputBox("POST数据：", "Debug")
                        ' The POST data may be left empty and is passed on as entered.
                        objResult = doAPI_DebugPOST(sDebugAPI, sDebugPOSTData)
                    End If
                    MsgBox("返回码: " & objResult.iCode.ToString & vbCrLf & _
                                       "结　果:" & vbCrLf & objResult.sText, _
                                        MsgBoxStyle.Information, "Debug")
                End If
            End If
        End If
    End Sub

    Private Sub doInitializeForm()
        With Me
            .MaximizeBox = False
            .Icon = My.Resources.ico32
            .Text = doSYS_GenerateWndTitle("") + " ver " + sSYS_AppVer
        End With

        ' These fields come from shared current-user values, which must already be filled before
        ' this form loads.
        imgUser_Avatar.Image = oCU_AvatarImage
        lblUser_Name.Text = sCU_Name + "（" + sCU_UID + "）"
        lblUser_Fo.Text = iCU_Fo
        lblUser_Foer.Text = iCU_Foer
        lblUser_Status.Text = iCU_Status
        lblUser_RegDate.Text = dCU_RegDate
        lblUser_MsgFreq.Text = CStr(iCU_StatusFreq) + " 条/天"
        lblUser_Fanli.Text = CStr(iCU_Fanli) + " 粒"
        imgUser_Protected.Visible = bCU_Locked

        With objToolTip
            .IsBalloon = True
            .SetToolTip(imgUser_Avatar, "如果您在登录时输入了自定义API信息，右键单击此处可发送消息")
            .SetToolTip(lblUser_RegDate, "已注册" + iCU_RegPeriod.ToString + "天")
            ' The message-frequency tooltip is set only for accounts registered before this cutoff
            ' date.
            If dCU_RegDate < Date.Parse("2009-06-08 00:00:00") Then
                .SetToolTip(lblUser_MsgFreq, "注：由于您的注册日期早于2009年6月8日，故计算消息频率时已剔除维护的505天")
            End If
            .SetToolTip(lblUser_Fanli, "饭粒是自太空饭否（一款优秀的Chrome插件，可显著增强饭否网页版使用体验）" & vbCrLf & "0.6.8起增加的一个娱乐性指数，通过一定的算法来描述用户在饭否的影响力")
            .SetToolTip(imgUser_Protected, "当前登录用户为隐私保护（俗称加小锁）用户")
        End With

        grpUserInfo.Text = "用户信息"
        ' Centers the avatar vertically against the group box. For example, group Top 10, Height
        ' 100 and avatar Height 48 give 10 + (100 - 48) / 2 = 36.
        imgUser_Avatar.Top = grpUserInfo.Top + ((grpUserInfo.Height - imgUser_Avatar.Height) / 2)
        lblUser_Name.Top = imgUser_Avatar.Top
        With imgUser_Protected
            .Image = My.Resources.lock
            ' The lock icon sits 2 pixels after the name label's right edge, so its position
            ' follows the name label's width.
            .Left = lblUser_Name.Left + lblUser_Name.Width + 2
            .Top = lblUser_Name.Top - 3
        End With

        ' Each caption row is placed 10 pixels below the previous row's bottom. The other labels
        ' on that row copy its Top, which gives a three-row, four-column grid.
        lblCaption1.Top = doReturnControlTop(lblUser_Name, 10)
        lblUser_Fo.Top = lblCaption1.Top
        lblCaption4.Top = lblCaption1.Top
        lblUser_RegDate.Top = lblCaption1.Top

        lblCaption2.Top = doReturnControlTop(lblCaption1, 10)
        lblUser_Foer.Top = lblCaption2.Top
        lblCaption5.Top = lblCaption2.Top
        lblUser_MsgFreq.Top = lblCaption2.Top

        lblCaption3.Top = doReturnControlTop(lblCaption2, 10)
        lblUser_Status.Top = lblCaption3.Top
        lblCaption6.Top = lblCaption3.Top
        lblUser_Fanli.Top = lblCaption3.Top

        btnFunc_Backup.Text = "数据备份"
        btnFunc_DataManage.Text = "信息管理"
        btnFunc_FollowManage.Text = "关注管理"
        btnFunc_Search.Text = "消息搜索"
        btnFunc_Profile.Text = "资料设定"
        btnFunc_Backup.Left = 6
        ' Five equal buttons share the form width. With Width 636, (636 - 36) / 5 = 120, and each
        ' later button starts 5 pixels after the one before, at 6, 131, 256, 381 and 506. The
        ' calls must run in this order because each one reads the previous button's position.
        btnFunc_Backup.Width = (Me.Width - 36) / 5
        doSetFuncButtonWidthAndPos(btnFunc_DataManage, btnFunc_Backup)
        doSetFuncButtonWidthAndPos(btnFunc_FollowManage, btnFunc_DataManage)
        doSetFuncButtonWidthAndPos(btnFunc_Search, btnFunc_FollowManage)
        doSetFuncButtonWidthAndPos(btnFunc_Profile, btnFunc_Search)

        lblStatus_spring.Spring = True
        lblStatus_spring.Text = ""
        lblAPI.Text = doSYS_GenerateAPIInfo()

        ' Transparency is applied after all controls are set up. The status bar's back color is
        ' then reset on its own.
        doSYS_MakeAllControls_Transparent(Me)
        objStatusBar.BackColor = Color.Empty

        ' This needs the window handle, which exists by the time Load runs. Inserting by position
        ' 5 makes About the sixth menu entry, and its ID is what WndProc looks for.
        hSysMenu = GetSystemMenu(Me.Handle, 0)
        InsertMenu(hSysMenu, 5, MF_BYPOSITION, MENUITEM_ABOUT, "关于...")
    End Sub

    Private Sub doSetFuncButtonWidthAndPos(ByVal btn As Button, ByVal btnPrev As Button)
        With btn
            .Width = btnPrev.Width
            ' Copies the previous button's width and leaves a 5-pixel gap after it.
            .Left = btnPrev.Left + btnPrev.Width + 5
        End With
    End Sub

    Private Function doReturnControlTop(ByVal objPrev As Control, _
                                        ByVal iOffset As Integer) As Integer
        ' Returns the Y just below objPrev plus iOffset. For example, Top 36, Height 15 and offset
        ' 10 give 61.
        doReturnControlTop = objPrev.Top + objPrev.Height + iOffset
    End Function

End Class
