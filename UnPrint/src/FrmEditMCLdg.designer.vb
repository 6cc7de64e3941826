<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEditMCLdg
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmEditMCLdg))
        Me.btnAcct = New System.Windows.Forms.Button
        Me.cbAcct = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Butexit = New System.Windows.Forms.Button
        Me.btnEnter = New System.Windows.Forms.Button
        Me.cbMclName = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.NumUpDoLevenl = New System.Windows.Forms.NumericUpDown
        Me.chkLevMCl = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.labAcctName = New System.Windows.Forms.Label
        Me.btnAutoFill = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lstvAcct = New System.Windows.Forms.ListView
        Me.cAcctID = New System.Windows.Forms.ColumnHeader
        Me.cAcctName = New System.Windows.Forms.ColumnHeader
        Me.MclToolBar = New System.Windows.Forms.ToolBar
        Me.tbbFirst = New System.Windows.Forms.ToolBarButton
        Me.tbbPre = New System.Windows.Forms.ToolBarButton
        Me.tbbNext = New System.Windows.Forms.ToolBarButton
        Me.tbbLast = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.tbbDesign = New System.Windows.Forms.ToolBarButton
        Me.tbbSep = New System.Windows.Forms.ToolBarButton
        Me.tbbSave = New System.Windows.Forms.ToolBarButton
        Me.tbbDel = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnDel = New System.Windows.Forms.Button
        CType(Me.NumUpDoLevenl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAcct
        '
        Me.btnAcct.Enabled = False
        Me.btnAcct.Image = CType(resources.GetObject("btnAcct.Image"), System.Drawing.Image)
        Me.btnAcct.Location = New System.Drawing.Point(200, 14)
        Me.btnAcct.Name = "btnAcct"
        Me.btnAcct.Size = New System.Drawing.Size(24, 22)
        Me.btnAcct.TabIndex = 58
        '
        'cbAcct
        '
        Me.cbAcct.BackColor = System.Drawing.Color.White
        Me.cbAcct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbAcct.Enabled = False
        Me.cbAcct.Location = New System.Drawing.Point(102, 14)
        Me.cbAcct.Name = "cbAcct"
        Me.cbAcct.Size = New System.Drawing.Size(101, 20)
        Me.cbAcct.TabIndex = 57
        Me.cbAcct.Tag = "1"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(26, 17)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(70, 16)
        Me.Label9.TabIndex = 59
        Me.Label9.Text = "会计科目："
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Butexit
        '
        Me.Butexit.Location = New System.Drawing.Point(303, 107)
        Me.Butexit.Name = "Butexit"
        Me.Butexit.Size = New System.Drawing.Size(64, 24)
        Me.Butexit.TabIndex = 61
        Me.Butexit.Text = "取消(&C)"
        '
        'btnEnter
        '
        Me.btnEnter.Location = New System.Drawing.Point(303, 59)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(64, 24)
        Me.btnEnter.TabIndex = 60
        Me.btnEnter.Text = "确定(&O)"
        '
        'cbMclName
        '
        Me.cbMclName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbMclName.Enabled = False
        Me.cbMclName.Location = New System.Drawing.Point(102, 65)
        Me.cbMclName.Name = "cbMclName"
        Me.cbMclName.Size = New System.Drawing.Size(169, 20)
        Me.cbMclName.TabIndex = 62
        Me.cbMclName.Tag = "1"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(5, 66)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(91, 16)
        Me.Label1.TabIndex = 63
        Me.Label1.Text = "多栏账名称："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NumUpDoLevenl
        '
        Me.NumUpDoLevenl.BackColor = System.Drawing.Color.White
        Me.NumUpDoLevenl.Enabled = False
        Me.NumUpDoLevenl.Location = New System.Drawing.Point(7, 41)
        Me.NumUpDoLevenl.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumUpDoLevenl.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumUpDoLevenl.Name = "NumUpDoLevenl"
        Me.NumUpDoLevenl.ReadOnly = True
        Me.NumUpDoLevenl.Size = New System.Drawing.Size(87, 21)
        Me.NumUpDoLevenl.TabIndex = 64
        Me.NumUpDoLevenl.Tag = "1"
        Me.NumUpDoLevenl.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumUpDoLevenl.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkLevMCl
        '
        Me.chkLevMCl.Enabled = False
        Me.chkLevMCl.Location = New System.Drawing.Point(6, 11)
        Me.chkLevMCl.Name = "chkLevMCl"
        Me.chkLevMCl.Size = New System.Drawing.Size(124, 24)
        Me.chkLevMCl.TabIndex = 65
        Me.chkLevMCl.Text = "按级别设置多栏账"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.labAcctName)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.cbAcct)
        Me.GroupBox1.Controls.Add(Me.cbMclName)
        Me.GroupBox1.Controls.Add(Me.btnAcct)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 46)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(285, 96)
        Me.GroupBox1.TabIndex = 66
        Me.GroupBox1.TabStop = False
        '
        'labAcctName
        '
        Me.labAcctName.AutoSize = True
        Me.labAcctName.Location = New System.Drawing.Point(100, 43)
        Me.labAcctName.Name = "labAcctName"
        Me.labAcctName.Size = New System.Drawing.Size(0, 12)
        Me.labAcctName.TabIndex = 69
        '
        'btnAutoFill
        '
        Me.btnAutoFill.Enabled = False
        Me.btnAutoFill.Location = New System.Drawing.Point(12, 408)
        Me.btnAutoFill.Name = "btnAutoFill"
        Me.btnAutoFill.Size = New System.Drawing.Size(94, 24)
        Me.btnAutoFill.TabIndex = 68
        Me.btnAutoFill.Text = "自动编排"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkLevMCl)
        Me.GroupBox2.Controls.Add(Me.NumUpDoLevenl)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 148)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(285, 72)
        Me.GroupBox2.TabIndex = 69
        Me.GroupBox2.TabStop = False
        '
        'lstvAcct
        '
        Me.lstvAcct.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cAcctID, Me.cAcctName})
        Me.lstvAcct.Font = New System.Drawing.Font("宋体", 10.5!)
        Me.lstvAcct.FullRowSelect = True
        Me.lstvAcct.GridLines = True
        Me.lstvAcct.Location = New System.Drawing.Point(12, 226)
        Me.lstvAcct.MultiSelect = False
        Me.lstvAcct.Name = "lstvAcct"
        Me.lstvAcct.Size = New System.Drawing.Size(285, 176)
        Me.lstvAcct.TabIndex = 70
        Me.lstvAcct.UseCompatibleStateImageBehavior = False
        Me.lstvAcct.View = System.Windows.Forms.View.Details
        '
        'cAcctID
        '
        Me.cAcctID.Text = "代码"
        Me.cAcctID.Width = 98
        '
        'cAcctName
        '
        Me.cAcctName.Text = "栏目名称"
        Me.cAcctName.Width = 182
        '
        'MclToolBar
        '
        Me.MclToolBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.MclToolBar.AutoSize = False
        Me.MclToolBar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MclToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbFirst, Me.tbbPre, Me.tbbNext, Me.tbbLast, Me.ToolBarButton1, Me.tbbDesign, Me.tbbSep, Me.tbbSave, Me.tbbDel})
        Me.MclToolBar.DropDownArrows = True
        Me.MclToolBar.ImageList = Me.ImageList1
        Me.MclToolBar.Location = New System.Drawing.Point(0, 0)
        Me.MclToolBar.Name = "MclToolBar"
        Me.MclToolBar.ShowToolTips = True
        Me.MclToolBar.Size = New System.Drawing.Size(373, 40)
        Me.MclToolBar.TabIndex = 71
        '
        'tbbFirst
        '
        Me.tbbFirst.ImageKey = "tbtn_first.gif"
        Me.tbbFirst.Name = "tbbFirst"
        Me.tbbFirst.Tag = "First"
        Me.tbbFirst.Text = "第一"
        Me.tbbFirst.ToolTipText = "第一条记录"
        '
        'tbbPre
        '
        Me.tbbPre.ImageKey = "tbtn_previous.gif"
        Me.tbbPre.Name = "tbbPre"
        Me.tbbPre.Tag = "Pre"
        Me.tbbPre.Text = "上一"
        Me.tbbPre.ToolTipText = "上一条记录"
        '
        'tbbNext
        '
        Me.tbbNext.ImageKey = "tbtn_next.gif"
        Me.tbbNext.Name = "tbbNext"
        Me.tbbNext.Tag = "Next"
        Me.tbbNext.Text = "下一"
        Me.tbbNext.ToolTipText = "下一条记录"
        '
        'tbbLast
        '
        Me.tbbLast.ImageKey = "tbtn_last.gif"
        Me.tbbLast.Name = "tbbLast"
        Me.tbbLast.Tag = "Last"
        Me.tbbLast.Text = "最后"
        Me.tbbLast.ToolTipText = "最后一条记录"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbDesign
        '
        Me.tbbDesign.ImageKey = "tbtn_bill.gif"
        Me.tbbDesign.Name = "tbbDesign"
        Me.tbbDesign.Tag = "Add"
        Me.tbbDesign.Text = "新增"
        Me.tbbDesign.ToolTipText = "新增"
        '
        'tbbSep
        '
        Me.tbbSep.ImageKey = "tbtn_addcredence.gif"
        Me.tbbSep.Name = "tbbSep"
        Me.tbbSep.Tag = "Modify"
        Me.tbbSep.Text = "编辑"
        Me.tbbSep.ToolTipText = "编辑"
        '
        'tbbSave
        '
        Me.tbbSave.ImageKey = "tbtn_save.gif"
        Me.tbbSave.Name = "tbbSave"
        Me.tbbSave.Tag = "Save"
        Me.tbbSave.Text = "保存"
        Me.tbbSave.ToolTipText = "保存"
        '
        'tbbDel
        '
        Me.tbbDel.ImageKey = "tbtn_delete.gif"
        Me.tbbDel.Name = "tbbDel"
        Me.tbbDel.Tag = "Delete"
        Me.tbbDel.Text = "删除"
        Me.tbbDel.ToolTipText = "删除"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "tbtn_first.gif")
        Me.ImageList1.Images.SetKeyName(1, "tbtn_previous.gif")
        Me.ImageList1.Images.SetKeyName(2, "tbtn_next.gif")
        Me.ImageList1.Images.SetKeyName(3, "tbtn_last.gif")
        Me.ImageList1.Images.SetKeyName(4, "tbtn_save.gif")
        Me.ImageList1.Images.SetKeyName(5, "tbtn_addcredence.gif")
        Me.ImageList1.Images.SetKeyName(6, "tbtn_bill.gif")
        Me.ImageList1.Images.SetKeyName(7, "tbtn_delete.gif")
        '
        'btnDel
        '
        Me.btnDel.Enabled = False
        Me.btnDel.Location = New System.Drawing.Point(217, 408)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(80, 24)
        Me.btnDel.TabIndex = 72
        Me.btnDel.Text = "删除(&D)"
        '
        'FrmEditMCLdg
        '
        Me.AcceptButton = Me.btnEnter
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(373, 438)
        Me.Controls.Add(Me.btnDel)
        Me.Controls.Add(Me.MclToolBar)
        Me.Controls.Add(Me.lstvAcct)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnAutoFill)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Butexit)
        Me.Controls.Add(Me.btnEnter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmEditMCLdg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "多栏式明细账定义"
        CType(Me.NumUpDoLevenl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnAcct As System.Windows.Forms.Button
    Friend WithEvents cbAcct As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Butexit As System.Windows.Forms.Button
    Friend WithEvents btnEnter As System.Windows.Forms.Button
    Friend WithEvents cbMclName As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NumUpDoLevenl As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkLevMCl As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnAutoFill As System.Windows.Forms.Button
    Friend WithEvents labAcctName As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lstvAcct As System.Windows.Forms.ListView
    Friend WithEvents cAcctID As System.Windows.Forms.ColumnHeader
    Friend WithEvents cAcctName As System.Windows.Forms.ColumnHeader
    Private WithEvents MclToolBar As System.Windows.Forms.ToolBar
    Private WithEvents tbbAdd As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbMod As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbFirst As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbPre As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbNext As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbLast As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tbbDel As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbMclAdd As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbModify As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbDesign As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbSep As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnDel As System.Windows.Forms.Button
End Class
