<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmsSysCnn
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Butexit As System.Windows.Forms.Button
    Friend WithEvents btnEnter As System.Windows.Forms.Button
    Friend WithEvents Labdtype As System.Windows.Forms.Label
    Friend WithEvents cbserver As System.Windows.Forms.ComboBox
    Friend WithEvents labPad As System.Windows.Forms.Label
    Friend WithEvents labUsr As System.Windows.Forms.Label
    Friend WithEvents labSr As System.Windows.Forms.Label
    Friend WithEvents txtpassword As System.Windows.Forms.TextBox
    Friend WithEvents txtdbname As System.Windows.Forms.TextBox
    Friend WithEvents txtuser As System.Windows.Forms.TextBox
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Butexit = New System.Windows.Forms.Button
        Me.btnEnter = New System.Windows.Forms.Button
        Me.Labdtype = New System.Windows.Forms.Label
        Me.cbserver = New System.Windows.Forms.ComboBox
        Me.labPad = New System.Windows.Forms.Label
        Me.labUsr = New System.Windows.Forms.Label
        Me.labSr = New System.Windows.Forms.Label
        Me.txtpassword = New System.Windows.Forms.TextBox
        Me.txtuser = New System.Windows.Forms.TextBox
        Me.txtdbname = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Butexit
        '
        Me.Butexit.Location = New System.Drawing.Point(184, 151)
        Me.Butexit.Name = "Butexit"
        Me.Butexit.Size = New System.Drawing.Size(70, 24)
        Me.Butexit.TabIndex = 6
        Me.Butexit.Text = "取消(&C)"
        '
        'btnEnter
        '
        Me.btnEnter.Location = New System.Drawing.Point(79, 151)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(70, 24)
        Me.btnEnter.TabIndex = 5
        Me.btnEnter.Text = "确定(&O)"
        '
        'Labdtype
        '
        Me.Labdtype.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.Labdtype.Location = New System.Drawing.Point(3, 47)
        Me.Labdtype.Name = "Labdtype"
        Me.Labdtype.Size = New System.Drawing.Size(90, 21)
        Me.Labdtype.TabIndex = 51
        Me.Labdtype.Text = "数据库名称："
        Me.Labdtype.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbserver
        '
        Me.cbserver.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.cbserver.Location = New System.Drawing.Point(96, 13)
        Me.cbserver.Name = "cbserver"
        Me.cbserver.Size = New System.Drawing.Size(158, 20)
        Me.cbserver.TabIndex = 1
        '
        'labPad
        '
        Me.labPad.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.labPad.Location = New System.Drawing.Point(18, 113)
        Me.labPad.Name = "labPad"
        Me.labPad.Size = New System.Drawing.Size(75, 23)
        Me.labPad.TabIndex = 50
        Me.labPad.Text = "密码(&P)："
        Me.labPad.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labUsr
        '
        Me.labUsr.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.labUsr.Location = New System.Drawing.Point(12, 81)
        Me.labUsr.Name = "labUsr"
        Me.labUsr.Size = New System.Drawing.Size(81, 23)
        Me.labUsr.TabIndex = 49
        Me.labUsr.Text = "用户名(&L)："
        Me.labUsr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labSr
        '
        Me.labSr.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.labSr.Location = New System.Drawing.Point(5, 15)
        Me.labSr.Name = "labSr"
        Me.labSr.Size = New System.Drawing.Size(88, 21)
        Me.labSr.TabIndex = 48
        Me.labSr.Text = "数据服务器："
        Me.labSr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtpassword
        '
        Me.txtpassword.BackColor = System.Drawing.Color.White
        Me.txtpassword.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.txtpassword.Location = New System.Drawing.Point(96, 114)
        Me.txtpassword.Name = "txtpassword"
        Me.txtpassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtpassword.Size = New System.Drawing.Size(158, 21)
        Me.txtpassword.TabIndex = 4
        '
        'txtuser
        '
        Me.txtuser.BackColor = System.Drawing.Color.White
        Me.txtuser.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.txtuser.Location = New System.Drawing.Point(96, 80)
        Me.txtuser.Name = "txtuser"
        Me.txtuser.Size = New System.Drawing.Size(158, 21)
        Me.txtuser.TabIndex = 3
        '
        'txtdbname
        '
        Me.txtdbname.BackColor = System.Drawing.Color.White
        Me.txtdbname.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.txtdbname.Location = New System.Drawing.Point(96, 46)
        Me.txtdbname.Name = "txtdbname"
        Me.txtdbname.Size = New System.Drawing.Size(158, 21)
        Me.txtdbname.TabIndex = 2
        '
        'FrmsSysCnn
        '
        Me.AcceptButton = Me.btnEnter
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(266, 189)
        Me.Controls.Add(Me.txtdbname)
        Me.Controls.Add(Me.labPad)
        Me.Controls.Add(Me.labUsr)
        Me.Controls.Add(Me.txtpassword)
        Me.Controls.Add(Me.txtuser)
        Me.Controls.Add(Me.Butexit)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.Labdtype)
        Me.Controls.Add(Me.cbserver)
        Me.Controls.Add(Me.labSr)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmsSysCnn"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "连接到SQL Server"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
