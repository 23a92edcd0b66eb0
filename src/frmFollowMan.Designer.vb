<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFollowMan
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
        Me.txtPage = New System.Windows.Forms.NumericUpDown()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.lstData = New System.Windows.Forms.ListBox()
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
        Me.lblCaption1.Text = "页码："
        Me.lblCaption1.AutoSize = True
        '
        'txtPage
        '
        Me.txtPage.Location = New System.Drawing.Point(59, 12)
        Me.txtPage.Name = "txtPage"
        Me.txtPage.Size = New System.Drawing.Size(60, 21)
        Me.txtPage.TabIndex = 1
        Me.txtPage.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtPage.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.txtPage.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btnLoad
        '
        Me.btnLoad.Location = New System.Drawing.Point(125, 10)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(75, 23)
        Me.btnLoad.TabIndex = 2
        Me.btnLoad.Text = "btnLoad"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(393, 10)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "btnDelete"
        '
        'lstData
        '
        Me.lstData.Location = New System.Drawing.Point(12, 39)
        Me.lstData.Name = "lstData"
        Me.lstData.Size = New System.Drawing.Size(456, 232)
        Me.lstData.TabIndex = 4
        Me.lstData.FormattingEnabled = True
        '
        'objStatusBar
        '
        Me.objStatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus_spring, Me.lblAPI})
        Me.objStatusBar.SizingGrip = False
        Me.objStatusBar.Location = New System.Drawing.Point(0, 278)
        Me.objStatusBar.Name = "objStatusBar"
        Me.objStatusBar.Size = New System.Drawing.Size(480, 22)
        Me.objStatusBar.TabIndex = 5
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
        'frmFollowMan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(480, 300)
        Me.Controls.Add(Me.lblCaption1)
        Me.Controls.Add(Me.txtPage)
        Me.Controls.Add(Me.btnLoad)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.lstData)
        Me.Controls.Add(Me.objStatusBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmFollowMan"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmFollowMan"
        Me.objStatusBar.ResumeLayout(False)
        Me.objStatusBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCaption1 As System.Windows.Forms.Label
    Friend WithEvents txtPage As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents lstData As System.Windows.Forms.ListBox
    Friend WithEvents objStatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus_spring As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblAPI As System.Windows.Forms.ToolStripStatusLabel
End Class
