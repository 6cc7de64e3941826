<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTestReg
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtSoftCode As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnSoftCode As System.Windows.Forms.Button
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents btnURL As System.Windows.Forms.Button
    Friend WithEvents rbtConneced As System.Windows.Forms.RadioButton
    Friend WithEvents txtCompany As System.Windows.Forms.TextBox
    Friend WithEvents rbtUnConnect As System.Windows.Forms.RadioButton
    Friend WithEvents btnReg As System.Windows.Forms.Button
    Friend WithEvents btnLic As System.Windows.Forms.Button
    Friend WithEvents labOnLine As System.Windows.Forms.Label
    Friend WithEvents pnlStep2_LD As System.Windows.Forms.Panel
    Friend WithEvents pnlStep2 As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents labOffLine As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.txtCompany = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnReg = New System.Windows.Forms.Button
        Me.labOnLine = New System.Windows.Forms.Label
        Me.rbtConneced = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.btnSoftCode = New System.Windows.Forms.Button
        Me.txtSoftCode = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtURL = New System.Windows.Forms.TextBox
        Me.btnURL = New System.Windows.Forms.Button
        Me.btnLic = New System.Windows.Forms.Button
        Me.labOffLine = New System.Windows.Forms.Label
        Me.rbtUnConnect = New System.Windows.Forms.RadioButton
        Me.pnlStep2 = New System.Windows.Forms.Panel
        Me.pnlStep2_LD = New System.Windows.Forms.Panel
        Me.Label9 = New System.Windows.Forms.Label
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.pnlStep2.SuspendLayout()
        Me.pnlStep2_LD.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(9, 153)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(304, 15)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "第三步：登记授权文件。登记您下载的授权文件。"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(4, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(327, 32)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "第二步：通过网上注册，并下载软件授权文件。请在接入互联网的电脑中登录下面的网址，按提示进行操作；"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtCompany)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.btnReg)
        Me.GroupBox3.Controls.Add(Me.labOnLine)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 40)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(344, 144)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        '
        'txtCompany
        '
        Me.txtCompany.Location = New System.Drawing.Point(72, 74)
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.Size = New System.Drawing.Size(259, 21)
        Me.txtCompany.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 74)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 21)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "核算单位："
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(9, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(327, 40)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "    如果您的电脑已接入互联网，输入您的核算单位名称（将出现在您打印的凭证和账簿中），点击""获取试用授权""按钮即可完成试用注册。"
        '
        'btnReg
        '
        Me.btnReg.Location = New System.Drawing.Point(192, 106)
        Me.btnReg.Name = "btnReg"
        Me.btnReg.Size = New System.Drawing.Size(139, 24)
        Me.btnReg.TabIndex = 2
        Me.btnReg.Text = "获取试用授权"
        '
        'labOnLine
        '
        Me.labOnLine.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.labOnLine.ForeColor = System.Drawing.Color.Red
        Me.labOnLine.Location = New System.Drawing.Point(8, 111)
        Me.labOnLine.Name = "labOnLine"
        Me.labOnLine.Size = New System.Drawing.Size(168, 21)
        Me.labOnLine.TabIndex = 2
        Me.labOnLine.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rbtConneced
        '
        Me.rbtConneced.Checked = True
        Me.rbtConneced.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.rbtConneced.Location = New System.Drawing.Point(16, 36)
        Me.rbtConneced.Name = "rbtConneced"
        Me.rbtConneced.Size = New System.Drawing.Size(146, 24)
        Me.rbtConneced.TabIndex = 0
        Me.rbtConneced.TabStop = True
        Me.rbtConneced.Text = "我的电脑已接入互联网"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(288, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "    请根据您的网络情况，选择合适的注册方式。"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.pnlStep2_LD)
        Me.GroupBox4.Controls.Add(Me.pnlStep2)
        Me.GroupBox4.Controls.Add(Me.btnSoftCode)
        Me.GroupBox4.Controls.Add(Me.txtSoftCode)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.btnLic)
        Me.GroupBox4.Controls.Add(Me.labOffLine)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 196)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(344, 212)
        Me.GroupBox4.TabIndex = 10
        Me.GroupBox4.TabStop = False
        '
        'btnSoftCode
        '
        Me.btnSoftCode.Location = New System.Drawing.Point(275, 48)
        Me.btnSoftCode.Name = "btnSoftCode"
        Me.btnSoftCode.Size = New System.Drawing.Size(56, 21)
        Me.btnSoftCode.TabIndex = 5
        Me.btnSoftCode.Text = "复制(&C)"
        Me.btnSoftCode.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtSoftCode
        '
        Me.txtSoftCode.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtSoftCode.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSoftCode.Location = New System.Drawing.Point(112, 48)
        Me.txtSoftCode.Name = "txtSoftCode"
        Me.txtSoftCode.ReadOnly = True
        Me.txtSoftCode.Size = New System.Drawing.Size(164, 21)
        Me.txtSoftCode.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(9, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(103, 21)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "    软件特征码："
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(9, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(327, 16)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "第一步：记录您的软件特征码；"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(3, 50)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(103, 21)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "  网上注册地址："
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtURL
        '
        Me.txtURL.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtURL.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtURL.Location = New System.Drawing.Point(107, 50)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.ReadOnly = True
        Me.txtURL.Size = New System.Drawing.Size(164, 21)
        Me.txtURL.TabIndex = 6
        Me.txtURL.Text = "http://register.example/softreg"
        '
        'btnURL
        '
        Me.btnURL.Location = New System.Drawing.Point(270, 50)
        Me.btnURL.Name = "btnURL"
        Me.btnURL.Size = New System.Drawing.Size(56, 21)
        Me.btnURL.TabIndex = 7
        Me.btnURL.Text = "复制(&C)"
        Me.btnURL.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnLic
        '
        Me.btnLic.Location = New System.Drawing.Point(192, 174)
        Me.btnLic.Name = "btnLic"
        Me.btnLic.Size = New System.Drawing.Size(139, 24)
        Me.btnLic.TabIndex = 8
        Me.btnLic.Text = "登记授权文件"
        '
        'labOffLine
        '
        Me.labOffLine.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.labOffLine.ForeColor = System.Drawing.Color.Red
        Me.labOffLine.Location = New System.Drawing.Point(8, 178)
        Me.labOffLine.Name = "labOffLine"
        Me.labOffLine.Size = New System.Drawing.Size(168, 21)
        Me.labOffLine.TabIndex = 2
        Me.labOffLine.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rbtUnConnect
        '
        Me.rbtUnConnect.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.rbtUnConnect.Location = New System.Drawing.Point(16, 192)
        Me.rbtUnConnect.Name = "rbtUnConnect"
        Me.rbtUnConnect.Size = New System.Drawing.Size(146, 24)
        Me.rbtUnConnect.TabIndex = 0
        Me.rbtUnConnect.Text = "我的电脑未接入互联网"
        '
        'pnlStep2
        '
        Me.pnlStep2.Controls.Add(Me.Label3)
        Me.pnlStep2.Controls.Add(Me.btnURL)
        Me.pnlStep2.Controls.Add(Me.txtURL)
        Me.pnlStep2.Controls.Add(Me.Label8)
        Me.pnlStep2.Location = New System.Drawing.Point(5, 75)
        Me.pnlStep2.Name = "pnlStep2"
        Me.pnlStep2.Size = New System.Drawing.Size(335, 74)
        Me.pnlStep2.TabIndex = 11
        '
        'pnlStep2_LD
        '
        Me.pnlStep2_LD.Controls.Add(Me.Label9)
        Me.pnlStep2_LD.Location = New System.Drawing.Point(5, 75)
        Me.pnlStep2_LD.Name = "pnlStep2_LD"
        Me.pnlStep2_LD.Size = New System.Drawing.Size(335, 74)
        Me.pnlStep2_LD.TabIndex = 11
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(4, 10)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(327, 32)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "第二步：提供您的软件特征码给软件经销商，并向其索取授权文件。"
        '
        'frmTestReg
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(360, 416)
        Me.Controls.Add(Me.rbtUnConnect)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.rbtConneced)
        Me.Controls.Add(Me.GroupBox3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTestReg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "软件试用注册"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.pnlStep2.ResumeLayout(False)
        Me.pnlStep2.PerformLayout()
        Me.pnlStep2_LD.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
