''' <summary>
''' About window. On load it sets the title, the icons, the author link text and a version label
''' built from the shared application name and version strings. A shared routine draws its
''' background on each repaint. Two link handlers open web pages in the default browser. Two other
''' handlers pass a currency name and an address to one helper, which puts the address on the
''' clipboard and confirms with a message box.
''' </summary>
Public Class frmAbout

#Region "方法"

    ''' <summary>
    ''' 窗体重绘事件
    ''' </summary>
    Private Sub frmAbout_Paint(ByVal sender As Object, _
                   ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        ' Runs whenever the window is repainted, so the shared background is drawn again after the
        ' window has been covered or invalidated.
        doSYS_DrawWndBG(Me, e)

    End Sub

    ''' <summary>
    ''' 窗体加载事件
    ''' </summary>
    Private Sub frmAbout_Load(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles MyBase.Load

        doInitializeForm()

    End Sub

    ''' <summary>
    ''' 点击超链接转到作者私信页面
    ''' </summary>
    Private Sub lnkAuthorFanfou_LinkClicked(ByVal sender As System.Object, _
                                            ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAuthorFanfou.LinkClicked

        ' The URL goes to the shell, which opens it in the default browser.
        System.Diagnostics.Process.Start("http://fanfou.com/privatemsg.create/sampleauthor")

    End Sub

    ''' <summary>
    ''' 点击超链接转到官方主页
    ''' </summary>
    Private Sub lnkHomepage_LinkClicked(ByVal sender As System.Object, _
                                        ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkHomepage.LinkClicked

        System.Diagnostics.Process.Start("http://www.project-site.example/blog/fanhe")

    End Sub

    ''' <summary>
    ''' 点击超链接复制BTC地址
    ''' </summary>
    Private Sub lnkBTC_LinkClicked(ByVal sender As System.Object, _
                                   ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

        doCopyCurrencyAddress("BTC", "BTC_ADDRESS_PLACEHOLDER")

    End Sub

    ''' <summary>
    ''' 点击超链接复制LTC地址
    ''' </summary>
    Private Sub lnkLTC_LinkClicked(ByVal sender As System.Object, _
                                   ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

        doCopyCurrencyAddress("LTC", "LTC_ADDRESS_PLACEHOLDER")

    End Sub

    ''' <summary>
    ''' 初始化窗体
    ''' </summary>
    Private Sub doInitializeForm()

        With Me
            .Text = "关于"
            .Icon = My.Resources.ico32
        End With

        imgIcon.Image = My.Resources.ico_96
        ' The label joins the name, " ver " and the version; for example, name "X" and version
        ' "1.0" give "X ver 1.0".
        lblAppInfo.Text = sSYS_AppName & " ver " & sSYS_AppVer

        imgAuthorFanfou.Image = My.Resources.fanfou_16
        lnkAuthorFanfou.Text = "作者：＠SampleAuthor"

    End Sub

    ''' <summary>
    ''' 将作者的货币地址复制到剪贴板
    ''' </summary>
    ''' <param name="sCurrency">货币名称</param>
    ''' <param name="sAddress">地址</param>
    Private Sub doCopyCurrencyAddress(ByVal sCurrency As String, ByVal sAddress As String)

        ' Clearing first removes any other formats still on the clipboard, so only the address
        ' text remains.
        Clipboard.Clear()
        Clipboard.SetText(sAddress)
        MsgBox("已将作者的" & sCurrency & "地址复制到剪贴板。", MsgBoxStyle.Information, "提示")

    End Sub

#End Region

End Class
