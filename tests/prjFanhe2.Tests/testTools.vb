' The four tools behind frmMain's buttons (J9-J12).
Module testTools
    '点击主窗口的按钮，返回打开的工具窗口
    Private Function OpenTool(Of T As Form)(ByVal btn As Button) As T
        btn.PerformClick()
        ' Last is used because an earlier instance of the same tool may still be in the open-forms
        ' list.
        Dim f As T = Application.OpenForms.OfType(Of T).Last
        Check(f.Visible And Not MainForm.Visible, "the tool replaces frmMain")
        Return f
    End Function

    Private Sub CloseTool(ByVal f As Form)
        f.Close()
        Check(f.IsDisposed And MainForm.Visible, "closing returns to frmMain")
    End Sub

    Private Function Items(ByVal l As ListBox) As String
        ' Joining with "|" gives one string that can be searched and shown in the check message.
        Return String.Join("|", l.Items.Cast(Of String))
    End Function

    Public Sub J09_DataMan()
        Login("bob", "bob123")
        doAPI_PostStatus("要删除的消息", "", "")
        Dim f As frmDataMan = OpenTool(Of frmDataMan)(MainForm.btnFunc_DataManage)
        f.btnLoad.PerformClick()
        ' The user already has one status of their own, so the list holds that one plus the new
        ' post.
        Check(f.lstData.Items.Count = 2 And Items(f.lstData).Contains("要删除的消息"), "lists own statuses: " & Items(f.lstData))
        f.lstData.SelectedIndex = 0
        ' The queued Yes is the answer to the delete confirmation that the click brings up.
        qAnswers.Enqueue(DialogResult.Yes)
        f.btnDelete.PerformClick()
        Check(f.lstData.Items.Count = 1 And Not Items(f.lstData).Contains("要删除的消息"), "deleted and gone after the reload")
        ' After the deletion one status is left, so page 2 is past the end of the data and must
        ' show the empty-page text.
        f.txtPage.Value = 2
        f.btnLoad.PerformClick()
        Check(f.lstData.Items.Count = 0 And f.lblStatus_spring.Text.Contains("没有消息"), "an empty page")
        CloseTool(f)
    End Sub

    Public Sub J10_FollowMan()
        Login("alice", "alice123")
        Dim f As frmFollowMan = OpenTool(Of frmFollowMan)(MainForm.btnFunc_FollowManage)
        f.btnLoad.PerformClick()
        Check(Items(f.lstData) = "测试用户（test）", "lists whom the user follows: " & Items(f.lstData))
        f.lstData.SelectedIndex = 0
        ' No is queued first so the same selected user is still there for the second click, which
        ' is answered Yes.
        qAnswers.Enqueue(DialogResult.No)
        f.btnDelete.PerformClick()
        Check(f.lstData.Items.Count = 1, "No keeps the user")
        qAnswers.Enqueue(DialogResult.Yes)
        f.btnDelete.PerformClick()
        Check(f.lstData.Items.Count = 0, "unfollowed and gone from the list")
        CloseTool(f)
    End Sub

    Public Sub J11_Search()
        Login("test", "123456")
        Dim f As frmSearch = OpenTool(Of frmSearch)(MainForm.btnFunc_Search)
        f.btnSearch.PerformClick()
        Check(LastMsg.Contains("请输入要搜索的关键字") And f.lstData.Items.Count = 0, "empty keyword")
        f.txtKeyword.Text = "天气"
        f.btnSearch.PerformClick()
        Check(f.lstData.Items.Count = 1 And Items(f.lstData).Contains("天气不错"), "finds the public statuses with the keyword: " & Items(f.lstData))
        CloseTool(f)
    End Sub

    Public Sub J12_Profile()
        Login("bob", "bob123")
        ' The queued action is handed the profile form once it opens, fills it in and saves,
        ' because the button click does not return until that form closes.
        qAnswers.Enqueue(New Action(Of Form)(Sub(f)
                                                 Dim p As frmProfile = f
                                                 ' The quote marks and ampersand check that the
                                                 ' account's name reaches the text box unchanged.
                                                 Check(p.txtName.Text = "Bob & ""Co""", "filled from the account")
                                                 p.txtName.Text = "鲍勃"
                                                 p.txtLocation.Text = "广州"
                                                 p.btnSave.PerformClick()
                                             End Sub))
        MainForm.btnFunc_Profile.PerformClick()
        Check(LastMsg = "资料已保存" And MainForm.Visible And sCU_Name = "鲍勃", "saved and kept")
        ' Asking the server again shows that the new name and location were stored there, not only
        ' in local variables.
        doAPI_VerifyCredentials()
        Check(sCU_Name = "鲍勃" And sCU_Location = "广州", "the server returns the saved profile")
    End Sub
End Module
