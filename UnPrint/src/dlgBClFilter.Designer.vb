Partial Class dlgBClFilter
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents labCy As System.Windows.Forms.Label
    Friend WithEvents cbCury As System.Windows.Forms.ComboBox
    Friend WithEvents lblAcct As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GBPeriod As System.Windows.Forms.GroupBox
    Friend WithEvents NumUpDoPeriod1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUpDoPeriod2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUpDoYear1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUpDoYear2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkDisplayMoney As System.Windows.Forms.CheckBox
    Friend WithEvents btnEnter As System.Windows.Forms.Button
    Friend WithEvents Butexit As System.Windows.Forms.Button
    Friend WithEvents chkShowBal0 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbAcct As System.Windows.Forms.ComboBox
    Friend WithEvents chkShowBeg As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowDBal As System.Windows.Forms.CheckBox
    Friend WithEvents chkSumBal As System.Windows.Forms.CheckBox
    Friend WithEvents chkYtdBal As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowSub As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.chkDisplayMoney = New System.Windows.Forms.CheckBox
        Me.btnEnter = New System.Windows.Forms.Button
        Me.Butexit = New System.Windows.Forms.Button
        Me.chkShowBal0 = New System.Windows.Forms.CheckBox
        Me.GBPeriod = New System.Windows.Forms.GroupBox
        Me.NumUpDoPeriod1 = New System.Windows.Forms.NumericUpDown
        Me.NumUpDoPeriod2 = New System.Windows.Forms.NumericUpDown
        Me.NumUpDoYear1 = New System.Windows.Forms.NumericUpDown
        Me.NumUpDoYear2 = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblAcct = New System.Windows.Forms.Label
        Me.cbCury = New System.Windows.Forms.ComboBox
        Me.labCy = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cbAcct = New System.Windows.Forms.ComboBox
        Me.chkShowBeg = New System.Windows.Forms.CheckBox
        Me.chkShowDBal = New System.Windows.Forms.CheckBox
        Me.chkSumBal = New System.Windows.Forms.CheckBox
        Me.chkYtdBal = New System.Windows.Forms.CheckBox
        Me.chkShowSub = New System.Windows.Forms.CheckBox
        Me.GBPeriod.SuspendLayout()
        CType(Me.NumUpDoPeriod1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUpDoPeriod2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUpDoYear1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUpDoYear2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkDisplayMoney
        '
        Me.chkDisplayMoney.Checked = True
        Me.chkDisplayMoney.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDisplayMoney.Location = New System.Drawing.Point(149, 222)
        Me.chkDisplayMoney.Name = "chkDisplayMoney"
        Me.chkDisplayMoney.Size = New System.Drawing.Size(128, 24)
        Me.chkDisplayMoney.TabIndex = 14
        Me.chkDisplayMoney.Text = "逐笔显示余额"
        '
        'btnEnter
        '
        Me.btnEnter.Location = New System.Drawing.Point(121, 275)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(64, 24)
        Me.btnEnter.TabIndex = 6
        Me.btnEnter.Text = "确定(&O)"
        '
        'Butexit
        '
        Me.Butexit.Location = New System.Drawing.Point(220, 275)
        Me.Butexit.Name = "Butexit"
        Me.Butexit.Size = New System.Drawing.Size(64, 24)
        Me.Butexit.TabIndex = 7
        Me.Butexit.Text = "取消(&C)"
        '
        'chkShowBal0
        '
        Me.chkShowBal0.Location = New System.Drawing.Point(12, 245)
        Me.chkShowBal0.Name = "chkShowBal0"
        Me.chkShowBal0.Size = New System.Drawing.Size(128, 24)
        Me.chkShowBal0.TabIndex = 11
        Me.chkShowBal0.Text = "余额为零时显示"
        '
        'GBPeriod
        '
        Me.GBPeriod.Controls.Add(Me.NumUpDoPeriod1)
        Me.GBPeriod.Controls.Add(Me.NumUpDoPeriod2)
        Me.GBPeriod.Controls.Add(Me.NumUpDoYear1)
        Me.GBPeriod.Controls.Add(Me.NumUpDoYear2)
        Me.GBPeriod.Controls.Add(Me.Label4)
        Me.GBPeriod.Controls.Add(Me.Label5)
        Me.GBPeriod.Controls.Add(Me.Label2)
        Me.GBPeriod.Controls.Add(Me.Label6)
        Me.GBPeriod.Controls.Add(Me.Label1)
        Me.GBPeriod.Controls.Add(Me.Label3)
        Me.GBPeriod.Location = New System.Drawing.Point(12, 88)
        Me.GBPeriod.Name = "GBPeriod"
        Me.GBPeriod.Size = New System.Drawing.Size(272, 78)
        Me.GBPeriod.TabIndex = 78
        Me.GBPeriod.TabStop = False
        Me.GBPeriod.Text = "期间"
        '
        'NumUpDoPeriod1
        '
        Me.NumUpDoPeriod1.BackColor = System.Drawing.Color.White
        Me.NumUpDoPeriod1.Location = New System.Drawing.Point(170, 13)
        Me.NumUpDoPeriod1.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.NumUpDoPeriod1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumUpDoPeriod1.Name = "NumUpDoPeriod1"
        Me.NumUpDoPeriod1.Size = New System.Drawing.Size(40, 21)
        Me.NumUpDoPeriod1.TabIndex = 3
        Me.NumUpDoPeriod1.Tag = "1"
        Me.NumUpDoPeriod1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoPeriod1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumUpDoPeriod2
        '
        Me.NumUpDoPeriod2.BackColor = System.Drawing.Color.White
        Me.NumUpDoPeriod2.Location = New System.Drawing.Point(170, 40)
        Me.NumUpDoPeriod2.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.NumUpDoPeriod2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumUpDoPeriod2.Name = "NumUpDoPeriod2"
        Me.NumUpDoPeriod2.Size = New System.Drawing.Size(40, 21)
        Me.NumUpDoPeriod2.TabIndex = 5
        Me.NumUpDoPeriod2.Tag = "2"
        Me.NumUpDoPeriod2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoPeriod2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumUpDoYear1
        '
        Me.NumUpDoYear1.BackColor = System.Drawing.Color.White
        Me.NumUpDoYear1.Location = New System.Drawing.Point(96, 13)
        Me.NumUpDoYear1.Maximum = New Decimal(New Integer() {2099, 0, 0, 0})
        Me.NumUpDoYear1.Minimum = New Decimal(New Integer() {1998, 0, 0, 0})
        Me.NumUpDoYear1.Name = "NumUpDoYear1"
        Me.NumUpDoYear1.Size = New System.Drawing.Size(48, 21)
        Me.NumUpDoYear1.TabIndex = 2
        Me.NumUpDoYear1.Tag = "3"
        Me.NumUpDoYear1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoYear1.Value = New Decimal(New Integer() {1998, 0, 0, 0})
        '
        'NumUpDoYear2
        '
        Me.NumUpDoYear2.BackColor = System.Drawing.Color.White
        Me.NumUpDoYear2.Location = New System.Drawing.Point(96, 40)
        Me.NumUpDoYear2.Maximum = New Decimal(New Integer() {2099, 0, 0, 0})
        Me.NumUpDoYear2.Minimum = New Decimal(New Integer() {1998, 0, 0, 0})
        Me.NumUpDoYear2.Name = "NumUpDoYear2"
        Me.NumUpDoYear2.Size = New System.Drawing.Size(48, 21)
        Me.NumUpDoYear2.TabIndex = 4
        Me.NumUpDoYear2.Tag = "4"
        Me.NumUpDoYear2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoYear2.Value = New Decimal(New Integer() {1998, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(216, 18)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 16)
        Me.Label4.TabIndex = 93
        Me.Label4.Text = "期"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(216, 45)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 16)
        Me.Label5.TabIndex = 73
        Me.Label5.Text = "期"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(149, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 16)
        Me.Label2.TabIndex = 72
        Me.Label2.Text = "年"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 16)
        Me.Label6.TabIndex = 50
        Me.Label6.Text = "至："
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(149, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 16)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "年"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "会计期间："
        '
        'lblAcct
        '
        Me.lblAcct.Location = New System.Drawing.Point(16, 23)
        Me.lblAcct.Name = "lblAcct"
        Me.lblAcct.Size = New System.Drawing.Size(48, 16)
        Me.lblAcct.TabIndex = 56
        Me.lblAcct.Text = "科目："
        '
        'cbCury
        '
        Me.cbCury.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCury.Location = New System.Drawing.Point(70, 49)
        Me.cbCury.Name = "cbCury"
        Me.cbCury.Size = New System.Drawing.Size(96, 20)
        Me.cbCury.TabIndex = 1
        '
        'labCy
        '
        Me.labCy.Location = New System.Drawing.Point(16, 52)
        Me.labCy.Name = "labCy"
        Me.labCy.Size = New System.Drawing.Size(48, 16)
        Me.labCy.TabIndex = 71
        Me.labCy.Text = "币别："
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbAcct)
        Me.GroupBox1.Controls.Add(Me.lblAcct)
        Me.GroupBox1.Controls.Add(Me.cbCury)
        Me.GroupBox1.Controls.Add(Me.labCy)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(272, 79)
        Me.GroupBox1.TabIndex = 81
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "科目及币别"
        '
        'cbAcct
        '
        Me.cbAcct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAcct.Location = New System.Drawing.Point(70, 20)
        Me.cbAcct.Name = "cbAcct"
        Me.cbAcct.Size = New System.Drawing.Size(189, 20)
        Me.cbAcct.TabIndex = 0
        '
        'chkShowBeg
        '
        Me.chkShowBeg.Checked = True
        Me.chkShowBeg.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowBeg.Location = New System.Drawing.Point(12, 172)
        Me.chkShowBeg.Name = "chkShowBeg"
        Me.chkShowBeg.Size = New System.Drawing.Size(128, 24)
        Me.chkShowBeg.TabIndex = 8
        Me.chkShowBeg.Text = "显示期初余额"
        '
        'chkShowDBal
        '
        Me.chkShowDBal.Checked = True
        Me.chkShowDBal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowDBal.Location = New System.Drawing.Point(12, 197)
        Me.chkShowDBal.Name = "chkShowDBal"
        Me.chkShowDBal.Size = New System.Drawing.Size(128, 24)
        Me.chkShowDBal.TabIndex = 9
        Me.chkShowDBal.Text = "显示本日合计"
        '
        'chkSumBal
        '
        Me.chkSumBal.Checked = True
        Me.chkSumBal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSumBal.Location = New System.Drawing.Point(12, 222)
        Me.chkSumBal.Name = "chkSumBal"
        Me.chkSumBal.Size = New System.Drawing.Size(128, 24)
        Me.chkSumBal.TabIndex = 10
        Me.chkSumBal.Text = "显示本期合计"
        '
        'chkYtdBal
        '
        Me.chkYtdBal.Checked = True
        Me.chkYtdBal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkYtdBal.Location = New System.Drawing.Point(149, 172)
        Me.chkYtdBal.Name = "chkYtdBal"
        Me.chkYtdBal.Size = New System.Drawing.Size(128, 24)
        Me.chkYtdBal.TabIndex = 12
        Me.chkYtdBal.Text = "显示本年累计"
        '
        'chkShowSub
        '
        Me.chkShowSub.Checked = True
        Me.chkShowSub.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowSub.Location = New System.Drawing.Point(149, 197)
        Me.chkShowSub.Name = "chkShowSub"
        Me.chkShowSub.Size = New System.Drawing.Size(128, 24)
        Me.chkShowSub.TabIndex = 13
        Me.chkShowSub.Text = "显示明细记录"
        '
        'dlgBClFilter
        '
        Me.AcceptButton = Me.btnEnter
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(296, 311)
        Me.Controls.Add(Me.chkShowSub)
        Me.Controls.Add(Me.chkYtdBal)
        Me.Controls.Add(Me.chkSumBal)
        Me.Controls.Add(Me.chkShowDBal)
        Me.Controls.Add(Me.chkShowBeg)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkShowBal0)
        Me.Controls.Add(Me.GBPeriod)
        Me.Controls.Add(Me.chkDisplayMoney)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.Butexit)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgBClFilter"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "过滤条件"
        Me.GBPeriod.ResumeLayout(False)
        CType(Me.NumUpDoPeriod1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUpDoPeriod2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUpDoYear1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUpDoYear2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
