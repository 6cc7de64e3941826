<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgItemGenFilter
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

    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GBPeriod As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cbCury As System.Windows.Forms.ComboBox
    Friend WithEvents Butexit As System.Windows.Forms.Button
    Friend WithEvents btnEnter As System.Windows.Forms.Button
    Friend WithEvents btnLookStartAcct As System.Windows.Forms.Button
    Friend WithEvents btnLookEndAcct As System.Windows.Forms.Button
    Friend WithEvents NumUpDoLevenl1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUpDoLevenl2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents cbEndAcct As System.Windows.Forms.ComboBox
    Friend WithEvents cbStartAcct As System.Windows.Forms.ComboBox
    Friend WithEvents chkOnlyShowDC As System.Windows.Forms.CheckBox
    Friend WithEvents chkItemShow As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowBal0 As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrintByPage As System.Windows.Forms.CheckBox
    Friend WithEvents NumUpDoPeriod1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUpDoPeriod2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUpDoYear1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUpDoYear2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnEndItem As System.Windows.Forms.Button
    Friend WithEvents btnStartItem As System.Windows.Forms.Button
    Friend WithEvents cbItemEndID As System.Windows.Forms.ComboBox
    Friend WithEvents cbItemStartID As System.Windows.Forms.ComboBox
    Friend WithEvents labEnditemID As System.Windows.Forms.Label
    Friend WithEvents labStartitemID As System.Windows.Forms.Label
    Friend WithEvents labItemClass As System.Windows.Forms.Label
    Friend WithEvents cbItemClass As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgItemGenFilter))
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
        Me.btnEndItem = New System.Windows.Forms.Button()
        Me.btnStartItem = New System.Windows.Forms.Button()
        Me.cbItemEndID = New System.Windows.Forms.ComboBox()
        Me.cbItemStartID = New System.Windows.Forms.ComboBox()
        Me.labEnditemID = New System.Windows.Forms.Label()
        Me.labStartitemID = New System.Windows.Forms.Label()
        Me.labItemClass = New System.Windows.Forms.Label()
        Me.cbItemClass = New System.Windows.Forms.ComboBox()
        Me.NumUpDoLevenl2 = New System.Windows.Forms.NumericUpDown()
        Me.NumUpDoLevenl1 = New System.Windows.Forms.NumericUpDown()
        Me.btnLookEndAcct = New System.Windows.Forms.Button()
        Me.btnLookStartAcct = New System.Windows.Forms.Button()
        Me.cbCury = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cbEndAcct = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cbStartAcct = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Butexit = New System.Windows.Forms.Button()
        Me.btnEnter = New System.Windows.Forms.Button()
        Me.chkOnlyShowDC = New System.Windows.Forms.CheckBox()
        Me.chkItemShow = New System.Windows.Forms.CheckBox()
        Me.chkShowBal0 = New System.Windows.Forms.CheckBox()
        Me.chkPrintByPage = New System.Windows.Forms.CheckBox()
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
        Me.GBPeriod.Location = New System.Drawing.Point(9, 3)
        Me.GBPeriod.Name = "GBPeriod"
        Me.GBPeriod.Size = New System.Drawing.Size(264, 71)
        Me.GBPeriod.TabIndex = 40
        Me.GBPeriod.TabStop = False
        '
        'NumUpDoPeriod1
        '
        Me.NumUpDoPeriod1.BackColor = System.Drawing.Color.White
        Me.NumUpDoPeriod1.Location = New System.Drawing.Point(182, 14)
        Me.NumUpDoPeriod1.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.NumUpDoPeriod1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumUpDoPeriod1.Name = "NumUpDoPeriod1"
        Me.NumUpDoPeriod1.Size = New System.Drawing.Size(40, 21)
        Me.NumUpDoPeriod1.TabIndex = 2
        Me.NumUpDoPeriod1.Tag = "1"
        Me.NumUpDoPeriod1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoPeriod1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumUpDoPeriod2
        '
        Me.NumUpDoPeriod2.BackColor = System.Drawing.Color.White
        Me.NumUpDoPeriod2.Location = New System.Drawing.Point(182, 41)
        Me.NumUpDoPeriod2.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.NumUpDoPeriod2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumUpDoPeriod2.Name = "NumUpDoPeriod2"
        Me.NumUpDoPeriod2.Size = New System.Drawing.Size(40, 21)
        Me.NumUpDoPeriod2.TabIndex = 4
        Me.NumUpDoPeriod2.Tag = "2"
        Me.NumUpDoPeriod2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoPeriod2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumUpDoYear1
        '
        Me.NumUpDoYear1.BackColor = System.Drawing.Color.White
        Me.NumUpDoYear1.Location = New System.Drawing.Point(96, 14)
        Me.NumUpDoYear1.Maximum = New Decimal(New Integer() {2099, 0, 0, 0})
        Me.NumUpDoYear1.Minimum = New Decimal(New Integer() {1998, 0, 0, 0})
        Me.NumUpDoYear1.Name = "NumUpDoYear1"
        Me.NumUpDoYear1.Size = New System.Drawing.Size(48, 21)
        Me.NumUpDoYear1.TabIndex = 1
        Me.NumUpDoYear1.Tag = "3"
        Me.NumUpDoYear1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoYear1.Value = New Decimal(New Integer() {1998, 0, 0, 0})
        '
        'NumUpDoYear2
        '
        Me.NumUpDoYear2.BackColor = System.Drawing.Color.White
        Me.NumUpDoYear2.Location = New System.Drawing.Point(96, 41)
        Me.NumUpDoYear2.Maximum = New Decimal(New Integer() {2099, 0, 0, 0})
        Me.NumUpDoYear2.Minimum = New Decimal(New Integer() {1998, 0, 0, 0})
        Me.NumUpDoYear2.Name = "NumUpDoYear2"
        Me.NumUpDoYear2.Size = New System.Drawing.Size(48, 21)
        Me.NumUpDoYear2.TabIndex = 3
        Me.NumUpDoYear2.Tag = "4"
        Me.NumUpDoYear2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoYear2.Value = New Decimal(New Integer() {1998, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(228, 46)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 16)
        Me.Label5.TabIndex = 53
        Me.Label5.Text = "期"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(228, 19)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(24, 16)
        Me.Label6.TabIndex = 50
        Me.Label6.Text = "期"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 47
        Me.Label4.Text = "至："
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(152, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 13)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "年"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(152, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 16)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "年"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "会计期间："
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnEndItem)
        Me.GroupBox1.Controls.Add(Me.btnStartItem)
        Me.GroupBox1.Controls.Add(Me.cbItemEndID)
        Me.GroupBox1.Controls.Add(Me.cbItemStartID)
        Me.GroupBox1.Controls.Add(Me.labEnditemID)
        Me.GroupBox1.Controls.Add(Me.labStartitemID)
        Me.GroupBox1.Controls.Add(Me.labItemClass)
        Me.GroupBox1.Controls.Add(Me.cbItemClass)
        Me.GroupBox1.Controls.Add(Me.NumUpDoLevenl2)
        Me.GroupBox1.Controls.Add(Me.NumUpDoLevenl1)
        Me.GroupBox1.Controls.Add(Me.btnLookEndAcct)
        Me.GroupBox1.Controls.Add(Me.btnLookStartAcct)
        Me.GroupBox1.Controls.Add(Me.cbCury)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.cbEndAcct)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.cbStartAcct)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 80)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(264, 188)
        Me.GroupBox1.TabIndex = 41
        Me.GroupBox1.TabStop = False
        '
        'btnEndItem
        '
        Me.btnEndItem.Image = CType(resources.GetObject("btnEndItem.Image"), System.Drawing.Image)
        Me.btnEndItem.Location = New System.Drawing.Point(214, 63)
        Me.btnEndItem.Name = "btnEndItem"
        Me.btnEndItem.Size = New System.Drawing.Size(24, 20)
        Me.btnEndItem.TabIndex = 9
        '
        'btnStartItem
        '
        Me.btnStartItem.Image = CType(resources.GetObject("btnStartItem.Image"), System.Drawing.Image)
        Me.btnStartItem.Location = New System.Drawing.Point(214, 39)
        Me.btnStartItem.Name = "btnStartItem"
        Me.btnStartItem.Size = New System.Drawing.Size(24, 20)
        Me.btnStartItem.TabIndex = 7
        '
        'cbItemEndID
        '
        Me.cbItemEndID.BackColor = System.Drawing.Color.White
        Me.cbItemEndID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbItemEndID.Location = New System.Drawing.Point(94, 65)
        Me.cbItemEndID.Name = "cbItemEndID"
        Me.cbItemEndID.Size = New System.Drawing.Size(144, 20)
        Me.cbItemEndID.TabIndex = 8
        Me.cbItemEndID.Tag = "2"
        '
        'cbItemStartID
        '
        Me.cbItemStartID.BackColor = System.Drawing.Color.White
        Me.cbItemStartID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbItemStartID.Location = New System.Drawing.Point(94, 41)
        Me.cbItemStartID.Name = "cbItemStartID"
        Me.cbItemStartID.Size = New System.Drawing.Size(144, 20)
        Me.cbItemStartID.TabIndex = 6
        Me.cbItemStartID.Tag = "1"
        '
        'labEnditemID
        '
        Me.labEnditemID.Location = New System.Drawing.Point(16, 67)
        Me.labEnditemID.Name = "labEnditemID"
        Me.labEnditemID.Size = New System.Drawing.Size(72, 16)
        Me.labEnditemID.TabIndex = 82
        Me.labEnditemID.Text = "至："
        Me.labEnditemID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labStartitemID
        '
        Me.labStartitemID.Location = New System.Drawing.Point(16, 43)
        Me.labStartitemID.Name = "labStartitemID"
        Me.labStartitemID.Size = New System.Drawing.Size(72, 16)
        Me.labStartitemID.TabIndex = 81
        Me.labStartitemID.Text = "项目代码："
        Me.labStartitemID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labItemClass
        '
        Me.labItemClass.Location = New System.Drawing.Point(16, 17)
        Me.labItemClass.Name = "labItemClass"
        Me.labItemClass.Size = New System.Drawing.Size(72, 16)
        Me.labItemClass.TabIndex = 80
        Me.labItemClass.Text = "项目类别："
        Me.labItemClass.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbItemClass
        '
        Me.cbItemClass.BackColor = System.Drawing.Color.White
        Me.cbItemClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbItemClass.Location = New System.Drawing.Point(94, 17)
        Me.cbItemClass.Name = "cbItemClass"
        Me.cbItemClass.Size = New System.Drawing.Size(144, 20)
        Me.cbItemClass.TabIndex = 5
        '
        'NumUpDoLevenl2
        '
        Me.NumUpDoLevenl2.BackColor = System.Drawing.Color.White
        Me.NumUpDoLevenl2.Location = New System.Drawing.Point(190, 160)
        Me.NumUpDoLevenl2.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumUpDoLevenl2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumUpDoLevenl2.Name = "NumUpDoLevenl2"
        Me.NumUpDoLevenl2.ReadOnly = True
        Me.NumUpDoLevenl2.Size = New System.Drawing.Size(48, 21)
        Me.NumUpDoLevenl2.TabIndex = 16
        Me.NumUpDoLevenl2.Tag = "2"
        Me.NumUpDoLevenl2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoLevenl2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumUpDoLevenl1
        '
        Me.NumUpDoLevenl1.BackColor = System.Drawing.Color.White
        Me.NumUpDoLevenl1.Location = New System.Drawing.Point(94, 160)
        Me.NumUpDoLevenl1.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumUpDoLevenl1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumUpDoLevenl1.Name = "NumUpDoLevenl1"
        Me.NumUpDoLevenl1.ReadOnly = True
        Me.NumUpDoLevenl1.Size = New System.Drawing.Size(48, 21)
        Me.NumUpDoLevenl1.TabIndex = 15
        Me.NumUpDoLevenl1.Tag = "1"
        Me.NumUpDoLevenl1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoLevenl1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btnLookEndAcct
        '
        Me.btnLookEndAcct.Image = CType(resources.GetObject("btnLookEndAcct.Image"), System.Drawing.Image)
        Me.btnLookEndAcct.Location = New System.Drawing.Point(214, 113)
        Me.btnLookEndAcct.Name = "btnLookEndAcct"
        Me.btnLookEndAcct.Size = New System.Drawing.Size(24, 20)
        Me.btnLookEndAcct.TabIndex = 13
        '
        'btnLookStartAcct
        '
        Me.btnLookStartAcct.Image = CType(resources.GetObject("btnLookStartAcct.Image"), System.Drawing.Image)
        Me.btnLookStartAcct.Location = New System.Drawing.Point(214, 89)
        Me.btnLookStartAcct.Name = "btnLookStartAcct"
        Me.btnLookStartAcct.Size = New System.Drawing.Size(24, 20)
        Me.btnLookStartAcct.TabIndex = 11
        '
        'cbCury
        '
        Me.cbCury.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCury.Location = New System.Drawing.Point(94, 137)
        Me.cbCury.Name = "cbCury"
        Me.cbCury.Size = New System.Drawing.Size(144, 20)
        Me.cbCury.TabIndex = 14
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(16, 140)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(72, 16)
        Me.Label11.TabIndex = 60
        Me.Label11.Text = "币别："
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbEndAcct
        '
        Me.cbEndAcct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbEndAcct.Location = New System.Drawing.Point(94, 113)
        Me.cbEndAcct.Name = "cbEndAcct"
        Me.cbEndAcct.Size = New System.Drawing.Size(144, 20)
        Me.cbEndAcct.TabIndex = 12
        Me.cbEndAcct.Tag = "2"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(16, 117)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 16)
        Me.Label10.TabIndex = 58
        Me.Label10.Text = "至："
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbStartAcct
        '
        Me.cbStartAcct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbStartAcct.Location = New System.Drawing.Point(94, 89)
        Me.cbStartAcct.Name = "cbStartAcct"
        Me.cbStartAcct.Size = New System.Drawing.Size(144, 20)
        Me.cbStartAcct.TabIndex = 10
        Me.cbStartAcct.Tag = "1"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(16, 93)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 16)
        Me.Label9.TabIndex = 56
        Me.Label9.Text = "科目代码："
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(152, 166)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(24, 16)
        Me.Label7.TabIndex = 53
        Me.Label7.Text = "至"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 160)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 16)
        Me.Label8.TabIndex = 50
        Me.Label8.Text = "科目级别："
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Butexit
        '
        Me.Butexit.Location = New System.Drawing.Point(206, 340)
        Me.Butexit.Name = "Butexit"
        Me.Butexit.Size = New System.Drawing.Size(64, 24)
        Me.Butexit.TabIndex = 19
        Me.Butexit.Text = "取消(&C)"
        '
        'btnEnter
        '
        Me.btnEnter.Location = New System.Drawing.Point(118, 340)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(64, 24)
        Me.btnEnter.TabIndex = 18
        Me.btnEnter.Text = "确定(&O)"
        '
        'chkOnlyShowDC
        '
        Me.chkOnlyShowDC.Location = New System.Drawing.Point(133, 274)
        Me.chkOnlyShowDC.Name = "chkOnlyShowDC"
        Me.chkOnlyShowDC.Size = New System.Drawing.Size(142, 21)
        Me.chkOnlyShowDC.TabIndex = 20
        Me.chkOnlyShowDC.Text = "科目无发生额不显示"
        '
        'chkItemShow
        '
        Me.chkItemShow.Location = New System.Drawing.Point(9, 301)
        Me.chkItemShow.Name = "chkItemShow"
        Me.chkItemShow.Size = New System.Drawing.Size(137, 25)
        Me.chkItemShow.TabIndex = 42
        Me.chkItemShow.Text = "显示无发生额的项目"
        '
        'chkShowBal0
        '
        Me.chkShowBal0.Location = New System.Drawing.Point(9, 274)
        Me.chkShowBal0.Name = "chkShowBal0"
        Me.chkShowBal0.Size = New System.Drawing.Size(118, 24)
        Me.chkShowBal0.TabIndex = 43
        Me.chkShowBal0.Text = "余额为零时显示"
        '
        'chkPrintByPage
        '
        Me.chkPrintByPage.Location = New System.Drawing.Point(152, 301)
        Me.chkPrintByPage.Name = "chkPrintByPage"
        Me.chkPrintByPage.Size = New System.Drawing.Size(118, 24)
        Me.chkPrintByPage.TabIndex = 44
        Me.chkPrintByPage.Text = "按科目分页打印"
        '
        'dlgItemGenFilter
        '
        Me.AcceptButton = Me.btnEnter
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(282, 372)
        Me.Controls.Add(Me.chkPrintByPage)
        Me.Controls.Add(Me.chkShowBal0)
        Me.Controls.Add(Me.chkItemShow)
        Me.Controls.Add(Me.chkOnlyShowDC)
        Me.Controls.Add(Me.Butexit)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GBPeriod)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgItemGenFilter"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "过滤条件"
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
