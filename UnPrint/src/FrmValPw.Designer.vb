<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmValPw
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

    Friend WithEvents Butexit As System.Windows.Forms.Button
    Friend WithEvents btnEnter As System.Windows.Forms.Button
    Friend WithEvents txtPW As System.Windows.Forms.TextBox
    Friend WithEvents txtPassWord As System.Windows.Forms.TextBox
    Friend WithEvents labPW2 As System.Windows.Forms.Label
    Friend WithEvents labPw As System.Windows.Forms.Label
    Friend WithEvents txtOpenPw As System.Windows.Forms.TextBox
    Friend WithEvents chkEmpty As System.Windows.Forms.CheckBox
    Friend WithEvents labOpw As System.Windows.Forms.Label
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Butexit = New System.Windows.Forms.Button
        Me.btnEnter = New System.Windows.Forms.Button
        Me.txtPW = New System.Windows.Forms.TextBox
        Me.txtPassWord = New System.Windows.Forms.TextBox
        Me.labPW2 = New System.Windows.Forms.Label
        Me.labPw = New System.Windows.Forms.Label
        Me.txtOpenPw = New System.Windows.Forms.TextBox
        Me.labOpw = New System.Windows.Forms.Label
        Me.chkEmpty = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'Butexit
        '
        Me.Butexit.Location = New System.Drawing.Point(248, 48)
        Me.Butexit.Name = "Butexit"
        Me.Butexit.Size = New System.Drawing.Size(64, 24)
        Me.Butexit.TabIndex = 3
        Me.Butexit.Text = "取消(&C)"
        '
        'btnEnter
        '
        Me.btnEnter.Location = New System.Drawing.Point(248, 16)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(64, 24)
        Me.btnEnter.TabIndex = 2
        Me.btnEnter.Text = "确定(&O)"
        '
        'txtPW
        '
        Me.txtPW.BackColor = System.Drawing.Color.White
        Me.txtPW.Location = New System.Drawing.Point(80, 48)
        Me.txtPW.MaxLength = 50
        Me.txtPW.Name = "txtPW"
        Me.txtPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPW.Size = New System.Drawing.Size(152, 21)
        Me.txtPW.TabIndex = 1
        '
        'txtPassWord
        '
        Me.txtPassWord.BackColor = System.Drawing.Color.White
        Me.txtPassWord.Location = New System.Drawing.Point(80, 16)
        Me.txtPassWord.MaxLength = 50
        Me.txtPassWord.Name = "txtPassWord"
        Me.txtPassWord.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassWord.Size = New System.Drawing.Size(152, 21)
        Me.txtPassWord.TabIndex = 0
        '
        'labPW2
        '
        Me.labPW2.AutoSize = True
        Me.labPW2.Location = New System.Drawing.Point(16, 48)
        Me.labPW2.Name = "labPW2"
        Me.labPW2.Size = New System.Drawing.Size(65, 12)
        Me.labPW2.TabIndex = 12
        Me.labPW2.Text = "密码确认："
        '
        'labPw
        '
        Me.labPw.AutoSize = True
        Me.labPw.Location = New System.Drawing.Point(16, 20)
        Me.labPw.Name = "labPw"
        Me.labPw.Size = New System.Drawing.Size(41, 12)
        Me.labPw.TabIndex = 11
        Me.labPw.Text = "密码："
        '
        'txtOpenPw
        '
        Me.txtOpenPw.Location = New System.Drawing.Point(80, 32)
        Me.txtOpenPw.MaxLength = 50
        Me.txtOpenPw.Name = "txtOpenPw"
        Me.txtOpenPw.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtOpenPw.Size = New System.Drawing.Size(152, 21)
        Me.txtOpenPw.TabIndex = 0
        '
        'labOpw
        '
        Me.labOpw.AutoSize = True
        Me.labOpw.Location = New System.Drawing.Point(16, 36)
        Me.labOpw.Name = "labOpw"
        Me.labOpw.Size = New System.Drawing.Size(41, 12)
        Me.labOpw.TabIndex = 14
        Me.labOpw.Text = "密码："
        '
        'chkEmpty
        '
        Me.chkEmpty.AutoSize = True
        Me.chkEmpty.Location = New System.Drawing.Point(80, 75)
        Me.chkEmpty.Name = "chkEmpty"
        Me.chkEmpty.Size = New System.Drawing.Size(132, 16)
        Me.chkEmpty.TabIndex = 15
        Me.chkEmpty.Text = "备份数据密码为空。"
        Me.chkEmpty.UseVisualStyleBackColor = True
        '
        'FrmValPw
        '
        Me.AcceptButton = Me.btnEnter
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(321, 102)
        Me.Controls.Add(Me.chkEmpty)
        Me.Controls.Add(Me.txtOpenPw)
        Me.Controls.Add(Me.labOpw)
        Me.Controls.Add(Me.txtPW)
        Me.Controls.Add(Me.txtPassWord)
        Me.Controls.Add(Me.labPW2)
        Me.Controls.Add(Me.labPw)
        Me.Controls.Add(Me.Butexit)
        Me.Controls.Add(Me.btnEnter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmValPw"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "备份数据密码"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
