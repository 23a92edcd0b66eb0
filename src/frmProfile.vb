''' <summary>
''' Edits the current user's name, location, URL and description. The boxes start from the sCU_
''' globals, which doAPI_VerifyCredentials or an earlier save filled. btnSave_Click posts all four
''' fields through doAPI_UpdateProfile. On code 1 that call rewrites those globals from the reply
''' before the form closes. On failure the form stays open with the entered text and the server's
''' message.
''' </summary>
Public Class frmProfile

    Private Sub frmProfile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Me.doInitializeForm()
    End Sub

    Private Sub frmProfile_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Call doSYS_DrawWndBG(Me, e)
    End Sub

    Private Sub lblAPI_Click(sender As Object, e As EventArgs) Handles lblAPI.Click
        Call doSYS_ShowAPIInfo(lblAPI)
    End Sub

    '提交资料，成功后关闭窗口
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim objReturn As objReturn = doAPI_UpdateProfile(txtName.Text, txtLocation.Text, txtURL.Text, txtDescription.Text)
        If objReturn.iCode = 1 Then
            MsgBox("资料已保存", MsgBoxStyle.Information, "提示")
            Me.Close()
        Else
            MsgBox("保存失败，服务器返回以下信息：" & objReturn.sText, MsgBoxStyle.Exclamation, "错误")
        End If
    End Sub

    Private Sub doInitializeForm()
        Me.Text = doSYS_GenerateWndTitle("资料设定")
        Me.MaximizeBox = False
        Me.Icon = My.Resources.ico32

        Me.txtName.Text = sCU_Name
        Me.txtLocation.Text = sCU_Location
        Me.txtURL.Text = sCU_URL
        Me.txtDescription.Text = sCU_Description
        Me.btnSave.Text = "保存"
        Me.lblStatus_spring.Spring = True
        Me.lblStatus_spring.Text = ""
        Me.lblAPI.Text = doSYS_GenerateAPIInfo()

        doSYS_MakeAllControls_Transparent(Me)
        Me.objStatusBar.BackColor = Color.Empty
    End Sub
End Class
