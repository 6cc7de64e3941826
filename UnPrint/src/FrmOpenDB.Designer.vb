<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmOpenDB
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
        Me.btnll = New System.Windows.Forms.Button
        Me.cbaccfile = New System.Windows.Forms.TextBox
        Me.labData = New System.Windows.Forms.Label
        Me.Butexit = New System.Windows.Forms.Button
        Me.btnEnter = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnll
        '
        Me.btnll.Location = New System.Drawing.Point(286, 25)
        Me.btnll.Name = "btnll"
        Me.btnll.Size = New System.Drawing.Size(56, 22)
        Me.btnll.TabIndex = 5
        Me.btnll.Text = "修改"
        '
        'cbaccfile
        '
        Me.cbaccfile.BackColor = System.Drawing.Color.White
        Me.cbaccfile.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.cbaccfile.Location = New System.Drawing.Point(11, 25)
        Me.cbaccfile.Name = "cbaccfile"
        Me.cbaccfile.Size = New System.Drawing.Size(274, 21)
        Me.cbaccfile.TabIndex = 3
        '
        'labData
        '
        Me.labData.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.labData.Location = New System.Drawing.Point(11, 6)
        Me.labData.Name = "labData"
        Me.labData.Size = New System.Drawing.Size(274, 16)
        Me.labData.TabIndex = 44
        Me.labData.Text = "备份数据源所在文件夹："
        '
        'Butexit
        '
        Me.Butexit.Location = New System.Drawing.Point(277, 62)
        Me.Butexit.Name = "Butexit"
        Me.Butexit.Size = New System.Drawing.Size(64, 24)
        Me.Butexit.TabIndex = 56
        Me.Butexit.Text = "取消(&C)"
        '
        'btnEnter
        '
        Me.btnEnter.Location = New System.Drawing.Point(193, 62)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(64, 24)
        Me.btnEnter.TabIndex = 55
        Me.btnEnter.Text = "确定(&O)"
        '
        'FrmOpenDB
        '
        Me.AcceptButton = Me.btnEnter
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(353, 95)
        Me.Controls.Add(Me.Butexit)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.labData)
        Me.Controls.Add(Me.btnll)
        Me.Controls.Add(Me.cbaccfile)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmOpenDB"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "查找备份数据源位置"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnll As System.Windows.Forms.Button
    Friend WithEvents cbaccfile As System.Windows.Forms.TextBox
    Friend WithEvents labData As System.Windows.Forms.Label
    Friend WithEvents Butexit As System.Windows.Forms.Button
    Friend WithEvents btnEnter As System.Windows.Forms.Button
End Class
