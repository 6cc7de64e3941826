<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgMCFilter
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgMCFilter))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TreVldg = New System.Windows.Forms.TreeView
        Me.chkShowBal0 = New System.Windows.Forms.CheckBox
        Me.chkShowEndBal = New System.Windows.Forms.CheckBox
        Me.chkDisplayMoney = New System.Windows.Forms.CheckBox
        Me.chkForwardNext = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.radShowType2 = New System.Windows.Forms.RadioButton
        Me.radShowType1 = New System.Windows.Forms.RadioButton
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GBPeriod = New System.Windows.Forms.GroupBox
        Me.NumUpDoPeriod1 = New System.Windows.Forms.NumericUpDown
        Me.NumUpDoPeriod2 = New System.Windows.Forms.NumericUpDown
        Me.NumUpDoYear1 = New System.Windows.Forms.NumericUpDown
        Me.NumUpDoYear2 = New System.Windows.Forms.NumericUpDown
        Me.labItemClass = New System.Windows.Forms.Label
        Me.cbItemClass = New System.Windows.Forms.ComboBox
        Me.btnEndItem = New System.Windows.Forms.Button
        Me.btnStartItem = New System.Windows.Forms.Button
        Me.cbItemEndID = New System.Windows.Forms.ComboBox
        Me.cbItemStartID = New System.Windows.Forms.ComboBox
        Me.labEnditemID = New System.Windows.Forms.Label
        Me.labStartitemID = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cbCury = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.RbtSetYtd1 = New System.Windows.Forms.RadioButton
        Me.RbtSetYtd = New System.Windows.Forms.RadioButton
        Me.chkSum = New System.Windows.Forms.CheckBox
        Me.chkShowNeg = New System.Windows.Forms.CheckBox
        Me.Butexit = New System.Windows.Forms.Button
        Me.btnEnter = New System.Windows.Forms.Button
        Me.btnEdit = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GBPeriod.SuspendLayout()
        CType(Me.NumUpDoPeriod1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUpDoPeriod2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUpDoYear1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUpDoYear2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(7, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(335, 317)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TreVldg)
        Me.TabPage1.Controls.Add(Me.chkShowBal0)
        Me.TabPage1.Controls.Add(Me.chkShowEndBal)
        Me.TabPage1.Controls.Add(Me.chkDisplayMoney)
        Me.TabPage1.Controls.Add(Me.chkForwardNext)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(327, 292)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "多栏账"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TreVldg
        '
        Me.TreVldg.Location = New System.Drawing.Point(10, 13)
        Me.TreVldg.Name = "TreVldg"
        Me.TreVldg.Size = New System.Drawing.Size(306, 179)
        Me.TreVldg.TabIndex = 3
        '
        'chkShowBal0
        '
        Me.chkShowBal0.Location = New System.Drawing.Point(10, 261)
        Me.chkShowBal0.Name = "chkShowBal0"
        Me.chkShowBal0.Size = New System.Drawing.Size(148, 20)
        Me.chkShowBal0.TabIndex = 82
        Me.chkShowBal0.Text = "余额为零时显示"
        '
        'chkShowEndBal
        '
        Me.chkShowEndBal.Checked = True
        Me.chkShowEndBal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowEndBal.Location = New System.Drawing.Point(10, 240)
        Me.chkShowEndBal.Name = "chkShowEndBal"
        Me.chkShowEndBal.Size = New System.Drawing.Size(148, 21)
        Me.chkShowEndBal.TabIndex = 81
        Me.chkShowEndBal.Text = "显示明细项目期末余额"
        '
        'chkDisplayMoney
        '
        Me.chkDisplayMoney.Checked = True
        Me.chkDisplayMoney.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDisplayMoney.Location = New System.Drawing.Point(10, 198)
        Me.chkDisplayMoney.Name = "chkDisplayMoney"
        Me.chkDisplayMoney.Size = New System.Drawing.Size(129, 21)
        Me.chkDisplayMoney.TabIndex = 79
        Me.chkDisplayMoney.Text = "逐笔显示余额"
        '
        'chkForwardNext
        '
        Me.chkForwardNext.Checked = True
        Me.chkForwardNext.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkForwardNext.Location = New System.Drawing.Point(10, 219)
        Me.chkForwardNext.Name = "chkForwardNext"
        Me.chkForwardNext.Size = New System.Drawing.Size(129, 21)
        Me.chkForwardNext.TabIndex = 80
        Me.chkForwardNext.Text = "业务记录分行显示"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.radShowType2)
        Me.GroupBox1.Controls.Add(Me.radShowType1)
        Me.GroupBox1.Location = New System.Drawing.Point(164, 198)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(152, 56)
        Me.GroupBox1.TabIndex = 78
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "显示格式"
        '
        'radShowType2
        '
        Me.radShowType2.Checked = True
        Me.radShowType2.Location = New System.Drawing.Point(10, 20)
        Me.radShowType2.Name = "radShowType2"
        Me.radShowType2.Size = New System.Drawing.Size(64, 24)
        Me.radShowType2.TabIndex = 1
        Me.radShowType2.TabStop = True
        Me.radShowType2.Text = "余额式"
        '
        'radShowType1
        '
        Me.radShowType1.Location = New System.Drawing.Point(82, 20)
        Me.radShowType1.Name = "radShowType1"
        Me.radShowType1.Size = New System.Drawing.Size(64, 24)
        Me.radShowType1.TabIndex = 2
        Me.radShowType1.Text = "标准式"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GBPeriod)
        Me.TabPage2.Location = New System.Drawing.Point(4, 21)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(327, 292)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "查询条件"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GBPeriod
        '
        Me.GBPeriod.Controls.Add(Me.NumUpDoPeriod1)
        Me.GBPeriod.Controls.Add(Me.NumUpDoPeriod2)
        Me.GBPeriod.Controls.Add(Me.NumUpDoYear1)
        Me.GBPeriod.Controls.Add(Me.NumUpDoYear2)
        Me.GBPeriod.Controls.Add(Me.labItemClass)
        Me.GBPeriod.Controls.Add(Me.cbItemClass)
        Me.GBPeriod.Controls.Add(Me.btnEndItem)
        Me.GBPeriod.Controls.Add(Me.btnStartItem)
        Me.GBPeriod.Controls.Add(Me.cbItemEndID)
        Me.GBPeriod.Controls.Add(Me.cbItemStartID)
        Me.GBPeriod.Controls.Add(Me.labEnditemID)
        Me.GBPeriod.Controls.Add(Me.labStartitemID)
        Me.GBPeriod.Controls.Add(Me.Label9)
        Me.GBPeriod.Controls.Add(Me.Label5)
        Me.GBPeriod.Controls.Add(Me.Label2)
        Me.GBPeriod.Controls.Add(Me.cbCury)
        Me.GBPeriod.Controls.Add(Me.Label11)
        Me.GBPeriod.Controls.Add(Me.Label6)
        Me.GBPeriod.Controls.Add(Me.Label1)
        Me.GBPeriod.Controls.Add(Me.Label3)
        Me.GBPeriod.Location = New System.Drawing.Point(27, 3)
        Me.GBPeriod.Name = "GBPeriod"
        Me.GBPeriod.Size = New System.Drawing.Size(256, 220)
        Me.GBPeriod.TabIndex = 70
        Me.GBPeriod.TabStop = False
        '
        'NumUpDoPeriod1
        '
        Me.NumUpDoPeriod1.BackColor = System.Drawing.Color.White
        Me.NumUpDoPeriod1.Location = New System.Drawing.Point(170, 26)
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
        Me.NumUpDoPeriod2.Location = New System.Drawing.Point(170, 53)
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
        'labItemClass
        '
        Me.labItemClass.Location = New System.Drawing.Point(16, 113)
        Me.labItemClass.Name = "labItemClass"
        Me.labItemClass.Size = New System.Drawing.Size(68, 16)
        Me.labItemClass.TabIndex = 86
        Me.labItemClass.Text = "项目类别："
        '
        'cbItemClass
        '
        Me.cbItemClass.BackColor = System.Drawing.Color.White
        Me.cbItemClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbItemClass.Location = New System.Drawing.Point(96, 109)
        Me.cbItemClass.Name = "cbItemClass"
        Me.cbItemClass.Size = New System.Drawing.Size(120, 20)
        Me.cbItemClass.TabIndex = 85
        '
        'btnEndItem
        '
        Me.btnEndItem.Image = CType(resources.GetObject("btnEndItem.Image"), System.Drawing.Image)
        Me.btnEndItem.Location = New System.Drawing.Point(192, 162)
        Me.btnEndItem.Name = "btnEndItem"
        Me.btnEndItem.Size = New System.Drawing.Size(24, 20)
        Me.btnEndItem.TabIndex = 84
        '
        'btnStartItem
        '
        Me.btnStartItem.Image = CType(resources.GetObject("btnStartItem.Image"), System.Drawing.Image)
        Me.btnStartItem.Location = New System.Drawing.Point(192, 135)
        Me.btnStartItem.Name = "btnStartItem"
        Me.btnStartItem.Size = New System.Drawing.Size(24, 20)
        Me.btnStartItem.TabIndex = 83
        '
        'cbItemEndID
        '
        Me.cbItemEndID.BackColor = System.Drawing.Color.White
        Me.cbItemEndID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbItemEndID.Location = New System.Drawing.Point(96, 162)
        Me.cbItemEndID.Name = "cbItemEndID"
        Me.cbItemEndID.Size = New System.Drawing.Size(105, 20)
        Me.cbItemEndID.TabIndex = 82
        Me.cbItemEndID.Tag = "2"
        '
        'cbItemStartID
        '
        Me.cbItemStartID.BackColor = System.Drawing.Color.White
        Me.cbItemStartID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbItemStartID.Location = New System.Drawing.Point(96, 135)
        Me.cbItemStartID.Name = "cbItemStartID"
        Me.cbItemStartID.Size = New System.Drawing.Size(105, 20)
        Me.cbItemStartID.TabIndex = 81
        Me.cbItemStartID.Tag = "1"
        '
        'labEnditemID
        '
        Me.labEnditemID.Location = New System.Drawing.Point(16, 164)
        Me.labEnditemID.Name = "labEnditemID"
        Me.labEnditemID.Size = New System.Drawing.Size(32, 16)
        Me.labEnditemID.TabIndex = 80
        Me.labEnditemID.Text = "至："
        '
        'labStartitemID
        '
        Me.labStartitemID.Location = New System.Drawing.Point(16, 139)
        Me.labStartitemID.Name = "labStartitemID"
        Me.labStartitemID.Size = New System.Drawing.Size(72, 16)
        Me.labStartitemID.TabIndex = 79
        Me.labStartitemID.Text = "项目代码："
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(216, 31)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(24, 16)
        Me.Label9.TabIndex = 76
        Me.Label9.Text = "期"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(216, 58)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 16)
        Me.Label5.TabIndex = 73
        Me.Label5.Text = "期"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(148, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 16)
        Me.Label2.TabIndex = 72
        Me.Label2.Text = "年"
        '
        'cbCury
        '
        Me.cbCury.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCury.Location = New System.Drawing.Point(96, 84)
        Me.cbCury.Name = "cbCury"
        Me.cbCury.Size = New System.Drawing.Size(120, 20)
        Me.cbCury.TabIndex = 7
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(16, 84)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(64, 16)
        Me.Label11.TabIndex = 71
        Me.Label11.Text = "币别："
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 52)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 16)
        Me.Label6.TabIndex = 50
        Me.Label6.Text = "至："
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(148, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 16)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "年"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "会计期间："
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label4)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Controls.Add(Me.chkSum)
        Me.TabPage3.Controls.Add(Me.chkShowNeg)
        Me.TabPage3.Location = New System.Drawing.Point(4, 21)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(327, 292)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "条件设定"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 224)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(245, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "注意：不同的条件设定，所得的结果不一样。"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RbtSetYtd1)
        Me.GroupBox2.Controls.Add(Me.RbtSetYtd)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 107)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(224, 89)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "明细期初本年累计的取法"
        '
        'RbtSetYtd1
        '
        Me.RbtSetYtd1.AutoSize = True
        Me.RbtSetYtd1.Location = New System.Drawing.Point(19, 61)
        Me.RbtSetYtd1.Name = "RbtSetYtd1"
        Me.RbtSetYtd1.Size = New System.Drawing.Size(131, 16)
        Me.RbtSetYtd1.TabIndex = 1
        Me.RbtSetYtd1.Text = "取借贷本年累计的差"
        Me.RbtSetYtd1.UseVisualStyleBackColor = True
        '
        'RbtSetYtd
        '
        Me.RbtSetYtd.AutoSize = True
        Me.RbtSetYtd.Checked = True
        Me.RbtSetYtd.Location = New System.Drawing.Point(19, 29)
        Me.RbtSetYtd.Name = "RbtSetYtd"
        Me.RbtSetYtd.Size = New System.Drawing.Size(179, 16)
        Me.RbtSetYtd.TabIndex = 0
        Me.RbtSetYtd.TabStop = True
        Me.RbtSetYtd.Text = "取与明细相同方向的本年累计"
        Me.RbtSetYtd.UseVisualStyleBackColor = True
        '
        'chkSum
        '
        Me.chkSum.AutoSize = True
        Me.chkSum.Enabled = False
        Me.chkSum.Location = New System.Drawing.Point(35, 62)
        Me.chkSum.Name = "chkSum"
        Me.chkSum.Size = New System.Drawing.Size(156, 16)
        Me.chkSum.TabIndex = 1
        Me.chkSum.Text = "显示了就参加合计的计算"
        Me.chkSum.UseVisualStyleBackColor = True
        '
        'chkShowNeg
        '
        Me.chkShowNeg.AutoSize = True
        Me.chkShowNeg.Location = New System.Drawing.Point(16, 31)
        Me.chkShowNeg.Name = "chkShowNeg"
        Me.chkShowNeg.Size = New System.Drawing.Size(276, 16)
        Me.chkShowNeg.TabIndex = 0
        Me.chkShowNeg.Text = "发生额方向与多栏账明细方向相反的金额也显示"
        Me.chkShowNeg.UseVisualStyleBackColor = True
        '
        'Butexit
        '
        Me.Butexit.Location = New System.Drawing.Point(278, 327)
        Me.Butexit.Name = "Butexit"
        Me.Butexit.Size = New System.Drawing.Size(64, 24)
        Me.Butexit.TabIndex = 10
        Me.Butexit.Text = "取消(&C)"
        '
        'btnEnter
        '
        Me.btnEnter.Location = New System.Drawing.Point(194, 327)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(64, 24)
        Me.btnEnter.TabIndex = 9
        Me.btnEnter.Text = "确定(&O)"
        '
        'btnEdit
        '
        Me.btnEdit.Location = New System.Drawing.Point(7, 327)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(64, 24)
        Me.btnEdit.TabIndex = 84
        Me.btnEdit.Tag = ""
        Me.btnEdit.Text = "设计"
        '
        'dlgMCFilter
        '
        Me.AcceptButton = Me.btnEnter
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(348, 359)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Butexit)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgMCFilter"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "多栏式明细分类账"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GBPeriod.ResumeLayout(False)
        CType(Me.NumUpDoPeriod1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUpDoPeriod2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUpDoYear1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUpDoYear2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Butexit As System.Windows.Forms.Button
    Friend WithEvents btnEnter As System.Windows.Forms.Button
    Friend WithEvents GBPeriod As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbCury As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents radShowType2 As System.Windows.Forms.RadioButton
    Friend WithEvents radShowType1 As System.Windows.Forms.RadioButton
    Friend WithEvents chkDisplayMoney As System.Windows.Forms.CheckBox
    Friend WithEvents chkForwardNext As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents chkShowNeg As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RbtSetYtd1 As System.Windows.Forms.RadioButton
    Friend WithEvents RbtSetYtd As System.Windows.Forms.RadioButton
    Friend WithEvents chkSum As System.Windows.Forms.CheckBox
    Friend WithEvents btnEndItem As System.Windows.Forms.Button
    Friend WithEvents btnStartItem As System.Windows.Forms.Button
    Friend WithEvents cbItemEndID As System.Windows.Forms.ComboBox
    Friend WithEvents cbItemStartID As System.Windows.Forms.ComboBox
    Friend WithEvents labEnditemID As System.Windows.Forms.Label
    Friend WithEvents labStartitemID As System.Windows.Forms.Label
    Friend WithEvents labItemClass As System.Windows.Forms.Label
    Friend WithEvents cbItemClass As System.Windows.Forms.ComboBox
    Friend WithEvents NumUpDoPeriod1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUpDoPeriod2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUpDoYear1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUpDoYear2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkShowEndBal As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowBal0 As System.Windows.Forms.CheckBox
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents TreVldg As System.Windows.Forms.TreeView
End Class
