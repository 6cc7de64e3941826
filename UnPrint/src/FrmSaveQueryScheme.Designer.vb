Partial Class FrmSaveQueryScheme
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

    Friend WithEvents txtSchemeName As System.Windows.Forms.TextBox
    Friend WithEvents Butexit As System.Windows.Forms.Button
    Friend WithEvents btnEnter As System.Windows.Forms.Button
    Friend WithEvents lblLabel As System.Windows.Forms.Label
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblLabel = New System.Windows.Forms.Label
        Me.txtSchemeName = New System.Windows.Forms.TextBox
        Me.Butexit = New System.Windows.Forms.Button
        Me.btnEnter = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblLabel
        '
        Me.lblLabel.Location = New System.Drawing.Point(16, 8)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.Size = New System.Drawing.Size(304, 16)
        Me.lblLabel.TabIndex = 0
        Me.lblLabel.Text = "另存为："
        '
        'txtSchemeName
        '
        Me.txtSchemeName.Location = New System.Drawing.Point(16, 32)
        Me.txtSchemeName.MaxLength = 80
        Me.txtSchemeName.Name = "txtSchemeName"
        Me.txtSchemeName.Size = New System.Drawing.Size(304, 21)
        Me.txtSchemeName.TabIndex = 1
        '
        'Butexit
        '
        Me.Butexit.Location = New System.Drawing.Point(256, 72)
        Me.Butexit.Name = "Butexit"
        Me.Butexit.Size = New System.Drawing.Size(64, 24)
        Me.Butexit.TabIndex = 10
        Me.Butexit.Text = "取消(&C)"
        '
        'btnEnter
        '
        Me.btnEnter.Location = New System.Drawing.Point(176, 72)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(64, 24)
        Me.btnEnter.TabIndex = 9
        Me.btnEnter.Text = "确定(&O)"
        '
        'FrmSaveQueryScheme
        '
        Me.AcceptButton = Me.btnEnter
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(330, 103)
        Me.Controls.Add(Me.Butexit)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.txtSchemeName)
        Me.Controls.Add(Me.lblLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSaveQueryScheme"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "保存方案"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
