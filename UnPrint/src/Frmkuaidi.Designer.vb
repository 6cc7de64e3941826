<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frmkuaidi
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frmkuaidi))
        Me.WebBkd = New System.Windows.Forms.WebBrowser()
        Me.WebTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'WebBkd
        '
        Me.WebBkd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBkd.Location = New System.Drawing.Point(0, 0)
        Me.WebBkd.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBkd.Name = "WebBkd"
        Me.WebBkd.ScrollBarsEnabled = False
        Me.WebBkd.Size = New System.Drawing.Size(549, 355)
        Me.WebBkd.TabIndex = 0
        '
        'Frmkuaidi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(549, 355)
        Me.Controls.Add(Me.WebBkd)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Frmkuaidi"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "快递100"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WebBkd As System.Windows.Forms.WebBrowser
    Friend WithEvents WebTimer As System.Windows.Forms.Timer
End Class
