<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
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
        Me.imgIcon = New System.Windows.Forms.PictureBox()
        Me.lblAppInfo = New System.Windows.Forms.Label()
        Me.lblCaption1 = New System.Windows.Forms.Label()
        Me.lblCaption2 = New System.Windows.Forms.Label()
        Me.imgAuthorFanfou = New System.Windows.Forms.PictureBox()
        Me.lnkAuthorFanfou = New System.Windows.Forms.LinkLabel()
        Me.lnkHomepage = New System.Windows.Forms.LinkLabel()
        CType(Me.imgIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgAuthorFanfou, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'imgIcon
        '
        Me.imgIcon.BackColor = System.Drawing.Color.Transparent
        Me.imgIcon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgIcon.Location = New System.Drawing.Point(18, 18)
        Me.imgIcon.Name = "imgIcon"
        Me.imgIcon.Size = New System.Drawing.Size(96, 96)
        Me.imgIcon.TabIndex = 0
        Me.imgIcon.TabStop = False
        '
        'lblAppInfo
        '
        Me.lblAppInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblAppInfo.Font = New System.Drawing.Font("SimSun", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblAppInfo.Location = New System.Drawing.Point(126, 21)
        Me.lblAppInfo.Name = "lblAppInfo"
        Me.lblAppInfo.Size = New System.Drawing.Size(330, 24)
        Me.lblAppInfo.TabIndex = 1
        Me.lblAppInfo.Text = "lblAppInfo"
        Me.lblAppInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCaption1
        '
        Me.lblCaption1.AutoSize = True
        Me.lblCaption1.BackColor = System.Drawing.Color.Transparent
        Me.lblCaption1.Location = New System.Drawing.Point(130, 57)
        Me.lblCaption1.Name = "lblCaption1"
        Me.lblCaption1.Size = New System.Drawing.Size(287, 12)
        Me.lblCaption1.TabIndex = 2
        Me.lblCaption1.Text = "饭盒是一款Windows下的饭否网用户数据管理工具集，"
        '
        'lblCaption2
        '
        Me.lblCaption2.AutoSize = True
        Me.lblCaption2.BackColor = System.Drawing.Color.Transparent
        Me.lblCaption2.Location = New System.Drawing.Point(130, 75)
        Me.lblCaption2.Name = "lblCaption2"
        Me.lblCaption2.Size = New System.Drawing.Size(227, 12)
        Me.lblCaption2.TabIndex = 3
        Me.lblCaption2.Text = "通过饭否API对账户的各种数据进行管理。"
        '
        'imgAuthorFanfou
        '
        Me.imgAuthorFanfou.BackColor = System.Drawing.Color.Transparent
        Me.imgAuthorFanfou.Location = New System.Drawing.Point(250, 100)
        Me.imgAuthorFanfou.Name = "imgAuthorFanfou"
        Me.imgAuthorFanfou.Size = New System.Drawing.Size(16, 16)
        Me.imgAuthorFanfou.TabIndex = 5
        Me.imgAuthorFanfou.TabStop = False
        '
        'lnkAuthorFanfou
        '
        Me.lnkAuthorFanfou.AutoSize = True
        Me.lnkAuthorFanfou.BackColor = System.Drawing.Color.Transparent
        Me.lnkAuthorFanfou.Location = New System.Drawing.Point(272, 102)
        Me.lnkAuthorFanfou.Name = "lnkAuthorFanfou"
        Me.lnkAuthorFanfou.Size = New System.Drawing.Size(125, 12)
        Me.lnkAuthorFanfou.TabIndex = 6
        Me.lnkAuthorFanfou.TabStop = True
        Me.lnkAuthorFanfou.Text = "作者：＠SampleAuthor"
        '
        'lnkHomepage
        '
        Me.lnkHomepage.AutoSize = True
        Me.lnkHomepage.BackColor = System.Drawing.Color.Transparent
        Me.lnkHomepage.Location = New System.Drawing.Point(403, 102)
        Me.lnkHomepage.Name = "lnkHomepage"
        Me.lnkHomepage.Size = New System.Drawing.Size(53, 12)
        Me.lnkHomepage.TabIndex = 11
        Me.lnkHomepage.TabStop = True
        Me.lnkHomepage.Text = "项目页面"
        '
        'frmAbout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(474, 127)
        Me.Controls.Add(Me.lnkHomepage)
        Me.Controls.Add(Me.lnkAuthorFanfou)
        Me.Controls.Add(Me.imgAuthorFanfou)
        Me.Controls.Add(Me.lblCaption2)
        Me.Controls.Add(Me.lblCaption1)
        Me.Controls.Add(Me.lblAppInfo)
        Me.Controls.Add(Me.imgIcon)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmAbout"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmAbout"
        CType(Me.imgIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgAuthorFanfou, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents imgIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lblAppInfo As System.Windows.Forms.Label
    Friend WithEvents lblCaption1 As System.Windows.Forms.Label
    Friend WithEvents lblCaption2 As System.Windows.Forms.Label
    Friend WithEvents imgAuthorFanfou As System.Windows.Forms.PictureBox
    Friend WithEvents lnkAuthorFanfou As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkHomepage As System.Windows.Forms.LinkLabel
End Class
