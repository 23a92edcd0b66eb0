<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.grpUserInfo = New System.Windows.Forms.GroupBox()
        Me.imgUser_Protected = New System.Windows.Forms.PictureBox()
        Me.lblUser_Fanli = New System.Windows.Forms.Label()
        Me.lblUser_MsgFreq = New System.Windows.Forms.Label()
        Me.lblUser_RegDate = New System.Windows.Forms.Label()
        Me.lblCaption6 = New System.Windows.Forms.Label()
        Me.lblCaption5 = New System.Windows.Forms.Label()
        Me.lblCaption4 = New System.Windows.Forms.Label()
        Me.lblUser_Status = New System.Windows.Forms.Label()
        Me.lblUser_Foer = New System.Windows.Forms.Label()
        Me.lblUser_Fo = New System.Windows.Forms.Label()
        Me.lblCaption3 = New System.Windows.Forms.Label()
        Me.lblCaption2 = New System.Windows.Forms.Label()
        Me.lblCaption1 = New System.Windows.Forms.Label()
        Me.lblUser_Name = New System.Windows.Forms.Label()
        Me.imgUser_Avatar = New System.Windows.Forms.PictureBox()
        Me.btnFunc_Backup = New System.Windows.Forms.Button()
        Me.btnFunc_DataManage = New System.Windows.Forms.Button()
        Me.btnFunc_FollowManage = New System.Windows.Forms.Button()
        Me.btnFunc_Search = New System.Windows.Forms.Button()
        Me.objToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.objStatusBar = New System.Windows.Forms.StatusStrip()
        Me.lblStatus_spring = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblAPI = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnFunc_Profile = New System.Windows.Forms.Button()
        Me.grpUserInfo.SuspendLayout()
        CType(Me.imgUser_Protected, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgUser_Avatar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.objStatusBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpUserInfo
        '
        Me.grpUserInfo.Controls.Add(Me.imgUser_Protected)
        Me.grpUserInfo.Controls.Add(Me.lblUser_Fanli)
        Me.grpUserInfo.Controls.Add(Me.lblUser_MsgFreq)
        Me.grpUserInfo.Controls.Add(Me.lblUser_RegDate)
        Me.grpUserInfo.Controls.Add(Me.lblCaption6)
        Me.grpUserInfo.Controls.Add(Me.lblCaption5)
        Me.grpUserInfo.Controls.Add(Me.lblCaption4)
        Me.grpUserInfo.Controls.Add(Me.lblUser_Status)
        Me.grpUserInfo.Controls.Add(Me.lblUser_Foer)
        Me.grpUserInfo.Controls.Add(Me.lblUser_Fo)
        Me.grpUserInfo.Controls.Add(Me.lblCaption3)
        Me.grpUserInfo.Controls.Add(Me.lblCaption2)
        Me.grpUserInfo.Controls.Add(Me.lblCaption1)
        Me.grpUserInfo.Controls.Add(Me.lblUser_Name)
        Me.grpUserInfo.Controls.Add(Me.imgUser_Avatar)
        Me.grpUserInfo.Location = New System.Drawing.Point(6, 6)
        Me.grpUserInfo.Name = "grpUserInfo"
        Me.grpUserInfo.Size = New System.Drawing.Size(494, 149)
        Me.grpUserInfo.TabIndex = 0
        Me.grpUserInfo.TabStop = False
        Me.grpUserInfo.Text = "grpUserInfo"
        '
        'imgUser_Protected
        '
        Me.imgUser_Protected.Location = New System.Drawing.Point(449, 20)
        Me.imgUser_Protected.Name = "imgUser_Protected"
        Me.imgUser_Protected.Size = New System.Drawing.Size(16, 16)
        Me.imgUser_Protected.TabIndex = 18
        Me.imgUser_Protected.TabStop = False
        '
        'lblUser_Fanli
        '
        Me.lblUser_Fanli.Location = New System.Drawing.Point(365, 78)
        Me.lblUser_Fanli.Name = "lblUser_Fanli"
        Me.lblUser_Fanli.Size = New System.Drawing.Size(100, 16)
        Me.lblUser_Fanli.TabIndex = 17
        Me.lblUser_Fanli.Text = "123.45"
        Me.lblUser_Fanli.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUser_MsgFreq
        '
        Me.lblUser_MsgFreq.Location = New System.Drawing.Point(365, 62)
        Me.lblUser_MsgFreq.Name = "lblUser_MsgFreq"
        Me.lblUser_MsgFreq.Size = New System.Drawing.Size(100, 16)
        Me.lblUser_MsgFreq.TabIndex = 16
        Me.lblUser_MsgFreq.Text = "9999条/天"
        Me.lblUser_MsgFreq.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUser_RegDate
        '
        Me.lblUser_RegDate.Location = New System.Drawing.Point(365, 46)
        Me.lblUser_RegDate.Name = "lblUser_RegDate"
        Me.lblUser_RegDate.Size = New System.Drawing.Size(123, 16)
        Me.lblUser_RegDate.TabIndex = 15
        Me.lblUser_RegDate.Text = "1970/01/01"
        Me.lblUser_RegDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCaption6
        '
        Me.lblCaption6.Location = New System.Drawing.Point(298, 78)
        Me.lblCaption6.Name = "lblCaption6"
        Me.lblCaption6.Size = New System.Drawing.Size(61, 16)
        Me.lblCaption6.TabIndex = 14
        Me.lblCaption6.Text = "饭粒"
        Me.lblCaption6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCaption5
        '
        Me.lblCaption5.Location = New System.Drawing.Point(298, 62)
        Me.lblCaption5.Name = "lblCaption5"
        Me.lblCaption5.Size = New System.Drawing.Size(61, 16)
        Me.lblCaption5.TabIndex = 13
        Me.lblCaption5.Text = "消息频率"
        Me.lblCaption5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCaption4
        '
        Me.lblCaption4.Location = New System.Drawing.Point(298, 46)
        Me.lblCaption4.Name = "lblCaption4"
        Me.lblCaption4.Size = New System.Drawing.Size(61, 16)
        Me.lblCaption4.TabIndex = 12
        Me.lblCaption4.Text = "注册时间"
        Me.lblCaption4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUser_Status
        '
        Me.lblUser_Status.Location = New System.Drawing.Point(202, 78)
        Me.lblUser_Status.Name = "lblUser_Status"
        Me.lblUser_Status.Size = New System.Drawing.Size(61, 16)
        Me.lblUser_Status.TabIndex = 11
        Me.lblUser_Status.Text = "000000"
        Me.lblUser_Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUser_Foer
        '
        Me.lblUser_Foer.Location = New System.Drawing.Point(202, 62)
        Me.lblUser_Foer.Name = "lblUser_Foer"
        Me.lblUser_Foer.Size = New System.Drawing.Size(61, 16)
        Me.lblUser_Foer.TabIndex = 10
        Me.lblUser_Foer.Text = "000000"
        Me.lblUser_Foer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUser_Fo
        '
        Me.lblUser_Fo.Location = New System.Drawing.Point(202, 46)
        Me.lblUser_Fo.Name = "lblUser_Fo"
        Me.lblUser_Fo.Size = New System.Drawing.Size(61, 16)
        Me.lblUser_Fo.TabIndex = 9
        Me.lblUser_Fo.Text = "000000"
        Me.lblUser_Fo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCaption3
        '
        Me.lblCaption3.Location = New System.Drawing.Point(135, 78)
        Me.lblCaption3.Name = "lblCaption3"
        Me.lblCaption3.Size = New System.Drawing.Size(61, 16)
        Me.lblCaption3.TabIndex = 8
        Me.lblCaption3.Text = "消息数"
        Me.lblCaption3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCaption2
        '
        Me.lblCaption2.Location = New System.Drawing.Point(135, 62)
        Me.lblCaption2.Name = "lblCaption2"
        Me.lblCaption2.Size = New System.Drawing.Size(61, 16)
        Me.lblCaption2.TabIndex = 7
        Me.lblCaption2.Text = "关注者"
        Me.lblCaption2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCaption1
        '
        Me.lblCaption1.Location = New System.Drawing.Point(135, 46)
        Me.lblCaption1.Name = "lblCaption1"
        Me.lblCaption1.Size = New System.Drawing.Size(61, 16)
        Me.lblCaption1.TabIndex = 6
        Me.lblCaption1.Text = "　关注"
        Me.lblCaption1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUser_Name
        '
        Me.lblUser_Name.AutoSize = True
        Me.lblUser_Name.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblUser_Name.Location = New System.Drawing.Point(134, 20)
        Me.lblUser_Name.Name = "lblUser_Name"
        Me.lblUser_Name.Size = New System.Drawing.Size(103, 14)
        Me.lblUser_Name.TabIndex = 6
        Me.lblUser_Name.Text = "lblUser_Name"
        '
        'imgUser_Avatar
        '
        Me.imgUser_Avatar.Location = New System.Drawing.Point(20, 20)
        Me.imgUser_Avatar.Name = "imgUser_Avatar"
        Me.imgUser_Avatar.Size = New System.Drawing.Size(96, 96)
        Me.imgUser_Avatar.TabIndex = 6
        Me.imgUser_Avatar.TabStop = False
        '
        'btnFunc_Backup
        '
        Me.btnFunc_Backup.Location = New System.Drawing.Point(6, 161)
        Me.btnFunc_Backup.Name = "btnFunc_Backup"
        Me.btnFunc_Backup.Size = New System.Drawing.Size(100, 32)
        Me.btnFunc_Backup.TabIndex = 1
        Me.btnFunc_Backup.Text = "btnFunc_Backup"
        Me.btnFunc_Backup.UseVisualStyleBackColor = True
        '
        'btnFunc_DataManage
        '
        Me.btnFunc_DataManage.Location = New System.Drawing.Point(112, 161)
        Me.btnFunc_DataManage.Name = "btnFunc_DataManage"
        Me.btnFunc_DataManage.Size = New System.Drawing.Size(100, 32)
        Me.btnFunc_DataManage.TabIndex = 2
        Me.btnFunc_DataManage.Text = "btnFunc_DataManage"
        Me.btnFunc_DataManage.UseVisualStyleBackColor = True
        '
        'btnFunc_FollowManage
        '
        Me.btnFunc_FollowManage.Location = New System.Drawing.Point(218, 161)
        Me.btnFunc_FollowManage.Name = "btnFunc_FollowManage"
        Me.btnFunc_FollowManage.Size = New System.Drawing.Size(100, 32)
        Me.btnFunc_FollowManage.TabIndex = 3
        Me.btnFunc_FollowManage.Text = "btnFunc_FollowManage"
        Me.btnFunc_FollowManage.UseVisualStyleBackColor = True
        '
        'btnFunc_Search
        '
        Me.btnFunc_Search.Location = New System.Drawing.Point(324, 161)
        Me.btnFunc_Search.Name = "btnFunc_Search"
        Me.btnFunc_Search.Size = New System.Drawing.Size(100, 32)
        Me.btnFunc_Search.TabIndex = 4
        Me.btnFunc_Search.Text = "btnFunc_Search"
        Me.btnFunc_Search.UseVisualStyleBackColor = True
        '
        'objStatusBar
        '
        Me.objStatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus_spring, Me.lblAPI})
        Me.objStatusBar.Location = New System.Drawing.Point(0, 203)
        Me.objStatusBar.Name = "objStatusBar"
        Me.objStatusBar.Size = New System.Drawing.Size(506, 22)
        Me.objStatusBar.SizingGrip = False
        Me.objStatusBar.TabIndex = 6
        '
        'lblStatus_spring
        '
        Me.lblStatus_spring.Name = "lblStatus_spring"
        Me.lblStatus_spring.Size = New System.Drawing.Size(433, 17)
        Me.lblStatus_spring.Spring = True
        Me.lblStatus_spring.Text = "lblStatus_spring"
        '
        'lblAPI
        '
        Me.lblAPI.Name = "lblAPI"
        Me.lblAPI.Size = New System.Drawing.Size(58, 17)
        Me.lblAPI.Text = "API [0/0]"
        '
        'btnFunc_Profile
        '
        Me.btnFunc_Profile.Location = New System.Drawing.Point(430, 161)
        Me.btnFunc_Profile.Name = "btnFunc_Profile"
        Me.btnFunc_Profile.Size = New System.Drawing.Size(70, 32)
        Me.btnFunc_Profile.TabIndex = 7
        Me.btnFunc_Profile.Text = "btnFunc_Profile"
        Me.btnFunc_Profile.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(506, 225)
        Me.Controls.Add(Me.btnFunc_Profile)
        Me.Controls.Add(Me.objStatusBar)
        Me.Controls.Add(Me.btnFunc_Search)
        Me.Controls.Add(Me.btnFunc_FollowManage)
        Me.Controls.Add(Me.btnFunc_DataManage)
        Me.Controls.Add(Me.btnFunc_Backup)
        Me.Controls.Add(Me.grpUserInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmMain"
        Me.grpUserInfo.ResumeLayout(False)
        Me.grpUserInfo.PerformLayout()
        CType(Me.imgUser_Protected, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgUser_Avatar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.objStatusBar.ResumeLayout(False)
        Me.objStatusBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpUserInfo As System.Windows.Forms.GroupBox
    Friend WithEvents btnFunc_Backup As System.Windows.Forms.Button
    Friend WithEvents btnFunc_DataManage As System.Windows.Forms.Button
    Friend WithEvents btnFunc_FollowManage As System.Windows.Forms.Button
    Friend WithEvents btnFunc_Search As System.Windows.Forms.Button
    Friend WithEvents imgUser_Avatar As System.Windows.Forms.PictureBox
    Friend WithEvents lblUser_Name As System.Windows.Forms.Label
    Friend WithEvents lblCaption3 As System.Windows.Forms.Label
    Friend WithEvents lblCaption2 As System.Windows.Forms.Label
    Friend WithEvents lblCaption1 As System.Windows.Forms.Label
    Friend WithEvents lblUser_Status As System.Windows.Forms.Label
    Friend WithEvents lblUser_Foer As System.Windows.Forms.Label
    Friend WithEvents lblUser_Fo As System.Windows.Forms.Label
    Friend WithEvents lblUser_Fanli As System.Windows.Forms.Label
    Friend WithEvents lblUser_MsgFreq As System.Windows.Forms.Label
    Friend WithEvents lblUser_RegDate As System.Windows.Forms.Label
    Friend WithEvents lblCaption6 As System.Windows.Forms.Label
    Friend WithEvents lblCaption5 As System.Windows.Forms.Label
    Friend WithEvents lblCaption4 As System.Windows.Forms.Label
    Friend WithEvents imgUser_Protected As System.Windows.Forms.PictureBox
    Friend WithEvents objToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents objStatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents lblAPI As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblStatus_spring As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnFunc_Profile As System.Windows.Forms.Button
End Class
