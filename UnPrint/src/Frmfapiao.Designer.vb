<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frmfapiao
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frmfapiao))
        Me.WebBfp = New System.Windows.Forms.WebBrowser()
        Me.WebTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'WebBfp
        '
        Me.WebBfp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBfp.Location = New System.Drawing.Point(0, 0)
        Me.WebBfp.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBfp.Name = "WebBfp"
        Me.WebBfp.ScrollBarsEnabled = False
        Me.WebBfp.Size = New System.Drawing.Size(539, 380)
        Me.WebBfp.TabIndex = 1
        '
        'Frmfapiao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(539, 380)
        Me.Controls.Add(Me.WebBfp)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Frmfapiao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "发票查询"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WebBfp As System.Windows.Forms.WebBrowser
    Friend WithEvents WebTimer As System.Windows.Forms.Timer
End Class
