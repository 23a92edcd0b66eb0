<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogin
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblCaption1 = New System.Windows.Forms.Label()
        Me.lblCaption2 = New System.Windows.Forms.Label()
        Me.lblCaption3 = New System.Windows.Forms.Label()
        Me.txtLogin_Usr = New System.Windows.Forms.TextBox()
        Me.txtLogin_Pwd = New System.Windows.Forms.TextBox()
        Me.btnLogin = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.imgLoading = New System.Windows.Forms.PictureBox()
        Me.bw_Login = New System.ComponentModel.BackgroundWorker()
        Me.grpCustomAPI = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCustomAPI_Key = New System.Windows.Forms.TextBox()
        Me.txtCustomAPI_Sec = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        CType(Me.imgLoading, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpCustomAPI.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCaption1
        '
        Me.lblCaption1.AutoSize = True
        Me.lblCaption1.Location = New System.Drawing.Point(12, 9)
        Me.lblCaption1.Name = "lblCaption1"
        Me.lblCaption1.Size = New System.Drawing.Size(317, 12)
        Me.lblCaption1.TabIndex = 0
        Me.lblCaption1.Text = "请使用饭否的注册用户名、注册邮箱或已绑定手机进行登录"
        '
        'lblCaption2
        '
        Me.lblCaption2.AutoSize = True
        Me.lblCaption2.Location = New System.Drawing.Point(12, 38)
        Me.lblCaption2.Name = "lblCaption2"
        Me.lblCaption2.Size = New System.Drawing.Size(53, 12)
        Me.lblCaption2.TabIndex = 1
        Me.lblCaption2.Text = "登录名："
        '
        'lblCaption3
        '
        Me.lblCaption3.AutoSize = True
        Me.lblCaption3.Location = New System.Drawing.Point(12, 65)
        Me.lblCaption3.Name = "lblCaption3"
        Me.lblCaption3.Size = New System.Drawing.Size(53, 12)
        Me.lblCaption3.TabIndex = 2
        Me.lblCaption3.Text = "密　码："
        '
        'txtLogin_Usr
        '
        Me.txtLogin_Usr.Location = New System.Drawing.Point(61, 35)
        Me.txtLogin_Usr.Name = "txtLogin_Usr"
        Me.txtLogin_Usr.Size = New System.Drawing.Size(305, 21)
        Me.txtLogin_Usr.TabIndex = 3
        '
        'txtLogin_Pwd
        '
        Me.txtLogin_Pwd.Location = New System.Drawing.Point(61, 62)
        Me.txtLogin_Pwd.Name = "txtLogin_Pwd"
        Me.txtLogin_Pwd.Size = New System.Drawing.Size(305, 21)
        Me.txtLogin_Pwd.TabIndex = 4
        Me.txtLogin_Pwd.UseSystemPasswordChar = True
        '
        'btnLogin
        '
        Me.btnLogin.Location = New System.Drawing.Point(291, 89)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(75, 23)
        Me.btnLogin.TabIndex = 5
        Me.btnLogin.Text = "登录"
        Me.btnLogin.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(12, 94)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(216, 16)
        Me.lblStatus.TabIndex = 6
        Me.lblStatus.Text = "lblStatus"
        '
        'imgLoading
        '
        Me.imgLoading.Location = New System.Drawing.Point(269, 92)
        Me.imgLoading.Name = "imgLoading"
        Me.imgLoading.Size = New System.Drawing.Size(16, 16)
        Me.imgLoading.TabIndex = 7
        Me.imgLoading.TabStop = False
        '
        'grpCustomAPI
        '
        Me.grpCustomAPI.BackColor = System.Drawing.Color.Transparent
        Me.grpCustomAPI.Controls.Add(Me.Label2)
        Me.grpCustomAPI.Controls.Add(Me.txtCustomAPI_Sec)
        Me.grpCustomAPI.Controls.Add(Me.txtCustomAPI_Key)
        Me.grpCustomAPI.Controls.Add(Me.Label1)
        Me.grpCustomAPI.Location = New System.Drawing.Point(12, 118)
        Me.grpCustomAPI.Name = "grpCustomAPI"
        Me.grpCustomAPI.Size = New System.Drawing.Size(354, 84)
        Me.grpCustomAPI.TabIndex = 8
        Me.grpCustomAPI.TabStop = False
        Me.grpCustomAPI.Text = "自定义API Consumer（不知道是什么不用填写）"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(12, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Key："
        '
        'txtCustomAPI_Key
        '
        Me.txtCustomAPI_Key.Location = New System.Drawing.Point(53, 22)
        Me.txtCustomAPI_Key.Name = "txtCustomAPI_Key"
        Me.txtCustomAPI_Key.Size = New System.Drawing.Size(287, 21)
        Me.txtCustomAPI_Key.TabIndex = 1
        '
        'txtCustomAPI_Sec
        '
        Me.txtCustomAPI_Sec.Location = New System.Drawing.Point(53, 49)
        Me.txtCustomAPI_Sec.Name = "txtCustomAPI_Sec"
        Me.txtCustomAPI_Sec.Size = New System.Drawing.Size(287, 21)
        Me.txtCustomAPI_Sec.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(12, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Sec："
        '
        'frmLogin
        '
        Me.AcceptButton = Me.btnLogin
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(378, 214)
        Me.Controls.Add(Me.grpCustomAPI)
        Me.Controls.Add(Me.imgLoading)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnLogin)
        Me.Controls.Add(Me.txtLogin_Pwd)
        Me.Controls.Add(Me.txtLogin_Usr)
        Me.Controls.Add(Me.lblCaption3)
        Me.Controls.Add(Me.lblCaption2)
        Me.Controls.Add(Me.lblCaption1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmLogin"
        CType(Me.imgLoading, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCustomAPI.ResumeLayout(False)
        Me.grpCustomAPI.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCaption1 As System.Windows.Forms.Label
    Friend WithEvents lblCaption2 As System.Windows.Forms.Label
    Friend WithEvents lblCaption3 As System.Windows.Forms.Label
    Friend WithEvents txtLogin_Usr As System.Windows.Forms.TextBox
    Friend WithEvents txtLogin_Pwd As System.Windows.Forms.TextBox
    Friend WithEvents btnLogin As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents imgLoading As System.Windows.Forms.PictureBox
    Friend WithEvents bw_Login As System.ComponentModel.BackgroundWorker
    Friend WithEvents grpCustomAPI As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtCustomAPI_Sec As System.Windows.Forms.TextBox
    Friend WithEvents txtCustomAPI_Key As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
