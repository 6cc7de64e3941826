<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCalendar
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents webCalendar As System.Windows.Forms.WebBrowser

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCalendar))
        Me.webCalendar = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'webCalendar
        '
        Me.webCalendar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webCalendar.Location = New System.Drawing.Point(0, 0)
        Me.webCalendar.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webCalendar.Name = "webCalendar"
        Me.webCalendar.ScrollBarsEnabled = False
        Me.webCalendar.Size = New System.Drawing.Size(547, 402)
        Me.webCalendar.TabIndex = 0
        '
        'FrmCalendar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(547, 402)
        Me.Controls.Add(Me.webCalendar)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmCalendar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "万年历"
        Me.ResumeLayout(False)

    End Sub
End Class
