''' <summary>
''' Lists one page of the users the current user follows, 20 per page, each shown as name and ID,
''' and unfollows a selected user after confirmation. doLoadPage clears lstData and lstUsers
''' together and refills both in one loop, so list-box indices and lstUsers indices match.
''' btnDelete_Click reads the user at the selected index and reloads the page after a successful
''' unfollow. The allowance label is rebuilt after every load, which sends another rate-limit
''' request. Closing shows frmMain and disposes this form.
''' </summary>
Public Class frmFollowMan
    '列表中各行对应的用户
    Private lstUsers As New ArrayList

    Private Sub frmFollowMan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Me.doInitializeForm()
    End Sub

    Private Sub frmFollowMan_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Call doSYS_DrawWndBG(Me, e)
    End Sub

    Private Sub frmFollowMan_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        frmMain.Show()
        Me.Dispose()
    End Sub

    Private Sub lblAPI_Click(sender As Object, e As EventArgs) Handles lblAPI.Click
        Call doSYS_ShowAPIInfo(lblAPI)
    End Sub

    Private Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        Call Me.doLoadPage()
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If lstData.SelectedIndex < 0 Then Exit Sub
        ' objFFUserSimple is a Structure, so this unboxes a copy; that is enough because the copy
        ' is only read.
        Dim u As objFFUserSimple = lstUsers(lstData.SelectedIndex)
        If MsgBox("确定要取消关注" & u.sName & "吗？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
            Dim objReturn As objReturn = doAPI_DestroyFriendship(u.sID)
            If objReturn.iCode = 1 Then
                Call Me.doLoadPage()
            Else
                MsgBox("取消关注失败，服务器返回以下信息：" & objReturn.sText, MsgBoxStyle.Exclamation, "错误")
            End If
        End If
    End Sub

    Private Sub doInitializeForm()
        Me.Text = doSYS_GenerateWndTitle("关注管理")
        Me.MaximizeBox = False
        Me.Icon = My.Resources.ico32

        Me.btnLoad.Text = "载入"
        Me.btnDelete.Text = "取消关注"
        Me.lblStatus_spring.Spring = True
        Me.lblStatus_spring.Text = ""
        Me.lblAPI.Text = doSYS_GenerateAPIInfo()

        doSYS_MakeAllControls_Transparent(Me)
        Me.objStatusBar.BackColor = Color.Empty
    End Sub

    '载入一页关注的人
    Private Sub doLoadPage()
        lstData.Items.Clear()
        lstUsers.Clear()
        Dim objValue As Object = doAPI_LoadFriends(sCU_UID, 20, txtPage.Value)
        If TypeOf objValue Is objData Then
            For Each u As objFFUserSimple In CType(objValue, objData).oData
                lstUsers.Add(u)
                lstData.Items.Add(u.sName & "（" & u.sID & "）")
            Next
            lblStatus_spring.Text = "第 " & txtPage.Value & " 页"
        ElseIf CType(objValue, objReturn).iCode = -5 Then
            lblStatus_spring.Text = "第 " & txtPage.Value & " 页没有用户"
        Else
            MsgBox("载入失败，服务器返回以下信息：" & CType(objValue, objReturn).sText, MsgBoxStyle.Exclamation, "错误")
        End If
        lblAPI.Text = doSYS_GenerateAPIInfo()
    End Sub
End Class
