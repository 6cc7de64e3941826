<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgPrintSet
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents cbPrevNext As System.Windows.Forms.CheckBox
    Friend WithEvents tab As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ckbDefaultPrint As System.Windows.Forms.CheckBox
    Friend WithEvents rdbHor As System.Windows.Forms.RadioButton
    Friend WithEvents rdbVer As System.Windows.Forms.RadioButton
    Friend WithEvents pcbHor As System.Windows.Forms.PictureBox
    Friend WithEvents pcbVer As System.Windows.Forms.PictureBox
    Friend WithEvents cbxPrinter As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents nupModelH As System.Windows.Forms.NumericUpDown
    Friend WithEvents nupModelV As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents nupPrinterX As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents nupPrinterY As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtPerPage As System.Windows.Forms.TextBox
    Friend WithEvents txtPagesOffSet As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents txtHopeHeight As System.Windows.Forms.TextBox
    Friend WithEvents txtPrintHeight As System.Windows.Forms.TextBox
    Friend WithEvents txtExp As System.Windows.Forms.TextBox
    Friend WithEvents txtPrintUser As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents labPrinter As System.Windows.Forms.Label
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cbxNDFs As System.Windows.Forms.ComboBox
    Friend WithEvents cbxFirstLayer As System.Windows.Forms.CheckBox
    Friend WithEvents cbxCompany As System.Windows.Forms.ComboBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgPrintSet))
        Me.tab = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox13 = New System.Windows.Forms.GroupBox
        Me.cbPrevNext = New System.Windows.Forms.CheckBox
        Me.cbxFirstLayer = New System.Windows.Forms.CheckBox
        Me.cbxNDFs = New System.Windows.Forms.ComboBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.pcbVer = New System.Windows.Forms.PictureBox
        Me.pcbHor = New System.Windows.Forms.PictureBox
        Me.cbxPrinter = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rdbHor = New System.Windows.Forms.RadioButton
        Me.rdbVer = New System.Windows.Forms.RadioButton
        Me.ckbDefaultPrint = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.nupModelH = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.nupModelV = New System.Windows.Forms.NumericUpDown
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.nupPrinterX = New System.Windows.Forms.NumericUpDown
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.nupPrinterY = New System.Windows.Forms.NumericUpDown
        Me.labPrinter = New System.Windows.Forms.Label
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtPagesOffSet = New System.Windows.Forms.NumericUpDown
        Me.txtPerPage = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.txtHopeHeight = New System.Windows.Forms.TextBox
        Me.txtPrintHeight = New System.Windows.Forms.TextBox
        Me.txtExp = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.cbxCompany = New System.Windows.Forms.ComboBox
        Me.txtPrintUser = New System.Windows.Forms.TextBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.tab.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        CType(Me.pcbVer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pcbHor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nupModelH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nupModelV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nupPrinterX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nupPrinterY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.txtPagesOffSet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.SuspendLayout()
        '
        'tab
        '
        Me.tab.Controls.Add(Me.TabPage1)
        Me.tab.Controls.Add(Me.TabPage2)
        Me.tab.Controls.Add(Me.TabPage3)
        Me.tab.Controls.Add(Me.TabPage4)
        Me.tab.Controls.Add(Me.TabPage5)
        Me.tab.Controls.Add(Me.TabPage6)
        Me.tab.Location = New System.Drawing.Point(8, 8)
        Me.tab.Name = "tab"
        Me.tab.SelectedIndex = 0
        Me.tab.Size = New System.Drawing.Size(416, 280)
        Me.tab.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox13)
        Me.TabPage1.Controls.Add(Me.GroupBox12)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(408, 255)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "基本"
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.cbPrevNext)
        Me.GroupBox13.Controls.Add(Me.cbxFirstLayer)
        Me.GroupBox13.Controls.Add(Me.cbxNDFs)
        Me.GroupBox13.Controls.Add(Me.Label14)
        Me.GroupBox13.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(392, 69)
        Me.GroupBox13.TabIndex = 7
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "套打模板"
        '
        'cbPrevNext
        '
        Me.cbPrevNext.Location = New System.Drawing.Point(301, 39)
        Me.cbPrevNext.Name = "cbPrevNext"
        Me.cbPrevNext.Size = New System.Drawing.Size(85, 24)
        Me.cbPrevNext.TabIndex = 3
        Me.cbPrevNext.Text = "承前过次页"
        '
        'cbxFirstLayer
        '
        Me.cbxFirstLayer.Location = New System.Drawing.Point(301, 9)
        Me.cbxFirstLayer.Name = "cbxFirstLayer"
        Me.cbxFirstLayer.Size = New System.Drawing.Size(85, 24)
        Me.cbxFirstLayer.TabIndex = 2
        Me.cbxFirstLayer.Text = "打印第一层"
        '
        'cbxNDFs
        '
        Me.cbxNDFs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxNDFs.Location = New System.Drawing.Point(72, 24)
        Me.cbxNDFs.Name = "cbxNDFs"
        Me.cbxNDFs.Size = New System.Drawing.Size(189, 20)
        Me.cbxNDFs.TabIndex = 1
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 28)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(72, 16)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "使用模板："
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.pcbVer)
        Me.GroupBox12.Controls.Add(Me.pcbHor)
        Me.GroupBox12.Controls.Add(Me.cbxPrinter)
        Me.GroupBox12.Controls.Add(Me.GroupBox1)
        Me.GroupBox12.Controls.Add(Me.ckbDefaultPrint)
        Me.GroupBox12.Controls.Add(Me.Label1)
        Me.GroupBox12.Location = New System.Drawing.Point(8, 83)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(392, 169)
        Me.GroupBox12.TabIndex = 6
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "选择打印机"
        '
        'pcbVer
        '
        Me.pcbVer.Image = CType(resources.GetObject("pcbVer.Image"), System.Drawing.Image)
        Me.pcbVer.Location = New System.Drawing.Point(290, 70)
        Me.pcbVer.Name = "pcbVer"
        Me.pcbVer.Size = New System.Drawing.Size(66, 92)
        Me.pcbVer.TabIndex = 5
        Me.pcbVer.TabStop = False
        '
        'pcbHor
        '
        Me.pcbHor.Image = CType(resources.GetObject("pcbHor.Image"), System.Drawing.Image)
        Me.pcbHor.Location = New System.Drawing.Point(266, 78)
        Me.pcbHor.Name = "pcbHor"
        Me.pcbHor.Size = New System.Drawing.Size(106, 76)
        Me.pcbHor.TabIndex = 4
        Me.pcbHor.TabStop = False
        '
        'cbxPrinter
        '
        Me.cbxPrinter.BackColor = System.Drawing.Color.White
        Me.cbxPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPrinter.Location = New System.Drawing.Point(10, 44)
        Me.cbxPrinter.Name = "cbxPrinter"
        Me.cbxPrinter.Size = New System.Drawing.Size(368, 20)
        Me.cbxPrinter.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdbHor)
        Me.GroupBox1.Controls.Add(Me.rdbVer)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 70)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(120, 80)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "方向"
        '
        'rdbHor
        '
        Me.rdbHor.Location = New System.Drawing.Point(16, 48)
        Me.rdbHor.Name = "rdbHor"
        Me.rdbHor.Size = New System.Drawing.Size(80, 24)
        Me.rdbHor.TabIndex = 0
        Me.rdbHor.Text = "横向进纸"
        '
        'rdbVer
        '
        Me.rdbVer.Location = New System.Drawing.Point(16, 21)
        Me.rdbVer.Name = "rdbVer"
        Me.rdbVer.Size = New System.Drawing.Size(72, 24)
        Me.rdbVer.TabIndex = 0
        Me.rdbVer.Text = "纵向进纸"
        '
        'ckbDefaultPrint
        '
        Me.ckbDefaultPrint.Location = New System.Drawing.Point(274, 17)
        Me.ckbDefaultPrint.Name = "ckbDefaultPrint"
        Me.ckbDefaultPrint.Size = New System.Drawing.Size(112, 24)
        Me.ckbDefaultPrint.TabIndex = 1
        Me.ckbDefaultPrint.Text = "使用默认打印机"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "打印机名称："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 21)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(408, 255)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "模板偏移"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 184)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(392, 64)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(376, 16)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "说明：水平(X)值为正时，内容向右移动，为负时，内容向左移动。"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 40)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(376, 16)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "      垂直(Y)值为正时，内容向下移动，为负时，内容向上移动。"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.PictureBox1)
        Me.GroupBox2.Controls.Add(Me.nupModelH)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.nupModelV)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 15)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(392, 163)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "模板水平垂直偏移(仅对当前模板起作用)"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(182, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "示意图："
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(181, 45)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(200, 108)
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'nupModelH
        '
        Me.nupModelH.Location = New System.Drawing.Point(96, 40)
        Me.nupModelH.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.nupModelH.Minimum = New Decimal(New Integer() {2000, 0, 0, -2147483648})
        Me.nupModelH.Name = "nupModelH"
        Me.nupModelH.Size = New System.Drawing.Size(64, 21)
        Me.nupModelH.TabIndex = 2
        Me.nupModelH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 128)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(128, 16)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "偏移设置单位0.1mm。"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "水平方向(X)："
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "垂直方向(Y)："
        '
        'nupModelV
        '
        Me.nupModelV.Location = New System.Drawing.Point(96, 78)
        Me.nupModelV.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.nupModelV.Minimum = New Decimal(New Integer() {2000, 0, 0, -2147483648})
        Me.nupModelV.Name = "nupModelV"
        Me.nupModelV.Size = New System.Drawing.Size(64, 21)
        Me.nupModelV.TabIndex = 2
        Me.nupModelV.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Controls.Add(Me.GroupBox5)
        Me.TabPage3.Location = New System.Drawing.Point(4, 21)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(408, 255)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "打印头偏移"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 182)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(392, 74)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(376, 56)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "说明：当你发现模板在不同打印机上打印时，发生不同程度的偏差，并且你确定放纸方式完全相同。那可能就是打印头的误差造成。你可以使用打印头误差调整来校准。否则，建议不要使用本功能，而采用模板调整即可。"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label10)
        Me.GroupBox5.Controls.Add(Me.PictureBox2)
        Me.GroupBox5.Controls.Add(Me.nupPrinterX)
        Me.GroupBox5.Controls.Add(Me.Label11)
        Me.GroupBox5.Controls.Add(Me.Label12)
        Me.GroupBox5.Controls.Add(Me.Label13)
        Me.GroupBox5.Controls.Add(Me.nupPrinterY)
        Me.GroupBox5.Controls.Add(Me.labPrinter)
        Me.GroupBox5.Location = New System.Drawing.Point(8, 15)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(392, 161)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "调整打印头位置(影响所有模板)"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(182, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 16)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "示意图："
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(181, 40)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(200, 108)
        Me.PictureBox2.TabIndex = 3
        Me.PictureBox2.TabStop = False
        '
        'nupPrinterX
        '
        Me.nupPrinterX.Location = New System.Drawing.Point(96, 26)
        Me.nupPrinterX.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.nupPrinterX.Minimum = New Decimal(New Integer() {2000, 0, 0, -2147483648})
        Me.nupPrinterX.Name = "nupPrinterX"
        Me.nupPrinterX.Size = New System.Drawing.Size(64, 21)
        Me.nupPrinterX.TabIndex = 2
        Me.nupPrinterX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 86)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(128, 16)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "偏移设置单位0.1mm。"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 30)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 16)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "水平方向(X)："
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 58)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(88, 16)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "垂直方向(Y)："
        '
        'nupPrinterY
        '
        Me.nupPrinterY.Location = New System.Drawing.Point(96, 56)
        Me.nupPrinterY.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.nupPrinterY.Minimum = New Decimal(New Integer() {2000, 0, 0, -2147483648})
        Me.nupPrinterY.Name = "nupPrinterY"
        Me.nupPrinterY.Size = New System.Drawing.Size(64, 21)
        Me.nupPrinterY.TabIndex = 2
        Me.nupPrinterY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labPrinter
        '
        Me.labPrinter.Location = New System.Drawing.Point(8, 110)
        Me.labPrinter.Name = "labPrinter"
        Me.labPrinter.Size = New System.Drawing.Size(168, 44)
        Me.labPrinter.TabIndex = 1
        Me.labPrinter.Text = "当前打印机：\\192.168.14.123\Microsoft Office Document Image Writer"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox7)
        Me.TabPage4.Controls.Add(Me.GroupBox6)
        Me.TabPage4.Location = New System.Drawing.Point(4, 21)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(408, 255)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "连打走纸偏移"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label17)
        Me.GroupBox7.Location = New System.Drawing.Point(8, 184)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(392, 64)
        Me.GroupBox7.TabIndex = 2
        Me.GroupBox7.TabStop = False
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(8, 16)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(376, 40)
        Me.Label17.TabIndex = 4
        Me.Label17.Text = "说明：不同纸张不同打印机可能有不同的调整值。这与打印机走纸精度与纸张的高度精准度有关。走纸调整对非针式打印机无效。"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label16)
        Me.GroupBox6.Controls.Add(Me.txtPagesOffSet)
        Me.GroupBox6.Controls.Add(Me.txtPerPage)
        Me.GroupBox6.Controls.Add(Me.Label9)
        Me.GroupBox6.Controls.Add(Me.Label15)
        Me.GroupBox6.Location = New System.Drawing.Point(8, 15)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(392, 163)
        Me.GroupBox6.TabIndex = 1
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "针式打印机连打走纸偏差"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(24, 136)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(328, 16)
        Me.Label16.TabIndex = 3
        Me.Label16.Text = "正数为向前走纸，负数为向后走纸，0为正常走纸。"
        '
        'txtPagesOffSet
        '
        Me.txtPagesOffSet.Location = New System.Drawing.Point(56, 87)
        Me.txtPagesOffSet.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.txtPagesOffSet.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.txtPagesOffSet.Name = "txtPagesOffSet"
        Me.txtPagesOffSet.Size = New System.Drawing.Size(64, 21)
        Me.txtPagesOffSet.TabIndex = 2
        Me.txtPagesOffSet.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPerPage
        '
        Me.txtPerPage.Location = New System.Drawing.Point(56, 39)
        Me.txtPerPage.Name = "txtPerPage"
        Me.txtPerPage.Size = New System.Drawing.Size(64, 21)
        Me.txtPerPage.TabIndex = 1
        Me.txtPerPage.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(24, 43)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(136, 16)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "每               页"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(24, 89)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(160, 16)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "调整            个0.1mm。"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.GroupBox9)
        Me.TabPage5.Controls.Add(Me.GroupBox8)
        Me.TabPage5.Location = New System.Drawing.Point(4, 21)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(408, 255)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "打印精度偏差"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Label21)
        Me.GroupBox9.Location = New System.Drawing.Point(8, 152)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(392, 96)
        Me.GroupBox9.TabIndex = 6
        Me.GroupBox9.TabStop = False
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(8, 16)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(376, 72)
        Me.Label21.TabIndex = 4
        Me.Label21.Text = "说明：当打印单页有超过20行以上数据的账簿时(如：日记帐)，有时会发现无论如何调整水平垂直偏差，均无法与底图对齐，或者是上齐下不齐，或者是下齐上不齐，这可能是打印精度造成的问题，你可以通过测量实际套打纸表体高度和打印高度，在此进行设置。打印时会自动进行调整，达到对齐的效果。非此情况，不要使用。"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.txtHopeHeight)
        Me.GroupBox8.Controls.Add(Me.txtPrintHeight)
        Me.GroupBox8.Controls.Add(Me.txtExp)
        Me.GroupBox8.Controls.Add(Me.Label22)
        Me.GroupBox8.Controls.Add(Me.Label19)
        Me.GroupBox8.Controls.Add(Me.Label20)
        Me.GroupBox8.Controls.Add(Me.Label18)
        Me.GroupBox8.Controls.Add(Me.Label23)
        Me.GroupBox8.Controls.Add(Me.Label24)
        Me.GroupBox8.Controls.Add(Me.Label25)
        Me.GroupBox8.Controls.Add(Me.Label26)
        Me.GroupBox8.Location = New System.Drawing.Point(8, 15)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(392, 130)
        Me.GroupBox8.TabIndex = 5
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "表体打印精度调整"
        '
        'txtHopeHeight
        '
        Me.txtHopeHeight.Location = New System.Drawing.Point(100, 25)
        Me.txtHopeHeight.Name = "txtHopeHeight"
        Me.txtHopeHeight.Size = New System.Drawing.Size(56, 21)
        Me.txtHopeHeight.TabIndex = 2
        Me.txtHopeHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPrintHeight
        '
        Me.txtPrintHeight.Location = New System.Drawing.Point(100, 61)
        Me.txtPrintHeight.Name = "txtPrintHeight"
        Me.txtPrintHeight.Size = New System.Drawing.Size(56, 21)
        Me.txtPrintHeight.TabIndex = 2
        Me.txtPrintHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtExp
        '
        Me.txtExp.BackColor = System.Drawing.Color.White
        Me.txtExp.Enabled = False
        Me.txtExp.Location = New System.Drawing.Point(100, 97)
        Me.txtExp.Name = "txtExp"
        Me.txtExp.Size = New System.Drawing.Size(56, 21)
        Me.txtExp.TabIndex = 2
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(224, 26)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(160, 16)
        Me.Label22.TabIndex = 1
        Me.Label22.Text = "提示："
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(8, 30)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(96, 16)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "表体期望高度："
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(8, 66)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(96, 16)
        Me.Label20.TabIndex = 0
        Me.Label20.Text = "实际打印高度："
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(8, 102)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(96, 16)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "实际打印误差："
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(224, 50)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(160, 16)
        Me.Label23.TabIndex = 1
        Me.Label23.Text = "1、打印误差不允许超过5%；"
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(224, 74)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(160, 30)
        Me.Label24.TabIndex = 1
        Me.Label24.Text = "2、误差小于0.1%时，调整精度无法达到，设置无效。"
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(159, 30)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(48, 16)
        Me.Label25.TabIndex = 1
        Me.Label25.Text = "个0.1mm"
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(159, 66)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(48, 16)
        Me.Label26.TabIndex = 1
        Me.Label26.Text = "个0.1mm"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.GroupBox10)
        Me.TabPage6.Controls.Add(Me.GroupBox11)
        Me.TabPage6.Location = New System.Drawing.Point(4, 21)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(408, 255)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "信息选项"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Label28)
        Me.GroupBox10.Location = New System.Drawing.Point(8, 180)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(392, 64)
        Me.GroupBox10.TabIndex = 4
        Me.GroupBox10.TabStop = False
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(8, 16)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(376, 40)
        Me.Label28.TabIndex = 4
        Me.Label28.Text = "说明：此处设置的打印人，将会出现在所有打印的凭证和账簿中。这里的核算单位，来自您在进行软件注册时绑定的核算单位名称，同样会出现在您所有打印的凭证和账簿中。"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.cbxCompany)
        Me.GroupBox11.Controls.Add(Me.txtPrintUser)
        Me.GroupBox11.Controls.Add(Me.Label27)
        Me.GroupBox11.Controls.Add(Me.Label29)
        Me.GroupBox11.Location = New System.Drawing.Point(8, 11)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(392, 163)
        Me.GroupBox11.TabIndex = 3
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "信息设置"
        '
        'cbxCompany
        '
        Me.cbxCompany.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCompany.Location = New System.Drawing.Point(98, 64)
        Me.cbxCompany.Name = "cbxCompany"
        Me.cbxCompany.Size = New System.Drawing.Size(256, 20)
        Me.cbxCompany.TabIndex = 4
        '
        'txtPrintUser
        '
        Me.txtPrintUser.Location = New System.Drawing.Point(98, 29)
        Me.txtPrintUser.Name = "txtPrintUser"
        Me.txtPrintUser.Size = New System.Drawing.Size(96, 21)
        Me.txtPrintUser.TabIndex = 1
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(42, 32)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(56, 16)
        Me.Label27.TabIndex = 0
        Me.Label27.Text = "打印人："
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(7, 66)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(89, 12)
        Me.Label29.TabIndex = 3
        Me.Label29.Text = "核算单位名称："
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(256, 296)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 24)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(352, 296)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 24)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "取消(&C)"
        '
        'dlgPrintSet
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(434, 328)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.tab)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgPrintSet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "套打设置"
        Me.tab.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        CType(Me.pcbVer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pcbHor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nupModelH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nupModelV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nupPrinterX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nupPrinterY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.txtPagesOffSet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
