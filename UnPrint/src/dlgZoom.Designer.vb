Partial Class dlgZoom
#Region " Windows 窗体设计器生成的代码 "

    '窗体重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.updCustomer = New System.Windows.Forms.NumericUpDown()
        Me.rb50 = New System.Windows.Forms.RadioButton()
        Me.rb100 = New System.Windows.Forms.RadioButton()
        Me.rb200 = New System.Windows.Forms.RadioButton()
        Me.rb400 = New System.Windows.Forms.RadioButton()
        Me.rbCustomer = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.updCustomer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.updCustomer)
        Me.GroupBox1.Controls.Add(Me.rb50)
        Me.GroupBox1.Controls.Add(Me.rb100)
        Me.GroupBox1.Controls.Add(Me.rb200)
        Me.GroupBox1.Controls.Add(Me.rb400)
        Me.GroupBox1.Controls.Add(Me.rbCustomer)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(184, 104)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "指定显示比例"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(165, 76)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(11, 17)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "%"
        '
        'updCustomer
        '
        Me.updCustomer.Location = New System.Drawing.Point(104, 72)
        Me.updCustomer.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.updCustomer.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.updCustomer.Name = "updCustomer"
        Me.updCustomer.Size = New System.Drawing.Size(56, 21)
        Me.updCustomer.TabIndex = 1
        Me.updCustomer.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.updCustomer.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'rb50
        '
        Me.rb50.Location = New System.Drawing.Point(16, 22)
        Me.rb50.Name = "rb50"
        Me.rb50.Size = New System.Drawing.Size(80, 18)
        Me.rb50.TabIndex = 0
        Me.rb50.Text = "50%"
        '
        'rb100
        '
        Me.rb100.Location = New System.Drawing.Point(104, 22)
        Me.rb100.Name = "rb100"
        Me.rb100.Size = New System.Drawing.Size(72, 18)
        Me.rb100.TabIndex = 0
        Me.rb100.Text = "100%"
        '
        'rb200
        '
        Me.rb200.Location = New System.Drawing.Point(16, 48)
        Me.rb200.Name = "rb200"
        Me.rb200.Size = New System.Drawing.Size(80, 18)
        Me.rb200.TabIndex = 0
        Me.rb200.Text = "200%"
        '
        'rb400
        '
        Me.rb400.Location = New System.Drawing.Point(104, 48)
        Me.rb400.Name = "rb400"
        Me.rb400.Size = New System.Drawing.Size(72, 18)
        Me.rb400.TabIndex = 0
        Me.rb400.Text = "400%"
        '
        'rbCustomer
        '
        Me.rbCustomer.Location = New System.Drawing.Point(16, 72)
        Me.rbCustomer.Name = "rbCustomer"
        Me.rbCustomer.Size = New System.Drawing.Size(80, 18)
        Me.rbCustomer.TabIndex = 0
        Me.rbCustomer.Text = "自定义(&C)"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(206, 14)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(64, 24)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "确定"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(206, 46)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 24)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "取消"
        '
        'dlgZoom
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(282, 120)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgZoom"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "显示比例"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.updCustomer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents rb50 As System.Windows.Forms.RadioButton
    Friend WithEvents rb100 As System.Windows.Forms.RadioButton
    Friend WithEvents rb200 As System.Windows.Forms.RadioButton
    Friend WithEvents rb400 As System.Windows.Forms.RadioButton
    Friend WithEvents rbCustomer As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents updCustomer As System.Windows.Forms.NumericUpDown

#End Region

End Class
