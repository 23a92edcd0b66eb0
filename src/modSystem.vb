''' <summary>
''' 程序通用值、窗口辅助方法及数据类型
''' </summary>
Public Module modSystem

#Region "程序值"
    Public sSYS_AppName As String = "饭盒"
    ''' <summary>
    ''' ToString(3) keeps major, minor and build, as in "1.2.3".
    ''' </summary>
    Public sSYS_AppVer As String = My.Application.Info.Version.ToString(3)
    '程序所在文件夹，以“\”结尾
    Public sSYS_AppPath As String = Application.StartupPath & "\"
    '连接超时的最大重试次数
    Public iSYS_MaxRetry As Integer = 3
    '单次请求的超时（毫秒）
    Public iSYS_TimeOut As Integer = 15000
#End Region

#Region "窗口辅助"
    '生成窗口标题
    Public Function doSYS_GenerateWndTitle(ByVal s As String) As String
        ' A null or empty title gives just sSYS_AppName; otherwise the result is the title, then "
        ' - ", then the program name.
        If String.IsNullOrEmpty(s) Then Return sSYS_AppName
        Return s & " - " & sSYS_AppName
    End Function

    '填充窗口背景
    Public Sub doSYS_DrawWndBG(ByVal frm As Form, ByVal e As PaintEventArgs)
        ' A zero-width or zero-height client area, as when minimized, is skipped because
        ' LinearGradientBrush throws for an empty rectangle.
        If frm.ClientRectangle.Width = 0 Or frm.ClientRectangle.Height = 0 Then Exit Sub
        Using br As New Drawing2D.LinearGradientBrush(frm.ClientRectangle, Color.White, Color.FromArgb(221, 238, 250), Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(br, frm.ClientRectangle)
        End Using
    End Sub

    '把窗口内所有控件（包括状态栏）的背景色改为透明，不支持透明背景的控件保持原样
    Public Sub doSYS_MakeAllControls_Transparent(ByVal c As Control)
        For Each o As Control In c.Controls
            Try
                ' A control that rejects a transparent BackColor throws ArgumentException. The
                ' exception is swallowed, so that control's children and later siblings are still
                ' handled.
                o.BackColor = Color.Transparent
            Catch ex As ArgumentException
            End Try
            ' Recursion reaches controls nested in containers; the forms set objStatusBar back to
            ' Color.Empty after this call.
            If o.HasChildren Then doSYS_MakeAllControls_Transparent(o)
        Next
    End Sub

    '将控件在窗口中水平居中，bClientArea为True时按客户区宽度计算
    Public Sub doSYS_CenterObj_H(ByVal frm As Form, ByVal c As Control, ByVal bClientArea As Boolean)
        ' IIf returns Object, so the division is done in Double and rounded to even on assignment.
        ' A 401-wide client area and a 100-wide control give 150.5, so Left = 150.
        c.Left = (IIf(bClientArea, frm.ClientSize.Width, frm.Width) - c.Width) / 2
    End Sub

    '状态栏的API余量文字
    Public Function doSYS_GenerateAPIInfo() As String
        ' Each refresh sends a signed rate-limit request and ignores whether it succeeded. On
        ' failure the previous counts are shown, which are 0/0 before any success.
        doOA_LoadAPIInfo()
        Return "API [" & iOA_APIRemaining & "/" & iOA_APILimit & "]"
    End Function

    '点击API余量时显示详细信息
    Public Sub doSYS_ShowAPIInfo(ByVal lbl As ToolStripStatusLabel)
        lbl.Text = doSYS_GenerateAPIInfo()
        MsgBox("API剩余次数：" & iOA_APIRemaining & vbCrLf & _
               "API总次数：" & iOA_APILimit & vbCrLf & _
               "重置时间：" & dOA_APIReset.ToString, MsgBoxStyle.Information, "API信息")
    End Sub

    '页面模板等文字按原样交还
    Public Function doSYS_UnBase64Text(ByVal s As String) As String
        Return s
    End Function
#End Region

End Module

#Region "数据类型"
Public Class objReturn
    '1 成功；0 服务器拒绝；-1 超时；-2 内部错误；-3 API额度用尽；-5 没有更多数据
    Public iCode As Integer
    Public sText As String = String.Empty
End Class

Public Class objData
    Public oData As New ArrayList
End Class

Public Class objFFStatus
    Public sID As String, lRawID As Long, bFavorited As Boolean
    Public sSND_UID As String, sSND_USN As String, sSND_Avatar As String
    Public dCreatedAt As Date, sContent As String, sSource As String
    Public sIRT_ID As String, sIRT_USN As String, sRP_ID As String, sRP_USN As String
    Public objRepost As objFFStatus
    Public sIMG_URL As String
End Class

Public Class objFFPM
    Public lID As Long, dCreatedAt As Date, sContent As String
    Public sSND_UID As String, sSND_USN As String, sSND_Avatar As String
    Public sRCV_UID As String, sRCV_USN As String, sRCV_Avatar As String
    Public objIRT As objFFPM
End Class

''' <summary>
''' objFFUserSimple is a Structure, so taking one from an ArrayList yields a copy; changing that
''' copy leaves the stored item unchanged.
''' </summary>
Public Structure objFFUserSimple
    Public sID As String, sName As String, sAvatar As String
End Structure

Public Enum enumBackupType
    Status
    PMInbox
    PMOutbox
    Fav
End Enum

Public Enum enumBackupExportType
    TXT
    HTML
    XML
    JSON
End Enum
#End Region
