Partial Class dlgSLFilter
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSLFilter))
        Me.chkOnlyShowDC = New System.Windows.Forms.CheckBox
        Me.grbSub = New System.Windows.Forms.GroupBox
        Me.NumUpDoLevenl1 = New System.Windows.Forms.NumericUpDown
        Me.rbtShowAcctAll = New System.Windows.Forms.RadioButton
        Me.rbtShowSubAcct = New System.Windows.Forms.RadioButton
        Me.rbtLevenl = New System.Windows.Forms.RadioButton
        Me.labto = New System.Windows.Forms.Label
        Me.NumUpDoLevenl2 = New System.Windows.Forms.NumericUpDown
        Me.btnEnter = New System.Windows.Forms.Button
        Me.Butexit = New System.Windows.Forms.Button
        Me.chkShowAcctID2 = New System.Windows.Forms.CheckBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GBPeriod = New System.Windows.Forms.GroupBox
        Me.NumUpDoPeriod1 = New System.Windows.Forms.NumericUpDown
        Me.NumUpDoPeriod2 = New System.Windows.Forms.NumericUpDown
        Me.NumUpDoYear1 = New System.Windows.Forms.NumericUpDown
        Me.NumUpDoYear2 = New System.Windows.Forms.NumericUpDown
        Me.txtEndAcct = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtStartAcct = New System.Windows.Forms.TextBox
        Me.btnLookEndAcct = New System.Windows.Forms.Button
        Me.btnLookStartAcct = New System.Windows.Forms.Button
        Me.cbEndAcct = New System.Windows.Forms.ComboBox
        Me.lblEndAcct = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.cbStartAcct = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblStartAcct = New System.Windows.Forms.Label
        Me.cbCury = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.grbxItem = New System.Windows.Forms.GroupBox
        Me.btnEndItem = New System.Windows.Forms.Button
        Me.btnStartItem = New System.Windows.Forms.Button
        Me.cbItemEndID = New System.Windows.Forms.ComboBox
        Me.cbItemStartID = New System.Windows.Forms.ComboBox
        Me.labEnditemID = New System.Windows.Forms.Label
        Me.labStartitemID = New System.Windows.Forms.Label
        Me.labItemClass = New System.Windows.Forms.Label
        Me.cbItemClass = New System.Windows.Forms.ComboBox
        Me.chkShowItem = New System.Windows.Forms.CheckBox
        Me.chkShowSubAcct = New System.Windows.Forms.CheckBox
        Me.chkShowBal0 = New System.Windows.Forms.CheckBox
        Me.chkDisplayMoney = New System.Windows.Forms.CheckBox
        Me.grbSub.SuspendLayout()
        CType(Me.NumUpDoLevenl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUpDoLevenl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GBPeriod.SuspendLayout()
        CType(Me.NumUpDoPeriod1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUpDoPeriod2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUpDoYear1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUpDoYear2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.grbxItem.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkOnlyShowDC
        '
        Me.chkOnlyShowDC.Checked = True
        Me.chkOnlyShowDC.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOnlyShowDC.Location = New System.Drawing.Point(9, 247)
        Me.chkOnlyShowDC.Name = "chkOnlyShowDC"
        Me.chkOnlyShowDC.Size = New System.Drawing.Size(112, 24)
        Me.chkOnlyShowDC.TabIndex = 11
        Me.chkOnlyShowDC.Text = "无发生额不显示"
        '
        'grbSub
        '
        Me.grbSub.Controls.Add(Me.NumUpDoLevenl1)
        Me.grbSub.Controls.Add(Me.rbtShowAcctAll)
        Me.grbSub.Controls.Add(Me.rbtShowSubAcct)
        Me.grbSub.Controls.Add(Me.rbtLevenl)
        Me.grbSub.Controls.Add(Me.labto)
        Me.grbSub.Controls.Add(Me.NumUpDoLevenl2)
        Me.grbSub.Location = New System.Drawing.Point(9, 150)
        Me.grbSub.Name = "grbSub"
        Me.grbSub.Size = New System.Drawing.Size(248, 91)
        Me.grbSub.TabIndex = 77
        Me.grbSub.TabStop = False
        '
        'NumUpDoLevenl1
        '
        Me.NumUpDoLevenl1.BackColor = System.Drawing.Color.White
        Me.NumUpDoLevenl1.Enabled = False
        Me.NumUpDoLevenl1.Location = New System.Drawing.Point(107, 63)
        Me.NumUpDoLevenl1.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumUpDoLevenl1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumUpDoLevenl1.Name = "NumUpDoLevenl1"
        Me.NumUpDoLevenl1.ReadOnly = True
        Me.NumUpDoLevenl1.Size = New System.Drawing.Size(40, 21)
        Me.NumUpDoLevenl1.TabIndex = 70
        Me.NumUpDoLevenl1.Tag = "1"
        Me.NumUpDoLevenl1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoLevenl1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'rbtShowAcctAll
        '
        Me.rbtShowAcctAll.AutoSize = True
        Me.rbtShowAcctAll.Location = New System.Drawing.Point(18, 41)
        Me.rbtShowAcctAll.Name = "rbtShowAcctAll"
        Me.rbtShowAcctAll.Size = New System.Drawing.Size(95, 16)
        Me.rbtShowAcctAll.TabIndex = 69
        Me.rbtShowAcctAll.Text = "显示全部科目"
        Me.rbtShowAcctAll.UseVisualStyleBackColor = True
        '
        'rbtShowSubAcct
        '
        Me.rbtShowSubAcct.AutoSize = True
        Me.rbtShowSubAcct.Checked = True
        Me.rbtShowSubAcct.Location = New System.Drawing.Point(18, 17)
        Me.rbtShowSubAcct.Name = "rbtShowSubAcct"
        Me.rbtShowSubAcct.Size = New System.Drawing.Size(107, 16)
        Me.rbtShowSubAcct.TabIndex = 68
        Me.rbtShowSubAcct.TabStop = True
        Me.rbtShowSubAcct.Text = "显示最明细科目"
        Me.rbtShowSubAcct.UseVisualStyleBackColor = True
        '
        'rbtLevenl
        '
        Me.rbtLevenl.AutoSize = True
        Me.rbtLevenl.Location = New System.Drawing.Point(18, 65)
        Me.rbtLevenl.Name = "rbtLevenl"
        Me.rbtLevenl.Size = New System.Drawing.Size(83, 16)
        Me.rbtLevenl.TabIndex = 67
        Me.rbtLevenl.Text = "科目级别："
        Me.rbtLevenl.UseVisualStyleBackColor = True
        '
        'labto
        '
        Me.labto.Enabled = False
        Me.labto.Location = New System.Drawing.Point(153, 68)
        Me.labto.Name = "labto"
        Me.labto.Size = New System.Drawing.Size(20, 16)
        Me.labto.TabIndex = 66
        Me.labto.Text = "至"
        '
        'NumUpDoLevenl2
        '
        Me.NumUpDoLevenl2.BackColor = System.Drawing.Color.White
        Me.NumUpDoLevenl2.Enabled = False
        Me.NumUpDoLevenl2.Location = New System.Drawing.Point(179, 63)
        Me.NumUpDoLevenl2.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumUpDoLevenl2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumUpDoLevenl2.Name = "NumUpDoLevenl2"
        Me.NumUpDoLevenl2.ReadOnly = True
        Me.NumUpDoLevenl2.Size = New System.Drawing.Size(40, 21)
        Me.NumUpDoLevenl2.TabIndex = 64
        Me.NumUpDoLevenl2.Tag = "2"
        Me.NumUpDoLevenl2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoLevenl2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btnEnter
        '
        Me.btnEnter.Location = New System.Drawing.Point(114, 331)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(64, 24)
        Me.btnEnter.TabIndex = 12
        Me.btnEnter.Text = "确定(&O)"
        '
        'Butexit
        '
        Me.Butexit.Location = New System.Drawing.Point(213, 331)
        Me.Butexit.Name = "Butexit"
        Me.Butexit.Size = New System.Drawing.Size(64, 24)
        Me.Butexit.TabIndex = 13
        Me.Butexit.Text = "取消(&C)"
        '
        'chkShowAcctID2
        '
        Me.chkShowAcctID2.Location = New System.Drawing.Point(9, 272)
        Me.chkShowAcctID2.Name = "chkShowAcctID2"
        Me.chkShowAcctID2.Size = New System.Drawing.Size(178, 23)
        Me.chkShowAcctID2.TabIndex = 79
        Me.chkShowAcctID2.Text = "显示所有明细账的对方科目"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(7, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(274, 325)
        Me.TabControl1.TabIndex = 80
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GBPeriod)
        Me.TabPage1.Controls.Add(Me.chkShowAcctID2)
        Me.TabPage1.Controls.Add(Me.grbSub)
        Me.TabPage1.Controls.Add(Me.chkOnlyShowDC)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(266, 300)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "条件"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GBPeriod
        '
        Me.GBPeriod.Controls.Add(Me.NumUpDoPeriod1)
        Me.GBPeriod.Controls.Add(Me.NumUpDoPeriod2)
        Me.GBPeriod.Controls.Add(Me.NumUpDoYear1)
        Me.GBPeriod.Controls.Add(Me.NumUpDoYear2)
        Me.GBPeriod.Controls.Add(Me.txtEndAcct)
        Me.GBPeriod.Controls.Add(Me.Label4)
        Me.GBPeriod.Controls.Add(Me.txtStartAcct)
        Me.GBPeriod.Controls.Add(Me.btnLookEndAcct)
        Me.GBPeriod.Controls.Add(Me.btnLookStartAcct)
        Me.GBPeriod.Controls.Add(Me.cbEndAcct)
        Me.GBPeriod.Controls.Add(Me.lblEndAcct)
        Me.GBPeriod.Controls.Add(Me.Label5)
        Me.GBPeriod.Controls.Add(Me.cbStartAcct)
        Me.GBPeriod.Controls.Add(Me.Label2)
        Me.GBPeriod.Controls.Add(Me.lblStartAcct)
        Me.GBPeriod.Controls.Add(Me.cbCury)
        Me.GBPeriod.Controls.Add(Me.Label11)
        Me.GBPeriod.Controls.Add(Me.Label6)
        Me.GBPeriod.Controls.Add(Me.Label1)
        Me.GBPeriod.Controls.Add(Me.Label3)
        Me.GBPeriod.Location = New System.Drawing.Point(9, 3)
        Me.GBPeriod.Name = "GBPeriod"
        Me.GBPeriod.Size = New System.Drawing.Size(248, 147)
        Me.GBPeriod.TabIndex = 78
        Me.GBPeriod.TabStop = False
        '
        'NumUpDoPeriod1
        '
        Me.NumUpDoPeriod1.BackColor = System.Drawing.Color.White
        Me.NumUpDoPeriod1.Location = New System.Drawing.Point(170, 13)
        Me.NumUpDoPeriod1.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.NumUpDoPeriod1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumUpDoPeriod1.Name = "NumUpDoPeriod1"
        Me.NumUpDoPeriod1.Size = New System.Drawing.Size(40, 21)
        Me.NumUpDoPeriod1.TabIndex = 97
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
        Me.NumUpDoPeriod2.TabIndex = 96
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
        Me.NumUpDoYear1.TabIndex = 95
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
        Me.NumUpDoYear2.TabIndex = 94
        Me.NumUpDoYear2.Tag = "4"
        Me.NumUpDoYear2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoYear2.Value = New Decimal(New Integer() {1998, 0, 0, 0})
        '
        'txtEndAcct
        '
        Me.txtEndAcct.BackColor = System.Drawing.Color.White
        Me.txtEndAcct.Enabled = False
        Me.txtEndAcct.Location = New System.Drawing.Point(96, 120)
        Me.txtEndAcct.Name = "txtEndAcct"
        Me.txtEndAcct.Size = New System.Drawing.Size(120, 21)
        Me.txtEndAcct.TabIndex = 68
        Me.txtEndAcct.Visible = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(216, 18)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 16)
        Me.Label4.TabIndex = 93
        Me.Label4.Text = "期"
        '
        'txtStartAcct
        '
        Me.txtStartAcct.BackColor = System.Drawing.Color.White
        Me.txtStartAcct.Enabled = False
        Me.txtStartAcct.Location = New System.Drawing.Point(96, 93)
        Me.txtStartAcct.Name = "txtStartAcct"
        Me.txtStartAcct.Size = New System.Drawing.Size(120, 21)
        Me.txtStartAcct.TabIndex = 67
        Me.txtStartAcct.Visible = False
        '
        'btnLookEndAcct
        '
        Me.btnLookEndAcct.Image = CType(resources.GetObject("btnLookEndAcct.Image"), System.Drawing.Image)
        Me.btnLookEndAcct.Location = New System.Drawing.Point(200, 120)
        Me.btnLookEndAcct.Name = "btnLookEndAcct"
        Me.btnLookEndAcct.Size = New System.Drawing.Size(24, 20)
        Me.btnLookEndAcct.TabIndex = 9
        '
        'btnLookStartAcct
        '
        Me.btnLookStartAcct.Image = CType(resources.GetObject("btnLookStartAcct.Image"), System.Drawing.Image)
        Me.btnLookStartAcct.Location = New System.Drawing.Point(200, 92)
        Me.btnLookStartAcct.Name = "btnLookStartAcct"
        Me.btnLookStartAcct.Size = New System.Drawing.Size(24, 20)
        Me.btnLookStartAcct.TabIndex = 7
        '
        'cbEndAcct
        '
        Me.cbEndAcct.BackColor = System.Drawing.Color.White
        Me.cbEndAcct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbEndAcct.Location = New System.Drawing.Point(96, 120)
        Me.cbEndAcct.Name = "cbEndAcct"
        Me.cbEndAcct.Size = New System.Drawing.Size(120, 20)
        Me.cbEndAcct.TabIndex = 8
        Me.cbEndAcct.Tag = "2"
        '
        'lblEndAcct
        '
        Me.lblEndAcct.Location = New System.Drawing.Point(16, 116)
        Me.lblEndAcct.Name = "lblEndAcct"
        Me.lblEndAcct.Size = New System.Drawing.Size(32, 16)
        Me.lblEndAcct.TabIndex = 58
        Me.lblEndAcct.Text = "至："
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(216, 45)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 16)
        Me.Label5.TabIndex = 73
        Me.Label5.Text = "期"
        '
        'cbStartAcct
        '
        Me.cbStartAcct.BackColor = System.Drawing.Color.White
        Me.cbStartAcct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbStartAcct.Location = New System.Drawing.Point(96, 92)
        Me.cbStartAcct.Name = "cbStartAcct"
        Me.cbStartAcct.Size = New System.Drawing.Size(120, 20)
        Me.cbStartAcct.TabIndex = 6
        Me.cbStartAcct.Tag = "1"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(149, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 16)
        Me.Label2.TabIndex = 72
        Me.Label2.Text = "年"
        '
        'lblStartAcct
        '
        Me.lblStartAcct.Location = New System.Drawing.Point(16, 91)
        Me.lblStartAcct.Name = "lblStartAcct"
        Me.lblStartAcct.Size = New System.Drawing.Size(72, 16)
        Me.lblStartAcct.TabIndex = 56
        Me.lblStartAcct.Text = "科目代码："
        '
        'cbCury
        '
        Me.cbCury.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCury.Location = New System.Drawing.Point(96, 67)
        Me.cbCury.Name = "cbCury"
        Me.cbCury.Size = New System.Drawing.Size(120, 20)
        Me.cbCury.TabIndex = 5
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(16, 66)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 16)
        Me.Label11.TabIndex = 71
        Me.Label11.Text = "币别："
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
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.chkShowBal0)
        Me.TabPage2.Controls.Add(Me.chkDisplayMoney)
        Me.TabPage2.Controls.Add(Me.chkShowSubAcct)
        Me.TabPage2.Controls.Add(Me.grbxItem)
        Me.TabPage2.Controls.Add(Me.chkShowItem)
        Me.TabPage2.Location = New System.Drawing.Point(4, 21)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(266, 300)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "高级"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'grbxItem
        '
        Me.grbxItem.Controls.Add(Me.btnEndItem)
        Me.grbxItem.Controls.Add(Me.btnStartItem)
        Me.grbxItem.Controls.Add(Me.cbItemEndID)
        Me.grbxItem.Controls.Add(Me.cbItemStartID)
        Me.grbxItem.Controls.Add(Me.labEnditemID)
        Me.grbxItem.Controls.Add(Me.labStartitemID)
        Me.grbxItem.Controls.Add(Me.labItemClass)
        Me.grbxItem.Controls.Add(Me.cbItemClass)
        Me.grbxItem.Location = New System.Drawing.Point(18, 84)
        Me.grbxItem.Name = "grbxItem"
        Me.grbxItem.Size = New System.Drawing.Size(228, 114)
        Me.grbxItem.TabIndex = 81
        Me.grbxItem.TabStop = False
        Me.grbxItem.Text = "单核算项目过滤条件"
        '
        'btnEndItem
        '
        Me.btnEndItem.Enabled = False
        Me.btnEndItem.Image = CType(resources.GetObject("btnEndItem.Image"), System.Drawing.Image)
        Me.btnEndItem.Location = New System.Drawing.Point(182, 85)
        Me.btnEndItem.Name = "btnEndItem"
        Me.btnEndItem.Size = New System.Drawing.Size(24, 20)
        Me.btnEndItem.TabIndex = 78
        '
        'btnStartItem
        '
        Me.btnStartItem.Enabled = False
        Me.btnStartItem.Image = CType(resources.GetObject("btnStartItem.Image"), System.Drawing.Image)
        Me.btnStartItem.Location = New System.Drawing.Point(182, 56)
        Me.btnStartItem.Name = "btnStartItem"
        Me.btnStartItem.Size = New System.Drawing.Size(24, 20)
        Me.btnStartItem.TabIndex = 77
        '
        'cbItemEndID
        '
        Me.cbItemEndID.BackColor = System.Drawing.Color.White
        Me.cbItemEndID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbItemEndID.Enabled = False
        Me.cbItemEndID.Location = New System.Drawing.Point(80, 85)
        Me.cbItemEndID.Name = "cbItemEndID"
        Me.cbItemEndID.Size = New System.Drawing.Size(105, 20)
        Me.cbItemEndID.TabIndex = 76
        Me.cbItemEndID.Tag = "2"
        '
        'cbItemStartID
        '
        Me.cbItemStartID.BackColor = System.Drawing.Color.White
        Me.cbItemStartID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbItemStartID.Enabled = False
        Me.cbItemStartID.Location = New System.Drawing.Point(80, 56)
        Me.cbItemStartID.Name = "cbItemStartID"
        Me.cbItemStartID.Size = New System.Drawing.Size(105, 20)
        Me.cbItemStartID.TabIndex = 75
        Me.cbItemStartID.Tag = "1"
        '
        'labEnditemID
        '
        Me.labEnditemID.Location = New System.Drawing.Point(6, 86)
        Me.labEnditemID.Name = "labEnditemID"
        Me.labEnditemID.Size = New System.Drawing.Size(32, 16)
        Me.labEnditemID.TabIndex = 74
        Me.labEnditemID.Text = "至："
        '
        'labStartitemID
        '
        Me.labStartitemID.Location = New System.Drawing.Point(6, 61)
        Me.labStartitemID.Name = "labStartitemID"
        Me.labStartitemID.Size = New System.Drawing.Size(72, 16)
        Me.labStartitemID.TabIndex = 73
        Me.labStartitemID.Text = "项目代码："
        '
        'labItemClass
        '
        Me.labItemClass.Location = New System.Drawing.Point(6, 31)
        Me.labItemClass.Name = "labItemClass"
        Me.labItemClass.Size = New System.Drawing.Size(68, 16)
        Me.labItemClass.TabIndex = 72
        Me.labItemClass.Text = "项目类别："
        '
        'cbItemClass
        '
        Me.cbItemClass.BackColor = System.Drawing.Color.White
        Me.cbItemClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbItemClass.Enabled = False
        Me.cbItemClass.Location = New System.Drawing.Point(80, 27)
        Me.cbItemClass.Name = "cbItemClass"
        Me.cbItemClass.Size = New System.Drawing.Size(126, 20)
        Me.cbItemClass.TabIndex = 6
        '
        'chkShowItem
        '
        Me.chkShowItem.Location = New System.Drawing.Point(18, 54)
        Me.chkShowItem.Name = "chkShowItem"
        Me.chkShowItem.Size = New System.Drawing.Size(129, 24)
        Me.chkShowItem.TabIndex = 80
        Me.chkShowItem.Text = "显示核算项目明细"
        '
        'chkShowSubAcct
        '
        Me.chkShowSubAcct.Checked = True
        Me.chkShowSubAcct.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowSubAcct.Location = New System.Drawing.Point(123, 6)
        Me.chkShowSubAcct.Name = "chkShowSubAcct"
        Me.chkShowSubAcct.Size = New System.Drawing.Size(123, 24)
        Me.chkShowSubAcct.TabIndex = 82
        Me.chkShowSubAcct.Text = "显示详细明细数据"
        '
        'chkShowBal0
        '
        Me.chkShowBal0.Location = New System.Drawing.Point(18, 30)
        Me.chkShowBal0.Name = "chkShowBal0"
        Me.chkShowBal0.Size = New System.Drawing.Size(114, 24)
        Me.chkShowBal0.TabIndex = 84
        Me.chkShowBal0.Text = "余额为零时显示"
        '
        'chkDisplayMoney
        '
        Me.chkDisplayMoney.Checked = True
        Me.chkDisplayMoney.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDisplayMoney.Location = New System.Drawing.Point(18, 6)
        Me.chkDisplayMoney.Name = "chkDisplayMoney"
        Me.chkDisplayMoney.Size = New System.Drawing.Size(99, 24)
        Me.chkDisplayMoney.TabIndex = 83
        Me.chkDisplayMoney.Text = "逐笔显示余额"
        '
        'dlgSLFilter
        '
        Me.AcceptButton = Me.btnEnter
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(289, 362)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.Butexit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSLFilter"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "过滤条件"
        Me.grbSub.ResumeLayout(False)
        Me.grbSub.PerformLayout()
        CType(Me.NumUpDoLevenl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUpDoLevenl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GBPeriod.ResumeLayout(False)
        Me.GBPeriod.PerformLayout()
        CType(Me.NumUpDoPeriod1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUpDoPeriod2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUpDoYear1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUpDoYear2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.grbxItem.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents NumUpDoLevenl2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents rbtShowAcctAll As System.Windows.Forms.RadioButton
    Friend WithEvents rbtShowSubAcct As System.Windows.Forms.RadioButton
    Friend WithEvents rbtLevenl As System.Windows.Forms.RadioButton
    Friend WithEvents NumUpDoLevenl1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkShowAcctID2 As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cbCury As System.Windows.Forms.ComboBox
    Friend WithEvents lblStartAcct As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbStartAcct As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblEndAcct As System.Windows.Forms.Label
    Friend WithEvents cbEndAcct As System.Windows.Forms.ComboBox
    Friend WithEvents btnLookStartAcct As System.Windows.Forms.Button
    Friend WithEvents btnLookEndAcct As System.Windows.Forms.Button
    Friend WithEvents txtStartAcct As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtEndAcct As System.Windows.Forms.TextBox
    Friend WithEvents GBPeriod As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowItem As System.Windows.Forms.CheckBox
    Friend WithEvents grbxItem As System.Windows.Forms.GroupBox
    Friend WithEvents cbItemEndID As System.Windows.Forms.ComboBox
    Friend WithEvents cbItemStartID As System.Windows.Forms.ComboBox
    Friend WithEvents labEnditemID As System.Windows.Forms.Label
    Friend WithEvents labStartitemID As System.Windows.Forms.Label
    Friend WithEvents labItemClass As System.Windows.Forms.Label
    Friend WithEvents cbItemClass As System.Windows.Forms.ComboBox
    Friend WithEvents btnEndItem As System.Windows.Forms.Button
    Friend WithEvents btnStartItem As System.Windows.Forms.Button
    Friend WithEvents NumUpDoPeriod1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUpDoPeriod2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUpDoYear1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUpDoYear2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkOnlyShowDC As System.Windows.Forms.CheckBox
    Friend WithEvents grbSub As System.Windows.Forms.GroupBox
    Friend WithEvents btnEnter As System.Windows.Forms.Button
    Friend WithEvents labto As System.Windows.Forms.Label
    Friend WithEvents Butexit As System.Windows.Forms.Button
    Friend WithEvents chkShowSubAcct As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowBal0 As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisplayMoney As System.Windows.Forms.CheckBox
End Class
