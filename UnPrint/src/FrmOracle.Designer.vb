<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmOracle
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
        Me.Butexit = New System.Windows.Forms.Button
        Me.btnEnter = New System.Windows.Forms.Button
        Me.labpw = New System.Windows.Forms.Label
        Me.txtPw = New System.Windows.Forms.TextBox
        Me.labUs = New System.Windows.Forms.Label
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.labSer = New System.Windows.Forms.Label
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.Labport = New System.Windows.Forms.Label
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.LabDBNa = New System.Windows.Forms.Label
        Me.txtDataName = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Butexit
        '
        Me.Butexit.Location = New System.Drawing.Point(183, 172)
        Me.Butexit.Name = "Butexit"
        Me.Butexit.Size = New System.Drawing.Size(74, 22)
        Me.Butexit.TabIndex = 6
        Me.Butexit.Text = "取消(&C)"
        '
        'btnEnter
        '
        Me.btnEnter.Location = New System.Drawing.Point(80, 172)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(74, 22)
        Me.btnEnter.TabIndex = 5
        Me.btnEnter.Text = "确定(&O)"
        '
        'labpw
        '
        Me.labpw.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.labpw.Location = New System.Drawing.Point(34, 136)
        Me.labpw.Name = "labpw"
        Me.labpw.Size = New System.Drawing.Size(55, 23)
        Me.labpw.TabIndex = 11
        Me.labpw.Text = "密码："
        Me.labpw.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPw
        '
        Me.txtPw.BackColor = System.Drawing.Color.White
        Me.txtPw.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.txtPw.Location = New System.Drawing.Point(91, 135)
        Me.txtPw.Name = "txtPw"
        Me.txtPw.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPw.Size = New System.Drawing.Size(166, 21)
        Me.txtPw.TabIndex = 4
        '
        'labUs
        '
        Me.labUs.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.labUs.Location = New System.Drawing.Point(32, 105)
        Me.labUs.Name = "labUs"
        Me.labUs.Size = New System.Drawing.Size(57, 23)
        Me.labUs.TabIndex = 10
        Me.labUs.Text = "用户名："
        Me.labUs.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtUser
        '
        Me.txtUser.BackColor = System.Drawing.Color.White
        Me.txtUser.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.txtUser.Location = New System.Drawing.Point(91, 104)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(166, 21)
        Me.txtUser.TabIndex = 3
        '
        'labSer
        '
        Me.labSer.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.labSer.Location = New System.Drawing.Point(10, 10)
        Me.labSer.Name = "labSer"
        Me.labSer.Size = New System.Drawing.Size(79, 23)
        Me.labSer.TabIndex = 7
        Me.labSer.Text = "服务器地址："
        Me.labSer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtServer
        '
        Me.txtServer.BackColor = System.Drawing.Color.White
        Me.txtServer.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.txtServer.Location = New System.Drawing.Point(91, 11)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(166, 21)
        Me.txtServer.TabIndex = 0
        '
        'Labport
        '
        Me.Labport.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.Labport.Location = New System.Drawing.Point(19, 43)
        Me.Labport.Name = "Labport"
        Me.Labport.Size = New System.Drawing.Size(70, 23)
        Me.Labport.TabIndex = 8
        Me.Labport.Text = "监听端口："
        Me.Labport.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPort
        '
        Me.txtPort.BackColor = System.Drawing.Color.White
        Me.txtPort.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.txtPort.Location = New System.Drawing.Point(91, 42)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(166, 21)
        Me.txtPort.TabIndex = 1
        Me.txtPort.Text = "1521"
        '
        'LabDBNa
        '
        Me.LabDBNa.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.LabDBNa.Location = New System.Drawing.Point(10, 74)
        Me.LabDBNa.Name = "LabDBNa"
        Me.LabDBNa.Size = New System.Drawing.Size(79, 23)
        Me.LabDBNa.TabIndex = 9
        Me.LabDBNa.Text = "数据库名称："
        Me.LabDBNa.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDataName
        '
        Me.txtDataName.BackColor = System.Drawing.Color.White
        Me.txtDataName.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.txtDataName.Location = New System.Drawing.Point(91, 73)
        Me.txtDataName.Name = "txtDataName"
        Me.txtDataName.Size = New System.Drawing.Size(166, 21)
        Me.txtDataName.TabIndex = 2
        '
        'FrmOracle
        '
        Me.AcceptButton = Me.btnEnter
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(274, 206)
        Me.Controls.Add(Me.labpw)
        Me.Controls.Add(Me.txtPw)
        Me.Controls.Add(Me.Butexit)
        Me.Controls.Add(Me.labUs)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.labSer)
        Me.Controls.Add(Me.txtDataName)
        Me.Controls.Add(Me.txtServer)
        Me.Controls.Add(Me.LabDBNa)
        Me.Controls.Add(Me.Labport)
        Me.Controls.Add(Me.txtPort)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmOracle"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "连接到 Oracle"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Butexit As System.Windows.Forms.Button
    Friend WithEvents btnEnter As System.Windows.Forms.Button
    Friend WithEvents labpw As System.Windows.Forms.Label
    Friend WithEvents txtPw As System.Windows.Forms.TextBox
    Friend WithEvents labUs As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents labSer As System.Windows.Forms.Label
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents Labport As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents LabDBNa As System.Windows.Forms.Label
    Friend WithEvents txtDataName As System.Windows.Forms.TextBox
End Class
