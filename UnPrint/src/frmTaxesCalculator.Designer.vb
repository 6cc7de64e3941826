<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmTaxesCalculator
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmTaxesCalculator))
        Me.webBS = New System.Windows.Forms.WebBrowser
        Me.SuspendLayout()
        '
        'webBS
        '
        Me.webBS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webBS.Location = New System.Drawing.Point(0, 0)
        Me.webBS.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webBS.Name = "webBS"
        Me.webBS.ScrollBarsEnabled = False
        Me.webBS.Size = New System.Drawing.Size(971, 575)
        Me.webBS.TabIndex = 0
        '
        'FrmTaxesCalculator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(971, 575)
        Me.Controls.Add(Me.webBS)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmTaxesCalculator"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "税费计算器"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents webBS As System.Windows.Forms.WebBrowser
End Class
