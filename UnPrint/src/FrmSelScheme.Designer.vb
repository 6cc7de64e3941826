<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSelScheme
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Scheme As System.Windows.Forms.GroupBox
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents comboScheme As System.Windows.Forms.ComboBox
    Friend WithEvents lblScheme As System.Windows.Forms.Label

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Scheme = New System.Windows.Forms.GroupBox()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.comboScheme = New System.Windows.Forms.ComboBox()
        Me.lblScheme = New System.Windows.Forms.Label()
        Me.Scheme.SuspendLayout()
        Me.SuspendLayout()
        '
        'Scheme
        '
        Me.Scheme.Controls.Add(Me.btnExit)
        Me.Scheme.Controls.Add(Me.btnOK)
        Me.Scheme.Controls.Add(Me.comboScheme)
        Me.Scheme.Controls.Add(Me.lblScheme)
        Me.Scheme.Location = New System.Drawing.Point(7, 6)
        Me.Scheme.Name = "Scheme"
        Me.Scheme.Size = New System.Drawing.Size(281, 102)
        Me.Scheme.TabIndex = 16
        Me.Scheme.TabStop = False
        Me.Scheme.Text = "选择方案"
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(192, 63)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(72, 24)
        Me.btnExit.TabIndex = 2
        Me.btnExit.Text = "退出(&E)"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(104, 63)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 24)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "确定(&O)"
        '
        'comboScheme
        '
        Me.comboScheme.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboScheme.Items.AddRange(New Object() {"（缺省方案）"})
        Me.comboScheme.Location = New System.Drawing.Point(84, 24)
        Me.comboScheme.Name = "comboScheme"
        Me.comboScheme.Size = New System.Drawing.Size(180, 20)
        Me.comboScheme.TabIndex = 0
        '
        'lblScheme
        '
        Me.lblScheme.Location = New System.Drawing.Point(16, 26)
        Me.lblScheme.Name = "lblScheme"
        Me.lblScheme.Size = New System.Drawing.Size(63, 16)
        Me.lblScheme.TabIndex = 14
        Me.lblScheme.Text = "方案(&S)："
        '
        'FrmSelScheme
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(297, 120)
        Me.Controls.Add(Me.Scheme)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSelScheme"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "服务器配置方案"
        Me.Scheme.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
