Partial Public Class FrmSQLIni
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清除组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    'Windows 窗体设计器所必需的
    Friend WithEvents Butexit As System.Windows.Forms.Button
    Friend WithEvents btnEnter As System.Windows.Forms.Button
    Friend WithEvents cbdatatype As System.Windows.Forms.ComboBox
    Friend WithEvents Labdtype As System.Windows.Forms.Label
    Friend WithEvents cbserver As System.Windows.Forms.ComboBox
    Friend WithEvents labPad As System.Windows.Forms.Label
    Friend WithEvents labUsr As System.Windows.Forms.Label
    Friend WithEvents labSr As System.Windows.Forms.Label
    Friend WithEvents Radwindows As System.Windows.Forms.RadioButton
    Friend WithEvents Radsqlserver As System.Windows.Forms.RadioButton
    Friend WithEvents txtpassword As System.Windows.Forms.TextBox
    Friend WithEvents txtuser As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它
    '不要用代码编辑器进行修改
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSQLIni))
        Me.Butexit = New System.Windows.Forms.Button
        Me.btnEnter = New System.Windows.Forms.Button
        Me.cbdatatype = New System.Windows.Forms.ComboBox
        Me.Labdtype = New System.Windows.Forms.Label
        Me.cbserver = New System.Windows.Forms.ComboBox
        Me.labPad = New System.Windows.Forms.Label
        Me.labUsr = New System.Windows.Forms.Label
        Me.labSr = New System.Windows.Forms.Label
        Me.Radwindows = New System.Windows.Forms.RadioButton
        Me.Radsqlserver = New System.Windows.Forms.RadioButton
        Me.txtpassword = New System.Windows.Forms.TextBox
        Me.txtuser = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.SuspendLayout()
        '
        'Butexit
        '
        Me.Butexit.Location = New System.Drawing.Point(179, 236)
        Me.Butexit.Name = "Butexit"
        Me.Butexit.Size = New System.Drawing.Size(73, 24)
        Me.Butexit.TabIndex = 8
        Me.Butexit.Text = "取消(&C)"
        '
        'btnEnter
        '
        Me.btnEnter.Location = New System.Drawing.Point(76, 236)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(73, 24)
        Me.btnEnter.TabIndex = 7
        Me.btnEnter.Text = "保存(&S)"
        '
        'cbdatatype
        '
        Me.cbdatatype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbdatatype.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.cbdatatype.Items.AddRange(New Object() {"Microsoft SQL Server"})
        Me.cbdatatype.Location = New System.Drawing.Point(93, 45)
        Me.cbdatatype.Name = "cbdatatype"
        Me.cbdatatype.Size = New System.Drawing.Size(159, 20)
        Me.cbdatatype.TabIndex = 2
        '
        'Labdtype
        '
        Me.Labdtype.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.Labdtype.Location = New System.Drawing.Point(13, 48)
        Me.Labdtype.Name = "Labdtype"
        Me.Labdtype.Size = New System.Drawing.Size(80, 21)
        Me.Labdtype.TabIndex = 51
        Me.Labdtype.Text = "数据库类型："
        '
        'cbserver
        '
        Me.cbserver.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.cbserver.Location = New System.Drawing.Point(93, 13)
        Me.cbserver.Name = "cbserver"
        Me.cbserver.Size = New System.Drawing.Size(159, 20)
        Me.cbserver.TabIndex = 1
        '
        'labPad
        '
        Me.labPad.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.labPad.Location = New System.Drawing.Point(13, 191)
        Me.labPad.Name = "labPad"
        Me.labPad.Size = New System.Drawing.Size(64, 23)
        Me.labPad.TabIndex = 50
        Me.labPad.Text = "密码(&P)："
        '
        'labUsr
        '
        Me.labUsr.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.labUsr.Location = New System.Drawing.Point(13, 159)
        Me.labUsr.Name = "labUsr"
        Me.labUsr.Size = New System.Drawing.Size(72, 23)
        Me.labUsr.TabIndex = 49
        Me.labUsr.Text = "用户名(&L)："
        '
        'labSr
        '
        Me.labSr.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.labSr.Location = New System.Drawing.Point(13, 16)
        Me.labSr.Name = "labSr"
        Me.labSr.Size = New System.Drawing.Size(80, 21)
        Me.labSr.TabIndex = 48
        Me.labSr.Text = "数据服务器："
        '
        'Radwindows
        '
        Me.Radwindows.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.Radwindows.Location = New System.Drawing.Point(13, 87)
        Me.Radwindows.Name = "Radwindows"
        Me.Radwindows.Size = New System.Drawing.Size(158, 24)
        Me.Radwindows.TabIndex = 3
        Me.Radwindows.Text = "Windows身份验证：(&W)"
        '
        'Radsqlserver
        '
        Me.Radsqlserver.Checked = True
        Me.Radsqlserver.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.Radsqlserver.Location = New System.Drawing.Point(13, 119)
        Me.Radsqlserver.Name = "Radsqlserver"
        Me.Radsqlserver.Size = New System.Drawing.Size(174, 24)
        Me.Radsqlserver.TabIndex = 4
        Me.Radsqlserver.TabStop = True
        Me.Radsqlserver.Text = "SQL Server身份验证：(&Q)"
        '
        'txtpassword
        '
        Me.txtpassword.BackColor = System.Drawing.Color.White
        Me.txtpassword.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.txtpassword.Location = New System.Drawing.Point(93, 188)
        Me.txtpassword.Name = "txtpassword"
        Me.txtpassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtpassword.Size = New System.Drawing.Size(159, 21)
        Me.txtpassword.TabIndex = 6
        '
        'txtuser
        '
        Me.txtuser.BackColor = System.Drawing.Color.White
        Me.txtuser.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.txtuser.Location = New System.Drawing.Point(93, 156)
        Me.txtuser.Name = "txtuser"
        Me.txtuser.Size = New System.Drawing.Size(159, 21)
        Me.txtuser.TabIndex = 5
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(13, 71)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(235, 8)
        Me.GroupBox1.TabIndex = 52
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(13, 216)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(235, 8)
        Me.GroupBox2.TabIndex = 53
        Me.GroupBox2.TabStop = False
        '
        'FrmSQLIni
        '
        Me.AcceptButton = Me.btnEnter
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(264, 272)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.labPad)
        Me.Controls.Add(Me.labUsr)
        Me.Controls.Add(Me.Radwindows)
        Me.Controls.Add(Me.Radsqlserver)
        Me.Controls.Add(Me.txtpassword)
        Me.Controls.Add(Me.txtuser)
        Me.Controls.Add(Me.Butexit)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.cbdatatype)
        Me.Controls.Add(Me.Labdtype)
        Me.Controls.Add(Me.cbserver)
        Me.Controls.Add(Me.labSr)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSQLIni"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "服务器配置工具"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
