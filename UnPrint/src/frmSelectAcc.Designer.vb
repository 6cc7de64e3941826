Partial Class frmSelectAcc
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
    Friend WithEvents TabAcct As System.Windows.Forms.TabControl
    Friend WithEvents btnEnter As System.Windows.Forms.Button
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Butexit = New System.Windows.Forms.Button
        Me.btnEnter = New System.Windows.Forms.Button
        Me.TabAcct = New System.Windows.Forms.TabControl
        Me.SuspendLayout()
        '
        'Butexit
        '
        Me.Butexit.Location = New System.Drawing.Point(428, 55)
        Me.Butexit.Name = "Butexit"
        Me.Butexit.Size = New System.Drawing.Size(66, 24)
        Me.Butexit.TabIndex = 16
        Me.Butexit.Text = "取消(&C)"
        '
        'btnEnter
        '
        Me.btnEnter.Location = New System.Drawing.Point(428, 5)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(66, 24)
        Me.btnEnter.TabIndex = 15
        Me.btnEnter.Text = "确定(&O)"
        '
        'TabAcct
        '
        Me.TabAcct.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.TabAcct.Location = New System.Drawing.Point(3, 4)
        Me.TabAcct.Name = "TabAcct"
        Me.TabAcct.SelectedIndex = 0
        Me.TabAcct.Size = New System.Drawing.Size(419, 319)
        Me.TabAcct.TabIndex = 17
        '
        'frmSelectAcc
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(500, 326)
        Me.Controls.Add(Me.TabAcct)
        Me.Controls.Add(Me.Butexit)
        Me.Controls.Add(Me.btnEnter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectAcc"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "会计科目"
        Me.ResumeLayout(False)

    End Sub


End Class
