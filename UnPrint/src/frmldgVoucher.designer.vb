<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmldgVoucher
    Inherits UnPrint.frmCommon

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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmldgVoucher))
        Me.VchLdg = New AxLEDGER50Lib.AxLedger50
        Me.MI_NameNum = New System.Windows.Forms.MenuItem
        Me.MI_TreeExpa = New System.Windows.Forms.MenuItem
        Me.MI_TreeColl = New System.Windows.Forms.MenuItem
        Me.MI_Allitem = New System.Windows.Forms.MenuItem
        Me.MI_AllClear = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MI_DateName = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.TreeView = New System.Windows.Forms.TreeView
        Me.ContMenuTree = New System.Windows.Forms.ContextMenu
        Me.MIVchTree = New System.Windows.Forms.MenuItem
        Me.MI_DateNum = New System.Windows.Forms.MenuItem
        Me.NotePrint1 = New UnPrint.NotePrint
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.lab = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        CType(Me.VchLdg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'VchLdg
        '
        Me.VchLdg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VchLdg.Location = New System.Drawing.Point(179, 85)
        Me.VchLdg.Name = "VchLdg"
        Me.VchLdg.OcxState = CType(resources.GetObject("VchLdg.OcxState"), System.Windows.Forms.AxHost.State)
        Me.VchLdg.Size = New System.Drawing.Size(528, 376)
        Me.VchLdg.TabIndex = 14
        '
        'MI_NameNum
        '
        Me.MI_NameNum.Index = 4
        Me.MI_NameNum.Text = "按凭证字号排序"
        '
        'MI_TreeExpa
        '
        Me.MI_TreeExpa.Index = 1
        Me.MI_TreeExpa.Text = "展开(&E)..."
        '
        'MI_TreeColl
        '
        Me.MI_TreeColl.Index = 2
        Me.MI_TreeColl.Text = "折叠(&C)..."
        '
        'MI_Allitem
        '
        Me.MI_Allitem.Index = 3
        Me.MI_Allitem.Text = "选定所有项(A)..."
        '
        'MI_AllClear
        '
        Me.MI_AllClear.Index = 4
        Me.MI_AllClear.Text = "清除所有选定项(D)..."
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 3
        Me.MenuItem5.Text = "-"
        '
        'MI_DateName
        '
        Me.MI_DateName.Checked = True
        Me.MI_DateName.Index = 2
        Me.MI_DateName.Text = "按日期和凭证字排序"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "-"
        '
        'TreeView
        '
        Me.TreeView.CheckBoxes = True
        Me.TreeView.ContextMenu = Me.ContMenuTree
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView.Location = New System.Drawing.Point(0, 16)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.Size = New System.Drawing.Size(176, 360)
        Me.TreeView.TabIndex = 13
        '
        'ContMenuTree
        '
        Me.ContMenuTree.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIVchTree, Me.MI_TreeExpa, Me.MI_TreeColl, Me.MI_Allitem, Me.MI_AllClear})
        '
        'MIVchTree
        '
        Me.MIVchTree.Index = 0
        Me.MIVchTree.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MI_DateNum, Me.MenuItem3, Me.MI_DateName, Me.MenuItem5, Me.MI_NameNum})
        Me.MIVchTree.Text = "凭证树排序(&S)"
        '
        'MI_DateNum
        '
        Me.MI_DateNum.Index = 0
        Me.MI_DateNum.Text = "按日期和凭证号排序"
        '
        'NotePrint1
        '
        Me.NotePrint1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NotePrint1.Location = New System.Drawing.Point(0, 0)
        Me.NotePrint1.Name = "NotePrint1"
        Me.NotePrint1.NoteType = UnPrint.eNoteType.Voucher
        Me.NotePrint1.ShowDirection = True
        Me.NotePrint1.ShowFirst = True
        Me.NotePrint1.ShowLast = True
        Me.NotePrint1.ShowNext = True
        Me.NotePrint1.ShowPre = True
        Me.NotePrint1.ShowToolBar = True
        Me.NotePrint1.ShowTreeBtn = True
        Me.NotePrint1.Size = New System.Drawing.Size(707, 85)
        Me.NotePrint1.TabIndex = 12
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = -1
        Me.MenuItem2.Text = "清除所有选定项(D)..."
        '
        'lab
        '
        Me.lab.Dock = System.Windows.Forms.DockStyle.Top
        Me.lab.Location = New System.Drawing.Point(0, 0)
        Me.lab.Name = "lab"
        Me.lab.Size = New System.Drawing.Size(176, 16)
        Me.lab.TabIndex = 15
        Me.lab.Text = "[打印、预览选定项]"
        Me.lab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TreeView)
        Me.Panel1.Controls.Add(Me.lab)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 85)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(176, 376)
        Me.Panel1.TabIndex = 17
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(176, 85)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 376)
        Me.Splitter1.TabIndex = 19
        Me.Splitter1.TabStop = False
        '
        'frmldgVoucher
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(707, 461)
        Me.Controls.Add(Me.VchLdg)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.NotePrint1)
        Me.Name = "frmldgVoucher"
        Me.Text = "会计分录序时簿"
        Me.Controls.SetChildIndex(Me.NotePrint1, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.Splitter1, 0)
        Me.Controls.SetChildIndex(Me.VchLdg, 0)
        CType(Me.VchLdg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents VchLdg As AxLEDGER50Lib.AxLedger50
    Friend WithEvents MI_NameNum As System.Windows.Forms.MenuItem
    Friend WithEvents MI_TreeExpa As System.Windows.Forms.MenuItem
    Friend WithEvents MI_TreeColl As System.Windows.Forms.MenuItem
    Friend WithEvents MI_Allitem As System.Windows.Forms.MenuItem
    Friend WithEvents MI_AllClear As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MI_DateName As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents ContMenuTree As System.Windows.Forms.ContextMenu
    Friend WithEvents MIVchTree As System.Windows.Forms.MenuItem
    Friend WithEvents MI_DateNum As System.Windows.Forms.MenuItem
    Friend WithEvents NotePrint1 As UnPrint.NotePrint
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents lab As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter

End Class
