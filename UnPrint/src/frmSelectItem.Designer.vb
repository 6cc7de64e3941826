Partial Class frmSelectItem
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
    Friend WithEvents TabItem As System.Windows.Forms.TabControl
    Friend WithEvents btnEnter As System.Windows.Forms.Button
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Butexit = New System.Windows.Forms.Button
        Me.btnEnter = New System.Windows.Forms.Button
        Me.TabItem = New System.Windows.Forms.TabControl
        Me.SuspendLayout()
        '
        'Butexit
        '
        Me.Butexit.Location = New System.Drawing.Point(415, 55)
        Me.Butexit.Name = "Butexit"
        Me.Butexit.Size = New System.Drawing.Size(66, 24)
        Me.Butexit.TabIndex = 16
        Me.Butexit.Text = "取消(&C)"
        '
        'btnEnter
        '
        Me.btnEnter.Location = New System.Drawing.Point(415, 12)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(66, 24)
        Me.btnEnter.TabIndex = 15
        Me.btnEnter.Text = "确定(&O)"
        '
        'TabItem
        '
        Me.TabItem.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.TabItem.Location = New System.Drawing.Point(3, 4)
        Me.TabItem.Name = "TabItem"
        Me.TabItem.SelectedIndex = 0
        Me.TabItem.Size = New System.Drawing.Size(406, 310)
        Me.TabItem.TabIndex = 17
        '
        'frmSelectItem
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(487, 320)
        Me.Controls.Add(Me.TabItem)
        Me.Controls.Add(Me.Butexit)
        Me.Controls.Add(Me.btnEnter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectItem"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "核算项目"
        Me.ResumeLayout(False)

    End Sub

End Class
