''' <summary>
''' Runs the login form: the button checks that both boxes are filled, then hands their text to a
''' BackgroundWorker, which stores the custom or default API key and secret in shared fields,
''' performs the xAuth login and then verifies credentials. The worker touches the UI only through
''' doChangeStatusText, doSwitchControlEnable and doDisposeMe, and each of these re-invokes itself
''' on the UI thread when called from another thread. Control toggling is paired: the worker
''' disables input once and, on any failure, toggles it back. On success RunWorkerCompleted shows
''' the main form and disposes this one.
''' </summary>
Public Class frmLogin
    
    ''' <summary>
    ''' Original Left of lblStatus, recorded at load so the label can return there after the loading
    ''' indicator shifts it right.
    ''' </summary>
    Private ilblStatusInitLeft As Integer
    ''' <summary>
    ''' These delegates match the helper subs' signatures so each helper can pass itself to
    ''' Me.Invoke.
    ''' </summary>
    Public Delegate Sub odl_ChangeStatusText(ByVal s As String, ByVal b As Boolean)
    Public Delegate Sub odl_SwitchControlEnable()
    Public Delegate Sub odl_DisposeMe()
    '——窗口初始化
    Private Sub frmLogin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call doInitializeForm()
    End Sub

    '——窗口填充背景
    Private Sub frmLogin_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Call doSYS_DrawWndBG(Me, e)
    End Sub

    '——登录按钮事件
    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        '空字段检测
        If doCheckEmptyField() = True Then
            ' The button is only disabled once DoWork reaches doSwitchControlEnable, so a second
            ' click while the worker is busy is ignored. The boxes are read here, on the UI thread.
            If Not bw_Login.IsBusy Then bw_Login.RunWorkerAsync(New String() {txtLogin_Usr.Text, txtLogin_Pwd.Text, txtCustomAPI_Key.Text, txtCustomAPI_Sec.Text})
        Else
            Call doChangeStatusText("请输入完整的登录信息！", False)
        End If
    End Sub

    '——用户名文本框免鼠标点选
    Private Sub txtLogin_Usr_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLogin_Usr.GotFocus
        txtLogin_Usr.SelectAll()
    End Sub

    '——密码文本框免鼠标点选
    Private Sub txtLogin_Pwd_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLogin_Pwd.GotFocus
        txtLogin_Pwd.SelectAll()
    End Sub

#Region "Sub - 窗口初始化"
    '窗口初始化
    Private Sub doInitializeForm()
        '窗体初始化
        With Me
            '窗口标题栏最大最小化菜单
            .MaximizeBox = False

            '窗口图标
            .Icon = My.Resources.ico32

            '窗口标题
            .Text = doSYS_GenerateWndTitle("登录")

            '将说明文字居中
            Call doSYS_CenterObj_H(Me, lblCaption1, True)
        End With

        '生成指示图标
        With imgLoading
            ' The indicator sits where the label starts and stays hidden until a status call asks
            ' for it.
            .Image = My.Resources.anm_loading
            .Left = lblStatus.Left
            .Visible = False
        End With

        '保留相关控件初始位置
        ilblStatusInitLeft = lblStatus.Left

        '初始化状态栏
        lblStatus.Text = "就绪"

        '改变所有控件的背景色为透明
        Call doSYS_MakeAllControls_Transparent(Me)
    End Sub
#End Region

#Region "Sub - 后台线程"
    '后台工作：检查登录合法性
    Private Sub bw_Login_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bw_Login.DoWork
        '从窗体中获取自定义API信息
        Dim sInput() As String = e.Argument
        ' Either box being filled is enough to use the custom pair, and both are lowercased. For
        ' example, key "ABC" with an empty secret stores "abc" and "".
        If (Not String.IsNullOrEmpty(sInput(2)) Or Not String.IsNullOrEmpty(sInput(3))) Then
            '用户填写了自定义API，确认写入
            sOA_SKey = LCase(sInput(2))
            sOA_SSec = LCase(sInput(3))
        Else
            '用户使用默认信息
            sOA_SKey = "YOUR_CONSUMER_KEY"
            sOA_SSec = "YOUR_CONSUMER_SECRET"
        End If


        '切换提示信息
        Call doChangeStatusText("正在登录...", True)
        '禁用控件
        Call doSwitchControlEnable()

        'xAuth登录，获得accessToken/accessSecret
        Dim oReturn As objReturn
        ' Index 0 is the username and index 1 is the password, in the order btnLogin_Click builds
        ' the array.
        oReturn = doAPI_XAuth(sInput(0), sInput(1))
        '处理WebClient返回
        Select Case oReturn.iCode
            ' 1 is success, 0 is an error reported by the server, and -1 is a timeout. Any other
            ' code is treated as an unknown error.
            Case 1
                '登录成功
                '显示状态信息
                Call doChangeStatusText("加载用户信息...", True)

                '加载用户信息
                Dim oReturn_User As objReturn
                oReturn_User = doAPI_VerifyCredentials()

                '处理用户信息接口的返回信息
                Select Case oReturn_User.iCode
                    Case 1
                        '显示状态信息
                        Call doChangeStatusText("登录成功！", False)
                        '循环退出
                        e.Result = True
                        ' Leaving here skips the failure tail, so the inputs stay disabled while
                        ' RunWorkerCompleted closes the form.
                        Exit Sub
                    ' A failed user-info call drops out of the Select and reaches the shared
                    ' failure tail below.
                    Case Else
                        MsgBox("加载用户信息失败，请稍后再次尝试登录。", vbExclamation, "错误")
                End Select

            Case 0
                '返回错误信息
                If LCase(oReturn.sText).Contains("invalid") And LCase(oReturn.sText).Contains("consumer") Then
                    '自定义API信息有误
                    MsgBox("登录失败，输入的自定义API信息有误，请检查后再试", vbExclamation, "错误")
                Else
                    '普通错误信息
                    MsgBox("登录失败：" & oReturn.sText, vbExclamation, "错误")
                End If

            Case -1
                '请求超时
                MsgBox("与服务器连接超时，请稍后再试。", vbExclamation, "提示")

            Case Else
                '未知错误
                MsgBox("登录过程中发生错误：" & oReturn.sText, vbExclamation, "错误")
        End Select

        'oReturn.iCode不为1时才执行本代码
        e.Result = False
        '显示状态信息
        Call doChangeStatusText("登录失败", False)
        '重新打开控件
        Call doSwitchControlEnable()
    End Sub
#End Region

#Region "Sub - 后台线程完成"
    '后台完成：操作收尾
    Private Sub bw_Login_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bw_Login.RunWorkerCompleted
        '把结果传出到非后台线程
        Dim bLoggedIn As Boolean = e.Result
        '是否成功登录
        If bLoggedIn = True Then
            '退出
            Call doDisposeMe()
        End If
    End Sub
#End Region

#Region "Sub - 状态信息改变"
    '更改状态提示文字
    Private Sub doChangeStatusText(ByVal sText As String, ByVal bShowIndicator As Boolean)
        ' When called from the worker, Invoke runs this same sub on the UI thread and blocks until
        ' it finishes.
        If lblStatus.InvokeRequired = True Then
            Dim d As New odl_ChangeStatusText(AddressOf doChangeStatusText)
            Me.Invoke(d, New Object() {sText, bShowIndicator})
        Else
            lblStatus.Text = sText

            '显示进度指示器
            If bShowIndicator = True Then
                '开启指示器
                If imgLoading.Visible = False Then
                    ' The shift happens only when the indicator first appears, so repeated calls
                    ' with True don't push the label further. For example, with the indicator at
                    ' Left 10 and Width 16, the label moves to 28.
                    imgLoading.Visible = True
                    '移动状态信息到指示器右侧
                    lblStatus.Left = imgLoading.Left + imgLoading.Width + 2
                End If
            Else
                '关闭指示器
                imgLoading.Visible = False
                '移动状态信息回原始位置
                lblStatus.Left = ilblStatusInitLeft
            End If
        End If
    End Sub
#End Region

#Region "Sub - 切换输入控件状态"
    '切换输入控件是否启用
    Private Sub doSwitchControlEnable()
        If txtLogin_Usr.InvokeRequired = True Then
            Dim d As New odl_SwitchControlEnable(AddressOf doSwitchControlEnable)
            Me.Invoke(d)
        Else
            ' This is a toggle, not a set. The first call from DoWork disables input, and the
            ' failure path calls it again to re-enable it. The password box and button follow the
            ' username box.
            txtLogin_Usr.Enabled = Not (txtLogin_Usr.Enabled)
            txtLogin_Pwd.Enabled = txtLogin_Usr.Enabled
            btnLogin.Enabled = txtLogin_Usr.Enabled
        End If
    End Sub
#End Region

#Region "Sub - 关闭窗体"
    '切换至饭否客户端
    Private Sub doDisposeMe()
        ' The form is disposed on the thread that owns it.
        If Me.InvokeRequired = True Then
            Dim d As New odl_DisposeMe(AddressOf doDisposeMe)
            Me.Invoke(d)
        Else
            '显示主窗体
            frmMain.Show()
            '销毁登录窗体
            Me.Dispose()
        End If
    End Sub
#End Region

#Region "Func - 必填项检测"
    '检测是否有必填项为空
    Private Function doCheckEmptyField() As Boolean
        '步骤1，检测登录用户名是否为空
        If String.IsNullOrEmpty(txtLogin_Usr.Text) = True Then
            ' Only empty text fails here, so a whitespace-only username passes.
            Return False
        End If
        '步骤2，检测登录密码是否为空
        If String.IsNullOrEmpty(txtLogin_Pwd.Text) = True Then
            Return False
        End If

        Return True
    End Function
#End Region

End Class
