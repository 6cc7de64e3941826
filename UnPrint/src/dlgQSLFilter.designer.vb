<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgQSLFilter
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgQSLFilter))
        Me.Butexit = New System.Windows.Forms.Button
        Me.btnEnter = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.NumUpDoPrice = New System.Windows.Forms.NumericUpDown
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.NumUpDoQty = New System.Windows.Forms.NumericUpDown
        Me.Label14 = New System.Windows.Forms.Label
        Me.GBPeriod = New System.Windows.Forms.GroupBox
        Me.NumUpDoPeriod1 = New System.Windows.Forms.NumericUpDown
        Me.NumUpDoPeriod2 = New System.Windows.Forms.NumericUpDown
        Me.NumUpDoYear1 = New System.Windows.Forms.NumericUpDown
        Me.NumUpDoYear2 = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.cbEndAcct = New System.Windows.Forms.ComboBox
        Me.cbStartAcct = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnLookEndAcct = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.btnLookStartAcct = New System.Windows.Forms.Button
        Me.chkDisplayMoney = New System.Windows.Forms.CheckBox
        Me.chkOnlyShowDC = New System.Windows.Forms.CheckBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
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
        Me.chkShowBal0 = New System.Windows.Forms.CheckBox
        CType(Me.NumUpDoPrice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUpDoQty, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GBPeriod.SuspendLayout()
        CType(Me.NumUpDoPeriod1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUpDoPeriod2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUpDoYear1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUpDoYear2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.grbxItem.SuspendLayout()
        Me.SuspendLayout()
        '
        'Butexit
        '
        Me.Butexit.Location = New System.Drawing.Point(235, 299)
        Me.Butexit.Name = "Butexit"
        Me.Butexit.Size = New System.Drawing.Size(64, 24)
        Me.Butexit.TabIndex = 14
        Me.Butexit.Text = "取消(&C)"
        '
        'btnEnter
        '
        Me.btnEnter.Location = New System.Drawing.Point(142, 299)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(64, 24)
        Me.btnEnter.TabIndex = 13
        Me.btnEnter.Text = "确定(&O)"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(147, 237)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(59, 16)
        Me.Label11.TabIndex = 90
        Me.Label11.Text = "位小数位"
        '
        'NumUpDoPrice
        '
        Me.NumUpDoPrice.BackColor = System.Drawing.Color.White
        Me.NumUpDoPrice.Location = New System.Drawing.Point(110, 235)
        Me.NumUpDoPrice.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.NumUpDoPrice.Name = "NumUpDoPrice"
        Me.NumUpDoPrice.ReadOnly = True
        Me.NumUpDoPrice.Size = New System.Drawing.Size(32, 21)
        Me.NumUpDoPrice.TabIndex = 12
        Me.NumUpDoPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoPrice.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(6, 237)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(104, 16)
        Me.Label13.TabIndex = 88
        Me.Label13.Text = "单价列的内容显示"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(147, 213)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(59, 16)
        Me.Label15.TabIndex = 86
        Me.Label15.Text = "位小数位"
        '
        'NumUpDoQty
        '
        Me.NumUpDoQty.BackColor = System.Drawing.Color.White
        Me.NumUpDoQty.Location = New System.Drawing.Point(110, 210)
        Me.NumUpDoQty.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.NumUpDoQty.Name = "NumUpDoQty"
        Me.NumUpDoQty.ReadOnly = True
        Me.NumUpDoQty.Size = New System.Drawing.Size(32, 21)
        Me.NumUpDoQty.TabIndex = 11
        Me.NumUpDoQty.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoQty.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(6, 213)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(104, 16)
        Me.Label14.TabIndex = 84
        Me.Label14.Text = "数量列的内容显示"
        '
        'GBPeriod
        '
        Me.GBPeriod.Controls.Add(Me.NumUpDoPeriod1)
        Me.GBPeriod.Controls.Add(Me.NumUpDoPeriod2)
        Me.GBPeriod.Controls.Add(Me.NumUpDoYear1)
        Me.GBPeriod.Controls.Add(Me.NumUpDoYear2)
        Me.GBPeriod.Controls.Add(Me.Label4)
        Me.GBPeriod.Controls.Add(Me.cbEndAcct)
        Me.GBPeriod.Controls.Add(Me.cbStartAcct)
        Me.GBPeriod.Controls.Add(Me.Label5)
        Me.GBPeriod.Controls.Add(Me.Label2)
        Me.GBPeriod.Controls.Add(Me.Label6)
        Me.GBPeriod.Controls.Add(Me.Label1)
        Me.GBPeriod.Controls.Add(Me.Label3)
        Me.GBPeriod.Controls.Add(Me.btnLookEndAcct)
        Me.GBPeriod.Controls.Add(Me.Label10)
        Me.GBPeriod.Controls.Add(Me.Label9)
        Me.GBPeriod.Controls.Add(Me.btnLookStartAcct)
        Me.GBPeriod.Location = New System.Drawing.Point(7, 3)
        Me.GBPeriod.Name = "GBPeriod"
        Me.GBPeriod.Size = New System.Drawing.Size(272, 144)
        Me.GBPeriod.TabIndex = 80
        Me.GBPeriod.TabStop = False
        '
        'NumUpDoPeriod1
        '
        Me.NumUpDoPeriod1.BackColor = System.Drawing.Color.White
        Me.NumUpDoPeriod1.Location = New System.Drawing.Point(176, 26)
        Me.NumUpDoPeriod1.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.NumUpDoPeriod1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumUpDoPeriod1.Name = "NumUpDoPeriod1"
        Me.NumUpDoPeriod1.Size = New System.Drawing.Size(40, 21)
        Me.NumUpDoPeriod1.TabIndex = 101
        Me.NumUpDoPeriod1.Tag = "1"
        Me.NumUpDoPeriod1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoPeriod1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumUpDoPeriod2
        '
        Me.NumUpDoPeriod2.BackColor = System.Drawing.Color.White
        Me.NumUpDoPeriod2.Location = New System.Drawing.Point(176, 53)
        Me.NumUpDoPeriod2.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.NumUpDoPeriod2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumUpDoPeriod2.Name = "NumUpDoPeriod2"
        Me.NumUpDoPeriod2.Size = New System.Drawing.Size(40, 21)
        Me.NumUpDoPeriod2.TabIndex = 100
        Me.NumUpDoPeriod2.Tag = "2"
        Me.NumUpDoPeriod2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoPeriod2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumUpDoYear1
        '
        Me.NumUpDoYear1.BackColor = System.Drawing.Color.White
        Me.NumUpDoYear1.Location = New System.Drawing.Point(96, 26)
        Me.NumUpDoYear1.Maximum = New Decimal(New Integer() {2099, 0, 0, 0})
        Me.NumUpDoYear1.Minimum = New Decimal(New Integer() {1998, 0, 0, 0})
        Me.NumUpDoYear1.Name = "NumUpDoYear1"
        Me.NumUpDoYear1.Size = New System.Drawing.Size(48, 21)
        Me.NumUpDoYear1.TabIndex = 99
        Me.NumUpDoYear1.Tag = "3"
        Me.NumUpDoYear1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoYear1.Value = New Decimal(New Integer() {1998, 0, 0, 0})
        '
        'NumUpDoYear2
        '
        Me.NumUpDoYear2.BackColor = System.Drawing.Color.White
        Me.NumUpDoYear2.Location = New System.Drawing.Point(96, 53)
        Me.NumUpDoYear2.Maximum = New Decimal(New Integer() {2099, 0, 0, 0})
        Me.NumUpDoYear2.Minimum = New Decimal(New Integer() {1998, 0, 0, 0})
        Me.NumUpDoYear2.Name = "NumUpDoYear2"
        Me.NumUpDoYear2.Size = New System.Drawing.Size(48, 21)
        Me.NumUpDoYear2.TabIndex = 98
        Me.NumUpDoYear2.Tag = "4"
        Me.NumUpDoYear2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoYear2.Value = New Decimal(New Integer() {1998, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(222, 28)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 16)
        Me.Label4.TabIndex = 91
        Me.Label4.Text = "期"
        '
        'cbEndAcct
        '
        Me.cbEndAcct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbEndAcct.Location = New System.Drawing.Point(96, 112)
        Me.cbEndAcct.Name = "cbEndAcct"
        Me.cbEndAcct.Size = New System.Drawing.Size(104, 20)
        Me.cbEndAcct.TabIndex = 7
        Me.cbEndAcct.Tag = "2"
        '
        'cbStartAcct
        '
        Me.cbStartAcct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbStartAcct.Location = New System.Drawing.Point(96, 88)
        Me.cbStartAcct.Name = "cbStartAcct"
        Me.cbStartAcct.Size = New System.Drawing.Size(104, 20)
        Me.cbStartAcct.TabIndex = 5
        Me.cbStartAcct.Tag = "1"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(222, 59)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 16)
        Me.Label5.TabIndex = 73
        Me.Label5.Text = "期"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(152, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 16)
        Me.Label2.TabIndex = 72
        Me.Label2.Text = "年"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 56)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 16)
        Me.Label6.TabIndex = 50
        Me.Label6.Text = "至："
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(152, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 16)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "年"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 27)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "会计期间："
        '
        'btnLookEndAcct
        '
        Me.btnLookEndAcct.Image = CType(resources.GetObject("btnLookEndAcct.Image"), System.Drawing.Image)
        Me.btnLookEndAcct.Location = New System.Drawing.Point(200, 112)
        Me.btnLookEndAcct.Name = "btnLookEndAcct"
        Me.btnLookEndAcct.Size = New System.Drawing.Size(24, 20)
        Me.btnLookEndAcct.TabIndex = 8
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(16, 112)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(32, 16)
        Me.Label10.TabIndex = 58
        Me.Label10.Text = "至："
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(16, 88)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 16)
        Me.Label9.TabIndex = 56
        Me.Label9.Text = "科目代码："
        '
        'btnLookStartAcct
        '
        Me.btnLookStartAcct.Image = CType(resources.GetObject("btnLookStartAcct.Image"), System.Drawing.Image)
        Me.btnLookStartAcct.Location = New System.Drawing.Point(200, 88)
        Me.btnLookStartAcct.Name = "btnLookStartAcct"
        Me.btnLookStartAcct.Size = New System.Drawing.Size(24, 20)
        Me.btnLookStartAcct.TabIndex = 6
        '
        'chkDisplayMoney
        '
        Me.chkDisplayMoney.Checked = True
        Me.chkDisplayMoney.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDisplayMoney.Location = New System.Drawing.Point(149, 153)
        Me.chkDisplayMoney.Name = "chkDisplayMoney"
        Me.chkDisplayMoney.Size = New System.Drawing.Size(104, 24)
        Me.chkDisplayMoney.TabIndex = 10
        Me.chkDisplayMoney.Text = "逐笔显示余额"
        '
        'chkOnlyShowDC
        '
        Me.chkOnlyShowDC.Checked = True
        Me.chkOnlyShowDC.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOnlyShowDC.Location = New System.Drawing.Point(7, 153)
        Me.chkOnlyShowDC.Name = "chkOnlyShowDC"
        Me.chkOnlyShowDC.Size = New System.Drawing.Size(112, 24)
        Me.chkOnlyShowDC.TabIndex = 9
        Me.chkOnlyShowDC.Text = "无发生额不显示"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(8, 2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(295, 291)
        Me.TabControl1.TabIndex = 97
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.chkShowBal0)
        Me.TabPage1.Controls.Add(Me.GBPeriod)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.chkDisplayMoney)
        Me.TabPage1.Controls.Add(Me.NumUpDoPrice)
        Me.TabPage1.Controls.Add(Me.chkOnlyShowDC)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.NumUpDoQty)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(287, 266)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "条件"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.grbxItem)
        Me.TabPage2.Controls.Add(Me.chkShowItem)
        Me.TabPage2.Location = New System.Drawing.Point(4, 21)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(287, 251)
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
        Me.grbxItem.Location = New System.Drawing.Point(27, 47)
        Me.grbxItem.Name = "grbxItem"
        Me.grbxItem.Size = New System.Drawing.Size(233, 114)
        Me.grbxItem.TabIndex = 83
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
        Me.chkShowItem.Location = New System.Drawing.Point(27, 17)
        Me.chkShowItem.Name = "chkShowItem"
        Me.chkShowItem.Size = New System.Drawing.Size(129, 24)
        Me.chkShowItem.TabIndex = 82
        Me.chkShowItem.Text = "显示核算项目明细"
        '
        'chkShowBal0
        '
        Me.chkShowBal0.Location = New System.Drawing.Point(7, 177)
        Me.chkShowBal0.Name = "chkShowBal0"
        Me.chkShowBal0.Size = New System.Drawing.Size(118, 24)
        Me.chkShowBal0.TabIndex = 91
        Me.chkShowBal0.Text = "余额为零时显示"
        '
        'dlgQSLFilter
        '
        Me.AcceptButton = Me.btnEnter
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(310, 330)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.Butexit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgQSLFilter"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "数量金额明细账"
        CType(Me.NumUpDoPrice, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUpDoQty, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GBPeriod.ResumeLayout(False)
        CType(Me.NumUpDoPeriod1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUpDoPeriod2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUpDoYear1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUpDoYear2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.grbxItem.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Butexit As System.Windows.Forms.Button
    Friend WithEvents btnEnter As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents GBPeriod As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnLookEndAcct As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnLookStartAcct As System.Windows.Forms.Button
    Friend WithEvents cbEndAcct As System.Windows.Forms.ComboBox
    Friend WithEvents cbStartAcct As System.Windows.Forms.ComboBox
    Friend WithEvents chkDisplayMoney As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnlyShowDC As System.Windows.Forms.CheckBox
    Friend WithEvents NumUpDoPrice As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUpDoQty As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents grbxItem As System.Windows.Forms.GroupBox
    Friend WithEvents btnEndItem As System.Windows.Forms.Button
    Friend WithEvents btnStartItem As System.Windows.Forms.Button
    Friend WithEvents cbItemEndID As System.Windows.Forms.ComboBox
    Friend WithEvents cbItemStartID As System.Windows.Forms.ComboBox
    Friend WithEvents labEnditemID As System.Windows.Forms.Label
    Friend WithEvents labStartitemID As System.Windows.Forms.Label
    Friend WithEvents labItemClass As System.Windows.Forms.Label
    Friend WithEvents cbItemClass As System.Windows.Forms.ComboBox
    Friend WithEvents chkShowItem As System.Windows.Forms.CheckBox
    Friend WithEvents NumUpDoPeriod1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUpDoPeriod2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUpDoYear1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUpDoYear2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkShowBal0 As System.Windows.Forms.CheckBox
End Class
