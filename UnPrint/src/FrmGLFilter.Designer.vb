<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmGLFilter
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
	Private components As System.ComponentModel.IContainer
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents GBPeriod As System.Windows.Forms.GroupBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents Label11 As System.Windows.Forms.Label
	Friend WithEvents cbCury As System.Windows.Forms.ComboBox
	Friend WithEvents Butexit As System.Windows.Forms.Button
	Friend WithEvents btnEnter As System.Windows.Forms.Button
	Friend WithEvents chkAmount As System.Windows.Forms.CheckBox
	Friend WithEvents chkPrintByPage As System.Windows.Forms.CheckBox
	Friend WithEvents btnLookStartAcct As System.Windows.Forms.Button
	Friend WithEvents btnLookEndAcct As System.Windows.Forms.Button
	Friend WithEvents NumUpDoLevenl1 As System.Windows.Forms.NumericUpDown
	Friend WithEvents chkObj As System.Windows.Forms.CheckBox
	Friend WithEvents NumUpDoLevenl2 As System.Windows.Forms.NumericUpDown
	Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cbStartAcct As System.Windows.Forms.ComboBox
	Friend WithEvents cbEndAcct As System.Windows.Forms.ComboBox
	Friend WithEvents NumUpDoYear2 As System.Windows.Forms.NumericUpDown
	Friend WithEvents NumUpDoPeriod1 As System.Windows.Forms.NumericUpDown
	Friend WithEvents NumUpDoPeriod2 As System.Windows.Forms.NumericUpDown
	Friend WithEvents NumUpDoYear1 As System.Windows.Forms.NumericUpDown
	Friend WithEvents chkShowBal0 As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGLFilter))
        Me.GBPeriod = New System.Windows.Forms.GroupBox()
        Me.NumUpDoPeriod1 = New System.Windows.Forms.NumericUpDown()
        Me.NumUpDoPeriod2 = New System.Windows.Forms.NumericUpDown()
        Me.NumUpDoYear1 = New System.Windows.Forms.NumericUpDown()
        Me.NumUpDoYear2 = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.NumUpDoLevenl2 = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.NumUpDoLevenl1 = New System.Windows.Forms.NumericUpDown()
        Me.btnLookEndAcct = New System.Windows.Forms.Button()
        Me.btnLookStartAcct = New System.Windows.Forms.Button()
        Me.cbCury = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cbEndAcct = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cbStartAcct = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Butexit = New System.Windows.Forms.Button()
        Me.btnEnter = New System.Windows.Forms.Button()
        Me.chkAmount = New System.Windows.Forms.CheckBox()
        Me.chkPrintByPage = New System.Windows.Forms.CheckBox()
        Me.chkObj = New System.Windows.Forms.CheckBox()
        Me.chkShowBal0 = New System.Windows.Forms.CheckBox()
        Me.GBPeriod.SuspendLayout()
        CType(Me.NumUpDoPeriod1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUpDoPeriod2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUpDoYear1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUpDoYear2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.NumUpDoLevenl2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUpDoLevenl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GBPeriod
        '
        Me.GBPeriod.Controls.Add(Me.NumUpDoPeriod1)
        Me.GBPeriod.Controls.Add(Me.NumUpDoPeriod2)
        Me.GBPeriod.Controls.Add(Me.NumUpDoYear1)
        Me.GBPeriod.Controls.Add(Me.NumUpDoYear2)
        Me.GBPeriod.Controls.Add(Me.Label5)
        Me.GBPeriod.Controls.Add(Me.Label6)
        Me.GBPeriod.Controls.Add(Me.Label4)
        Me.GBPeriod.Controls.Add(Me.Label2)
        Me.GBPeriod.Controls.Add(Me.Label1)
        Me.GBPeriod.Controls.Add(Me.Label3)
        Me.GBPeriod.Location = New System.Drawing.Point(9, 0)
        Me.GBPeriod.Name = "GBPeriod"
        Me.GBPeriod.Size = New System.Drawing.Size(264, 80)
        Me.GBPeriod.TabIndex = 40
        Me.GBPeriod.TabStop = False
        '
        'NumUpDoPeriod1
        '
        Me.NumUpDoPeriod1.BackColor = System.Drawing.Color.White
        Me.NumUpDoPeriod1.Location = New System.Drawing.Point(182, 16)
        Me.NumUpDoPeriod1.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.NumUpDoPeriod1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumUpDoPeriod1.Name = "NumUpDoPeriod1"
        Me.NumUpDoPeriod1.Size = New System.Drawing.Size(40, 21)
        Me.NumUpDoPeriod1.TabIndex = 57
        Me.NumUpDoPeriod1.Tag = "1"
        Me.NumUpDoPeriod1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoPeriod1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumUpDoPeriod2
        '
        Me.NumUpDoPeriod2.BackColor = System.Drawing.Color.White
        Me.NumUpDoPeriod2.Location = New System.Drawing.Point(182, 49)
        Me.NumUpDoPeriod2.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.NumUpDoPeriod2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumUpDoPeriod2.Name = "NumUpDoPeriod2"
        Me.NumUpDoPeriod2.Size = New System.Drawing.Size(40, 21)
        Me.NumUpDoPeriod2.TabIndex = 56
        Me.NumUpDoPeriod2.Tag = "2"
        Me.NumUpDoPeriod2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoPeriod2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumUpDoYear1
        '
        Me.NumUpDoYear1.BackColor = System.Drawing.Color.White
        Me.NumUpDoYear1.Location = New System.Drawing.Point(96, 16)
        Me.NumUpDoYear1.Maximum = New Decimal(New Integer() {2099, 0, 0, 0})
        Me.NumUpDoYear1.Minimum = New Decimal(New Integer() {1998, 0, 0, 0})
        Me.NumUpDoYear1.Name = "NumUpDoYear1"
        Me.NumUpDoYear1.Size = New System.Drawing.Size(48, 21)
        Me.NumUpDoYear1.TabIndex = 55
        Me.NumUpDoYear1.Tag = "3"
        Me.NumUpDoYear1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoYear1.Value = New Decimal(New Integer() {1998, 0, 0, 0})
        '
        'NumUpDoYear2
        '
        Me.NumUpDoYear2.BackColor = System.Drawing.Color.White
        Me.NumUpDoYear2.Location = New System.Drawing.Point(96, 49)
        Me.NumUpDoYear2.Maximum = New Decimal(New Integer() {2099, 0, 0, 0})
        Me.NumUpDoYear2.Minimum = New Decimal(New Integer() {1998, 0, 0, 0})
        Me.NumUpDoYear2.Name = "NumUpDoYear2"
        Me.NumUpDoYear2.Size = New System.Drawing.Size(48, 21)
        Me.NumUpDoYear2.TabIndex = 54
        Me.NumUpDoYear2.Tag = "4"
        Me.NumUpDoYear2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoYear2.Value = New Decimal(New Integer() {1998, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(228, 54)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 16)
        Me.Label5.TabIndex = 53
        Me.Label5.Text = "期"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(228, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(24, 16)
        Me.Label6.TabIndex = 50
        Me.Label6.Text = "期"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 49)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 47
        Me.Label4.Text = "至："
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(152, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 16)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "年"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(152, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 16)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "年"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "会计期间："
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.NumUpDoLevenl2)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.NumUpDoLevenl1)
        Me.GroupBox1.Controls.Add(Me.btnLookEndAcct)
        Me.GroupBox1.Controls.Add(Me.btnLookStartAcct)
        Me.GroupBox1.Controls.Add(Me.cbCury)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.cbEndAcct)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.cbStartAcct)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 80)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(264, 120)
        Me.GroupBox1.TabIndex = 41
        Me.GroupBox1.TabStop = False
        '
        'NumUpDoLevenl2
        '
        Me.NumUpDoLevenl2.BackColor = System.Drawing.Color.White
        Me.NumUpDoLevenl2.Location = New System.Drawing.Point(192, 13)
        Me.NumUpDoLevenl2.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumUpDoLevenl2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumUpDoLevenl2.Name = "NumUpDoLevenl2"
        Me.NumUpDoLevenl2.ReadOnly = True
        Me.NumUpDoLevenl2.Size = New System.Drawing.Size(48, 21)
        Me.NumUpDoLevenl2.TabIndex = 6
        Me.NumUpDoLevenl2.Tag = "2"
        Me.NumUpDoLevenl2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoLevenl2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(152, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(24, 16)
        Me.Label7.TabIndex = 62
        Me.Label7.Text = "至"
        '
        'NumUpDoLevenl1
        '
        Me.NumUpDoLevenl1.BackColor = System.Drawing.Color.White
        Me.NumUpDoLevenl1.Location = New System.Drawing.Point(96, 13)
        Me.NumUpDoLevenl1.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumUpDoLevenl1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumUpDoLevenl1.Name = "NumUpDoLevenl1"
        Me.NumUpDoLevenl1.ReadOnly = True
        Me.NumUpDoLevenl1.Size = New System.Drawing.Size(48, 21)
        Me.NumUpDoLevenl1.TabIndex = 5
        Me.NumUpDoLevenl1.Tag = "1"
        Me.NumUpDoLevenl1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoLevenl1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btnLookEndAcct
        '
        Me.btnLookEndAcct.Image = CType(resources.GetObject("btnLookEndAcct.Image"), System.Drawing.Image)
        Me.btnLookEndAcct.Location = New System.Drawing.Point(216, 69)
        Me.btnLookEndAcct.Name = "btnLookEndAcct"
        Me.btnLookEndAcct.Size = New System.Drawing.Size(24, 20)
        Me.btnLookEndAcct.TabIndex = 10
        '
        'btnLookStartAcct
        '
        Me.btnLookStartAcct.Image = CType(resources.GetObject("btnLookStartAcct.Image"), System.Drawing.Image)
        Me.btnLookStartAcct.Location = New System.Drawing.Point(216, 45)
        Me.btnLookStartAcct.Name = "btnLookStartAcct"
        Me.btnLookStartAcct.Size = New System.Drawing.Size(24, 20)
        Me.btnLookStartAcct.TabIndex = 8
        '
        'cbCury
        '
        Me.cbCury.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCury.Location = New System.Drawing.Point(96, 93)
        Me.cbCury.Name = "cbCury"
        Me.cbCury.Size = New System.Drawing.Size(144, 20)
        Me.cbCury.TabIndex = 11
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(16, 96)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(64, 16)
        Me.Label11.TabIndex = 60
        Me.Label11.Text = "币别："
        '
        'cbEndAcct
        '
        Me.cbEndAcct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbEndAcct.Location = New System.Drawing.Point(96, 69)
        Me.cbEndAcct.Name = "cbEndAcct"
        Me.cbEndAcct.Size = New System.Drawing.Size(144, 20)
        Me.cbEndAcct.TabIndex = 9
        Me.cbEndAcct.Tag = "2"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(16, 69)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(64, 16)
        Me.Label10.TabIndex = 58
        Me.Label10.Text = "至："
        '
        'cbStartAcct
        '
        Me.cbStartAcct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbStartAcct.Location = New System.Drawing.Point(96, 45)
        Me.cbStartAcct.Name = "cbStartAcct"
        Me.cbStartAcct.Size = New System.Drawing.Size(144, 20)
        Me.cbStartAcct.TabIndex = 7
        Me.cbStartAcct.Tag = "1"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(16, 45)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 16)
        Me.Label9.TabIndex = 56
        Me.Label9.Text = "科目代码："
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 15)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 16)
        Me.Label8.TabIndex = 50
        Me.Label8.Text = "科目级别："
        '
        'Butexit
        '
        Me.Butexit.Location = New System.Drawing.Point(209, 269)
        Me.Butexit.Name = "Butexit"
        Me.Butexit.Size = New System.Drawing.Size(64, 24)
        Me.Butexit.TabIndex = 16
        Me.Butexit.Text = "取消(&C)"
        '
        'btnEnter
        '
        Me.btnEnter.Location = New System.Drawing.Point(209, 229)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(64, 24)
        Me.btnEnter.TabIndex = 15
        Me.btnEnter.Text = "确定(&O)"
        '
        'chkAmount
        '
        Me.chkAmount.Checked = True
        Me.chkAmount.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAmount.Location = New System.Drawing.Point(9, 206)
        Me.chkAmount.Name = "chkAmount"
        Me.chkAmount.Size = New System.Drawing.Size(160, 24)
        Me.chkAmount.TabIndex = 17
        Me.chkAmount.Text = "无发生额不显示"
        '
        'chkPrintByPage
        '
        Me.chkPrintByPage.Location = New System.Drawing.Point(9, 278)
        Me.chkPrintByPage.Name = "chkPrintByPage"
        Me.chkPrintByPage.Size = New System.Drawing.Size(160, 24)
        Me.chkPrintByPage.TabIndex = 19
        Me.chkPrintByPage.Text = "按科目分页打印"
        '
        'chkObj
        '
        Me.chkObj.Location = New System.Drawing.Point(9, 254)
        Me.chkObj.Name = "chkObj"
        Me.chkObj.Size = New System.Drawing.Size(127, 24)
        Me.chkObj.TabIndex = 18
        Me.chkObj.Text = "显示核算项目明细"
        '
        'chkShowBal0
        '
        Me.chkShowBal0.Location = New System.Drawing.Point(9, 230)
        Me.chkShowBal0.Name = "chkShowBal0"
        Me.chkShowBal0.Size = New System.Drawing.Size(160, 24)
        Me.chkShowBal0.TabIndex = 42
        Me.chkShowBal0.Text = "余额为零时显示"
        '
        'FrmGLFilter
        '
        Me.AcceptButton = Me.btnEnter
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(282, 306)
        Me.Controls.Add(Me.chkShowBal0)
        Me.Controls.Add(Me.chkObj)
        Me.Controls.Add(Me.chkPrintByPage)
        Me.Controls.Add(Me.chkAmount)
        Me.Controls.Add(Me.Butexit)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GBPeriod)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmGLFilter"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "总分类账"
        Me.GBPeriod.ResumeLayout(False)
        CType(Me.NumUpDoPeriod1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUpDoPeriod2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUpDoYear1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUpDoYear2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.NumUpDoLevenl2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUpDoLevenl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
