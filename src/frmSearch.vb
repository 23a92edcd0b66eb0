''' <summary>
''' Searches public statuses for the trimmed keyword and lists each match as the sender's screen
''' name, the text and the time. Results are kept only as list text, so a row cannot be acted on
''' afterwards. btnSearch is the AcceptButton, so Enter in the keyword box runs the search. Closing
''' shows frmMain and disposes this form.
''' </summary>
Public Class frmSearch

    Private Sub frmSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Me.doInitializeForm()
    End Sub

    Private Sub frmSearch_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Call doSYS_DrawWndBG(Me, e)
    End Sub

    Private Sub frmSearch_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        frmMain.Show()
        Me.Dispose()
    End Sub

    Private Sub lblAPI_Click(sender As Object, e As EventArgs) Handles lblAPI.Click
        Call doSYS_ShowAPIInfo(lblAPI)
    End Sub

    '搜索含有关键字的公开消息
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        ' A blank or whitespace-only keyword stops here, before any request uses up API allowance.
        If String.IsNullOrEmpty(txtKeyword.Text.Trim) Then
            MsgBox("请输入要搜索的关键字。", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        lstData.Items.Clear()
        Dim objValue As Object = doAPI_SearchStatus(txtKeyword.Text.Trim)
        If TypeOf objValue Is objData Then
            For Each os As objFFStatus In CType(objValue, objData).oData
                lstData.Items.Add(os.sSND_USN & "：" & os.sContent & "  " & os.dCreatedAt.ToString)
            Next
            ' The number counts the rows from this single request; doAPI_SearchStatus asks for one
            ' batch of 60 with no page, so it is not a count of every match.
            lblStatus_spring.Text = "找到 " & lstData.Items.Count & " 条消息"
        ElseIf CType(objValue, objReturn).iCode = -5 Then
            lblStatus_spring.Text = "没有找到消息"
        Else
            MsgBox("搜索失败，服务器返回以下信息：" & CType(objValue, objReturn).sText, MsgBoxStyle.Exclamation, "错误")
        End If
        lblAPI.Text = doSYS_GenerateAPIInfo()
    End Sub

    Private Sub doInitializeForm()
        Me.Text = doSYS_GenerateWndTitle("消息搜索")
        Me.MaximizeBox = False
        Me.Icon = My.Resources.ico32

        Me.btnSearch.Text = "搜索"
        Me.AcceptButton = Me.btnSearch
        Me.lblStatus_spring.Spring = True
        Me.lblStatus_spring.Text = ""
        Me.lblAPI.Text = doSYS_GenerateAPIInfo()

        doSYS_MakeAllControls_Transparent(Me)
        Me.objStatusBar.BackColor = Color.Empty
    End Sub
End Class
