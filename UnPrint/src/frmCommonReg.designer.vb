<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCommonReg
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

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnSoftCode = New System.Windows.Forms.Button()
        Me.txtSoftCode = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtURL = New System.Windows.Forms.TextBox()
        Me.btnURL = New System.Windows.Forms.Button()
        Me.btnLic = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.grbStep2 = New System.Windows.Forms.GroupBox()
        Me.btnOpenURL = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.grbStep2_LD = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.grbStep2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.grbStep2_LD.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSoftCode
        '
        Me.btnSoftCode.Location = New System.Drawing.Point(270, 35)
        Me.btnSoftCode.Name = "btnSoftCode"
        Me.btnSoftCode.Size = New System.Drawing.Size(56, 21)
        Me.btnSoftCode.TabIndex = 16
        Me.btnSoftCode.Text = "复制(&C)"
        Me.btnSoftCode.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtSoftCode
        '
        Me.txtSoftCode.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtSoftCode.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSoftCode.Location = New System.Drawing.Point(107, 35)
        Me.txtSoftCode.Name = "txtSoftCode"
        Me.txtSoftCode.ReadOnly = True
        Me.txtSoftCode.Size = New System.Drawing.Size(164, 21)
        Me.txtSoftCode.TabIndex = 15
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 36)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(82, 21)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "软件特征码："
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(15, 18)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(305, 14)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "记录您的软件特征码。"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(324, 32)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "    通过网上注册，并下载软件授权文件。请在接入互联网的电脑中登录下面的网址，按提示进行操作。"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(304, 15)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "引入授权文件。引入您下载的授权文件。"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(7, 58)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 21)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "网址："
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtURL
        '
        Me.txtURL.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtURL.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtURL.Location = New System.Drawing.Point(51, 58)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.ReadOnly = True
        Me.txtURL.Size = New System.Drawing.Size(277, 21)
        Me.txtURL.TabIndex = 17
        Me.txtURL.Text = "http://vendor.example/softreg/regist.aspx"
        '
        'btnURL
        '
        Me.btnURL.Location = New System.Drawing.Point(232, 88)
        Me.btnURL.Name = "btnURL"
        Me.btnURL.Size = New System.Drawing.Size(94, 26)
        Me.btnURL.TabIndex = 18
        Me.btnURL.Text = "复制链接(&C)"
        '
        'btnLic
        '
        Me.btnLic.Location = New System.Drawing.Point(224, 40)
        Me.btnLic.Name = "btnLic"
        Me.btnLic.Size = New System.Drawing.Size(104, 26)
        Me.btnLic.TabIndex = 19
        Me.btnLic.Text = "引入授权文件"
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.Location = New System.Drawing.Point(261, 299)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(83, 26)
        Me.Button1.TabIndex = 19
        Me.Button1.Text = "关闭"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.btnSoftCode)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.txtSoftCode)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(336, 70)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "第一步"
        '
        'grbStep2
        '
        Me.grbStep2.Controls.Add(Me.Label3)
        Me.grbStep2.Controls.Add(Me.btnOpenURL)
        Me.grbStep2.Controls.Add(Me.btnURL)
        Me.grbStep2.Controls.Add(Me.txtURL)
        Me.grbStep2.Controls.Add(Me.Label8)
        Me.grbStep2.Location = New System.Drawing.Point(8, 85)
        Me.grbStep2.Name = "grbStep2"
        Me.grbStep2.Size = New System.Drawing.Size(336, 122)
        Me.grbStep2.TabIndex = 21
        Me.grbStep2.TabStop = False
        Me.grbStep2.Text = "第二步"
        '
        'btnOpenURL
        '
        Me.btnOpenURL.Location = New System.Drawing.Point(136, 88)
        Me.btnOpenURL.Name = "btnOpenURL"
        Me.btnOpenURL.Size = New System.Drawing.Size(94, 26)
        Me.btnOpenURL.TabIndex = 18
        Me.btnOpenURL.Text = "打开站点(&O)"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.btnLic)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 216)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(336, 72)
        Me.GroupBox3.TabIndex = 22
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "第三步"
        '
        'grbStep2_LD
        '
        Me.grbStep2_LD.Controls.Add(Me.Label1)
        Me.grbStep2_LD.Location = New System.Drawing.Point(350, 104)
        Me.grbStep2_LD.Name = "grbStep2_LD"
        Me.grbStep2_LD.Size = New System.Drawing.Size(336, 122)
        Me.grbStep2_LD.TabIndex = 23
        Me.grbStep2_LD.TabStop = False
        Me.grbStep2_LD.Text = "第二步"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(324, 32)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "    提供您的软件特征码给软件经销商，并向其索取授权文件。"
        '
        'frmCommonReg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(353, 334)
        Me.Controls.Add(Me.grbStep2_LD)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.grbStep2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCommonReg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "网上注册"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grbStep2.ResumeLayout(False)
        Me.grbStep2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.grbStep2_LD.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnSoftCode As System.Windows.Forms.Button
    Friend WithEvents txtSoftCode As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents btnURL As System.Windows.Forms.Button
    Friend WithEvents btnLic As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents grbStep2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnOpenURL As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents grbStep2_LD As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
