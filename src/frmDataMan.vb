''' <summary>
''' Lists one page of the current user's own statuses, 20 per page, for the page number in txtPage,
''' and deletes a selected status after confirmation. doLoadPage clears lstData and lstStatuses
''' together and refills both in one loop, so a row's index in the list box is also the index of its
''' objFFStatus; btnDelete_Click relies on that. A successful delete reloads the same page, and a
''' failed one shows the server's text. Every load rebuilds the allowance label, which sends a
''' rate-limit request of its own. Closing shows frmMain again and disposes this form.
''' </summary>
Public Class frmDataMan
    '列表中各行对应的消息
    Private lstStatuses As New ArrayList

    Private Sub frmDataMan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Me.doInitializeForm()
    End Sub

    Private Sub frmDataMan_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Call doSYS_DrawWndBG(Me, e)
    End Sub

    Private Sub frmDataMan_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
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
        ' The ArrayList item is cast late-bound to objFFStatus; doLoadPage is the only code that
        ' adds to lstStatuses, and it adds only statuses.
        Dim os As objFFStatus = lstStatuses(lstData.SelectedIndex)
        If MsgBox("确定要删除这条消息吗？" & vbNewLine & os.sContent, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
            Dim objReturn As objReturn = doAPI_DestroyStatus(os.sID)
            If objReturn.iCode = 1 Then
                Call Me.doLoadPage()
            Else
                MsgBox("删除失败，服务器返回以下信息：" & objReturn.sText, MsgBoxStyle.Exclamation, "错误")
            End If
        End If
    End Sub

    Private Sub doInitializeForm()
        Me.Text = doSYS_GenerateWndTitle("信息管理")
        Me.MaximizeBox = False
        Me.Icon = My.Resources.ico32

        Me.btnLoad.Text = "载入"
        Me.btnDelete.Text = "删除"
        Me.lblStatus_spring.Spring = True
        Me.lblStatus_spring.Text = ""
        Me.lblAPI.Text = doSYS_GenerateAPIInfo()

        doSYS_MakeAllControls_Transparent(Me)
        Me.objStatusBar.BackColor = Color.Empty
    End Sub

    '载入一页自己的消息
    Private Sub doLoadPage()
        lstData.Items.Clear()
        lstStatuses.Clear()
        Dim objValue As Object = doAPI_LoadStatus(sCU_UID, 20, txtPage.Value, "")
        If TypeOf objValue Is objData Then
            For Each os As objFFStatus In CType(objValue, objData).oData
                lstStatuses.Add(os)
                lstData.Items.Add(os.dCreatedAt.ToString & "  " & os.sContent)
            Next
            lblStatus_spring.Text = "第 " & txtPage.Value & " 页"
        ElseIf CType(objValue, objReturn).iCode = -5 Then
            lblStatus_spring.Text = "第 " & txtPage.Value & " 页没有消息"
        Else
            MsgBox("载入失败，服务器返回以下信息：" & CType(objValue, objReturn).sText, MsgBoxStyle.Exclamation, "错误")
        End If
        lblAPI.Text = doSYS_GenerateAPIInfo()
    End Sub
End Class
