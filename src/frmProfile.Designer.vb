<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProfile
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
        Me.components = New System.ComponentModel.Container()
        Me.lblCaption1 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblCaption2 = New System.Windows.Forms.Label()
        Me.txtLocation = New System.Windows.Forms.TextBox()
        Me.lblCaption3 = New System.Windows.Forms.Label()
        Me.txtURL = New System.Windows.Forms.TextBox()
        Me.lblCaption4 = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.objStatusBar = New System.Windows.Forms.StatusStrip()
        Me.lblStatus_spring = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblAPI = New System.Windows.Forms.ToolStripStatusLabel()
        Me.objStatusBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCaption1
        '
        Me.lblCaption1.Location = New System.Drawing.Point(12, 17)
        Me.lblCaption1.Name = "lblCaption1"
        Me.lblCaption1.Size = New System.Drawing.Size(41, 12)
        Me.lblCaption1.TabIndex = 0
        Me.lblCaption1.Text = "名字："
        Me.lblCaption1.AutoSize = True
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(71, 12)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(277, 21)
        Me.txtName.TabIndex = 1
        '
        'lblCaption2
        '
        Me.lblCaption2.Location = New System.Drawing.Point(12, 44)
        Me.lblCaption2.Name = "lblCaption2"
        Me.lblCaption2.Size = New System.Drawing.Size(41, 12)
        Me.lblCaption2.TabIndex = 2
        Me.lblCaption2.Text = "所在地："
        Me.lblCaption2.AutoSize = True
        '
        'txtLocation
        '
        Me.txtLocation.Location = New System.Drawing.Point(71, 39)
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.Size = New System.Drawing.Size(277, 21)
        Me.txtLocation.TabIndex = 3
        '
        'lblCaption3
        '
        Me.lblCaption3.Location = New System.Drawing.Point(12, 71)
        Me.lblCaption3.Name = "lblCaption3"
        Me.lblCaption3.Size = New System.Drawing.Size(41, 12)
        Me.lblCaption3.TabIndex = 4
        Me.lblCaption3.Text = "网址："
        Me.lblCaption3.AutoSize = True
        '
        'txtURL
        '
        Me.txtURL.Location = New System.Drawing.Point(71, 66)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(277, 21)
        Me.txtURL.TabIndex = 5
        '
        'lblCaption4
        '
        Me.lblCaption4.Location = New System.Drawing.Point(12, 98)
        Me.lblCaption4.Name = "lblCaption4"
        Me.lblCaption4.Size = New System.Drawing.Size(41, 12)
        Me.lblCaption4.TabIndex = 6
        Me.lblCaption4.Text = "自述："
        Me.lblCaption4.AutoSize = True
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(71, 93)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(277, 80)
        Me.txtDescription.TabIndex = 7
        Me.txtDescription.Multiline = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(273, 183)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 8
        Me.btnSave.Text = "btnSave"
        '
        'objStatusBar
        '
        Me.objStatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus_spring, Me.lblAPI})
        Me.objStatusBar.SizingGrip = False
        Me.objStatusBar.Location = New System.Drawing.Point(0, 218)
        Me.objStatusBar.Name = "objStatusBar"
        Me.objStatusBar.Size = New System.Drawing.Size(360, 22)
        Me.objStatusBar.TabIndex = 9
        Me.objStatusBar.Text = "StatusStrip1"
        '
        'lblStatus_spring
        '
        Me.lblStatus_spring.Name = "lblStatus_spring"
        Me.lblStatus_spring.Text = "lblStatus_spring"
        '
        'lblAPI
        '
        Me.lblAPI.Name = "lblAPI"
        Me.lblAPI.Text = "lblAPI"
        '
        'frmProfile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(360, 240)
        Me.Controls.Add(Me.lblCaption1)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblCaption2)
        Me.Controls.Add(Me.txtLocation)
        Me.Controls.Add(Me.lblCaption3)
        Me.Controls.Add(Me.txtURL)
        Me.Controls.Add(Me.lblCaption4)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.objStatusBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmProfile"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmProfile"
        Me.objStatusBar.ResumeLayout(False)
        Me.objStatusBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCaption1 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblCaption2 As System.Windows.Forms.Label
    Friend WithEvents txtLocation As System.Windows.Forms.TextBox
    Friend WithEvents lblCaption3 As System.Windows.Forms.Label
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents lblCaption4 As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents objStatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus_spring As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblAPI As System.Windows.Forms.ToolStripStatusLabel
End Class
