Partial Class dlgPrintOption
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ckbNoDataPrint As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents updRcdCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents updEntries As System.Windows.Forms.NumericUpDown

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它的
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.updRcdCount = New System.Windows.Forms.NumericUpDown
        Me.updEntries = New System.Windows.Forms.NumericUpDown
        Me.ckbNoDataPrint = New System.Windows.Forms.CheckBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        CType(Me.updRcdCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.updEntries, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(11, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(256, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "注意：以上设置仅用于模板设计中打印测试。"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 21)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "打印份数："
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 21)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "打印分录数："
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'updRcdCount
        '
        Me.updRcdCount.Location = New System.Drawing.Point(88, 16)
        Me.updRcdCount.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.updRcdCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.updRcdCount.Name = "updRcdCount"
        Me.updRcdCount.Size = New System.Drawing.Size(64, 21)
        Me.updRcdCount.TabIndex = 2
        Me.updRcdCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.updRcdCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'updEntries
        '
        Me.updEntries.Location = New System.Drawing.Point(88, 48)
        Me.updEntries.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.updEntries.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.updEntries.Name = "updEntries"
        Me.updEntries.Size = New System.Drawing.Size(64, 21)
        Me.updEntries.TabIndex = 2
        Me.updEntries.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.updEntries.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ckbNoDataPrint
        '
        Me.ckbNoDataPrint.Location = New System.Drawing.Point(16, 80)
        Me.ckbNoDataPrint.Name = "ckbNoDataPrint"
        Me.ckbNoDataPrint.Size = New System.Drawing.Size(104, 24)
        Me.ckbNoDataPrint.TabIndex = 3
        Me.ckbNoDataPrint.Text = "无数据打印"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(172, 14)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 24)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "确定"
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(172, 45)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(72, 24)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "取消"
        '
        'dlgPrintOption
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(258, 136)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.ckbNoDataPrint)
        Me.Controls.Add(Me.updRcdCount)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.updEntries)
        Me.Controls.Add(Me.Button2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgPrintOption"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "打印选项"
        CType(Me.updRcdCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.updEntries, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
