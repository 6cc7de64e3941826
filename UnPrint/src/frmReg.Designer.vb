<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReg
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSoftCode As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmdCopy As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents labStatus As System.Windows.Forms.Label
    Friend WithEvents labUser As System.Windows.Forms.Label
    Friend WithEvents labCompany As System.Windows.Forms.Label
    Friend WithEvents labDate As System.Windows.Forms.Label
    Friend WithEvents btnCommonReg As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnTestReg As System.Windows.Forms.Button
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtSoftCode = New System.Windows.Forms.TextBox
        Me.cmdCopy = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.labDate = New System.Windows.Forms.Label
        Me.labUser = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.labStatus = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.labCompany = New System.Windows.Forms.Label
        Me.btnCommonReg = New System.Windows.Forms.Button
        Me.btnTestReg = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "软件特征码："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtSoftCode
        '
        Me.txtSoftCode.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtSoftCode.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSoftCode.Location = New System.Drawing.Point(88, 13)
        Me.txtSoftCode.Name = "txtSoftCode"
        Me.txtSoftCode.ReadOnly = True
        Me.txtSoftCode.Size = New System.Drawing.Size(153, 21)
        Me.txtSoftCode.TabIndex = 1
        '
        'cmdCopy
        '
        Me.cmdCopy.Location = New System.Drawing.Point(241, 13)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(56, 21)
        Me.cmdCopy.TabIndex = 2
        Me.cmdCopy.Text = "复制(&C)"
        Me.cmdCopy.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(205, 231)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(90, 24)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "关闭"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.labDate)
        Me.GroupBox3.Controls.Add(Me.labUser)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.labStatus)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.labCompany)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 79)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(280, 142)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "注册信息"
        '
        'labDate
        '
        Me.labDate.Location = New System.Drawing.Point(80, 71)
        Me.labDate.Name = "labDate"
        Me.labDate.Size = New System.Drawing.Size(192, 16)
        Me.labDate.TabIndex = 6
        '
        'labUser
        '
        Me.labUser.Location = New System.Drawing.Point(80, 47)
        Me.labUser.Name = "labUser"
        Me.labUser.Size = New System.Drawing.Size(192, 16)
        Me.labUser.TabIndex = 5
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 95)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(66, 16)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "核算单位："
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 71)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(66, 16)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "授权期间："
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 47)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(66, 16)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "授 权 给："
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labStatus
        '
        Me.labStatus.Location = New System.Drawing.Point(80, 24)
        Me.labStatus.Name = "labStatus"
        Me.labStatus.Size = New System.Drawing.Size(192, 16)
        Me.labStatus.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 23)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(66, 16)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "软件状态："
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labCompany
        '
        Me.labCompany.Location = New System.Drawing.Point(80, 95)
        Me.labCompany.Name = "labCompany"
        Me.labCompany.Size = New System.Drawing.Size(192, 41)
        Me.labCompany.TabIndex = 6
        '
        'btnCommonReg
        '
        Me.btnCommonReg.Location = New System.Drawing.Point(88, 231)
        Me.btnCommonReg.Name = "btnCommonReg"
        Me.btnCommonReg.Size = New System.Drawing.Size(90, 24)
        Me.btnCommonReg.TabIndex = 9
        Me.btnCommonReg.Text = "网上注册"
        '
        'btnTestReg
        '
        Me.btnTestReg.Location = New System.Drawing.Point(-22, 231)
        Me.btnTestReg.Name = "btnTestReg"
        Me.btnTestReg.Size = New System.Drawing.Size(90, 24)
        Me.btnTestReg.TabIndex = 9
        Me.btnTestReg.Text = "试用注册..."
        Me.btnTestReg.Visible = False
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label2.Location = New System.Drawing.Point(9, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(304, 27)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "说明：软件特征码是获得正式版授权许可文件的信息。"
        '
        'frmReg
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(314, 264)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnCommonReg)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.txtSoftCode)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnTestReg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "软件注册"
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
