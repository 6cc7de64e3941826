Partial Class NotePrint
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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

    Private WithEvents toolbar As System.Windows.Forms.ToolBar
    Private WithEvents tbbFilter As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbRefresh As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbFirst As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbPre As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbNext As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbLast As System.Windows.Forms.ToolBarButton
    Private WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbExit As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Private WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbSep As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbPrint As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbPrintView As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbPrintSet As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbDesign As System.Windows.Forms.ToolBarButton
    Private WithEvents tbbShowTree As System.Windows.Forms.ToolBarButton
    Private WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Private WithEvents pnlLeft As System.Windows.Forms.Panel
    Private WithEvents pnlRight As System.Windows.Forms.Panel
    Private WithEvents labPrint As System.Windows.Forms.Label
    Private WithEvents labPage As System.Windows.Forms.Label
    Private WithEvents labNoteName As System.Windows.Forms.Label
    Private WithEvents labMSG1 As System.Windows.Forms.Label
    Private WithEvents labMainMSG As System.Windows.Forms.Label
    Private WithEvents labMSG2 As System.Windows.Forms.Label
    Friend WithEvents labLine As System.Windows.Forms.Label
    Private WithEvents Note As AxNOTELib.AxNote
    Private WithEvents linklabPrintSet As System.Windows.Forms.LinkLabel

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NotePrint))
        Me.toolbar = New System.Windows.Forms.ToolBar()
        Me.tbbFilter = New System.Windows.Forms.ToolBarButton()
        Me.tbbShowTree = New System.Windows.Forms.ToolBarButton()
        Me.tbbRefresh = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton()
        Me.tbbPrint = New System.Windows.Forms.ToolBarButton()
        Me.tbbPrintView = New System.Windows.Forms.ToolBarButton()
        Me.tbbPrintSet = New System.Windows.Forms.ToolBarButton()
        Me.tbbDesign = New System.Windows.Forms.ToolBarButton()
        Me.tbbSep = New System.Windows.Forms.ToolBarButton()
        Me.tbbFirst = New System.Windows.Forms.ToolBarButton()
        Me.tbbPre = New System.Windows.Forms.ToolBarButton()
        Me.tbbNext = New System.Windows.Forms.ToolBarButton()
        Me.tbbLast = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton()
        Me.tbbExit = New System.Windows.Forms.ToolBarButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.labMSG2 = New System.Windows.Forms.Label()
        Me.labMainMSG = New System.Windows.Forms.Label()
        Me.labMSG1 = New System.Windows.Forms.Label()
        Me.labNoteName = New System.Windows.Forms.Label()
        Me.pnlRight = New System.Windows.Forms.Panel()
        Me.labPage = New System.Windows.Forms.Label()
        Me.labLine = New System.Windows.Forms.Label()
        Me.linklabPrintSet = New System.Windows.Forms.LinkLabel()
        Me.labPrint = New System.Windows.Forms.Label()
        Me.Note = New AxNOTELib.AxNote()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PictureBox1.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        CType(Me.Note, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'toolbar
        '
        Me.toolbar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.toolbar.AutoSize = False
        Me.toolbar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbFilter, Me.tbbShowTree, Me.tbbRefresh, Me.ToolBarButton2, Me.tbbPrint, Me.tbbPrintView, Me.tbbPrintSet, Me.tbbDesign, Me.tbbSep, Me.tbbFirst, Me.tbbPre, Me.tbbNext, Me.tbbLast, Me.ToolBarButton1, Me.tbbExit})
        Me.toolbar.DropDownArrows = True
        Me.toolbar.ImageList = Me.ImageList1
        Me.toolbar.Location = New System.Drawing.Point(0, 0)
        Me.toolbar.Name = "toolbar"
        Me.toolbar.ShowToolTips = True
        Me.toolbar.Size = New System.Drawing.Size(783, 39)
        Me.toolbar.TabIndex = 0
        '
        'tbbFilter
        '
        Me.tbbFilter.ImageIndex = 0
        Me.tbbFilter.Name = "tbbFilter"
        Me.tbbFilter.Tag = "Filter"
        Me.tbbFilter.Text = "过滤"
        Me.tbbFilter.ToolTipText = "设置过滤条件"
        '
        'tbbShowTree
        '
        Me.tbbShowTree.ImageIndex = 1
        Me.tbbShowTree.Name = "tbbShowTree"
        Me.tbbShowTree.Tag = "ShowTree"
        Me.tbbShowTree.Text = "凭证树"
        Me.tbbShowTree.ToolTipText = "显示树型工具"
        '
        'tbbRefresh
        '
        Me.tbbRefresh.ImageIndex = 2
        Me.tbbRefresh.Name = "tbbRefresh"
        Me.tbbRefresh.Tag = "Refresh"
        Me.tbbRefresh.Text = "刷新"
        Me.tbbRefresh.ToolTipText = "重新载入数据"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Name = "ToolBarButton2"
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbPrint
        '
        Me.tbbPrint.ImageIndex = 3
        Me.tbbPrint.Name = "tbbPrint"
        Me.tbbPrint.Tag = "Print"
        Me.tbbPrint.Text = "打印"
        '
        'tbbPrintView
        '
        Me.tbbPrintView.ImageIndex = 4
        Me.tbbPrintView.Name = "tbbPrintView"
        Me.tbbPrintView.Tag = "PrintView"
        Me.tbbPrintView.Text = "打印预览"
        '
        'tbbPrintSet
        '
        Me.tbbPrintSet.ImageIndex = 5
        Me.tbbPrintSet.Name = "tbbPrintSet"
        Me.tbbPrintSet.Tag = "PrintSet"
        Me.tbbPrintSet.Text = "套打设置"
        Me.tbbPrintSet.ToolTipText = "设置使用的套打模板、偏移等"
        '
        'tbbDesign
        '
        Me.tbbDesign.ImageIndex = 6
        Me.tbbDesign.Name = "tbbDesign"
        Me.tbbDesign.Tag = "Design"
        Me.tbbDesign.Text = "设计模板"
        Me.tbbDesign.ToolTipText = "对当前使用的模板进行修改"
        '
        'tbbSep
        '
        Me.tbbSep.Name = "tbbSep"
        Me.tbbSep.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbFirst
        '
        Me.tbbFirst.ImageIndex = 7
        Me.tbbFirst.Name = "tbbFirst"
        Me.tbbFirst.Tag = "First"
        Me.tbbFirst.Text = "第一"
        Me.tbbFirst.ToolTipText = "第一个科目"
        '
        'tbbPre
        '
        Me.tbbPre.ImageIndex = 8
        Me.tbbPre.Name = "tbbPre"
        Me.tbbPre.Tag = "Pre"
        Me.tbbPre.Text = "上一"
        Me.tbbPre.ToolTipText = "上一科目"
        '
        'tbbNext
        '
        Me.tbbNext.ImageIndex = 9
        Me.tbbNext.Name = "tbbNext"
        Me.tbbNext.Tag = "Next"
        Me.tbbNext.Text = "下一"
        Me.tbbNext.ToolTipText = "下一个科目"
        '
        'tbbLast
        '
        Me.tbbLast.ImageIndex = 10
        Me.tbbLast.Name = "tbbLast"
        Me.tbbLast.Tag = "Last"
        Me.tbbLast.Text = "最后"
        Me.tbbLast.ToolTipText = "最后一个科目"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbExit
        '
        Me.tbbExit.ImageIndex = 11
        Me.tbbExit.Name = "tbbExit"
        Me.tbbExit.Tag = "Exit"
        Me.tbbExit.Text = "关闭"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "tbtn_filter.gif")
        Me.ImageList1.Images.SetKeyName(1, "tbtn_collect1.gif")
        Me.ImageList1.Images.SetKeyName(2, "tbtn_refresh.gif")
        Me.ImageList1.Images.SetKeyName(3, "tbtn_print.gif")
        Me.ImageList1.Images.SetKeyName(4, "tbtn_preview.gif")
        Me.ImageList1.Images.SetKeyName(5, "tbtn_setting.gif")
        Me.ImageList1.Images.SetKeyName(6, "tbtn_modifyformat.gif")
        Me.ImageList1.Images.SetKeyName(7, "tbtn_first.gif")
        Me.ImageList1.Images.SetKeyName(8, "tbtn_previous.gif")
        Me.ImageList1.Images.SetKeyName(9, "tbtn_next.gif")
        Me.ImageList1.Images.SetKeyName(10, "tbtn_last.gif")
        Me.ImageList1.Images.SetKeyName(11, "tbtn_quit.gif")
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Controls.Add(Me.pnlLeft)
        Me.PictureBox1.Controls.Add(Me.pnlRight)
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 39)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(783, 46)
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'pnlLeft
        '
        Me.pnlLeft.BackColor = System.Drawing.Color.Transparent
        Me.pnlLeft.Controls.Add(Me.labMSG2)
        Me.pnlLeft.Controls.Add(Me.labMainMSG)
        Me.pnlLeft.Controls.Add(Me.labMSG1)
        Me.pnlLeft.Controls.Add(Me.labNoteName)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(463, 46)
        Me.pnlLeft.TabIndex = 7
        '
        'labMSG2
        '
        Me.labMSG2.AutoSize = True
        Me.labMSG2.Location = New System.Drawing.Point(368, 26)
        Me.labMSG2.Name = "labMSG2"
        Me.labMSG2.Size = New System.Drawing.Size(0, 12)
        Me.labMSG2.TabIndex = 1
        Me.labMSG2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labMainMSG
        '
        Me.labMainMSG.AutoSize = True
        Me.labMainMSG.Location = New System.Drawing.Point(8, 26)
        Me.labMainMSG.Name = "labMainMSG"
        Me.labMainMSG.Size = New System.Drawing.Size(0, 12)
        Me.labMainMSG.TabIndex = 1
        Me.labMainMSG.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labMSG1
        '
        Me.labMSG1.AutoSize = True
        Me.labMSG1.Location = New System.Drawing.Point(368, 8)
        Me.labMSG1.Name = "labMSG1"
        Me.labMSG1.Size = New System.Drawing.Size(0, 12)
        Me.labMSG1.TabIndex = 1
        Me.labMSG1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labNoteName
        '
        Me.labNoteName.AutoSize = True
        Me.labNoteName.Font = New System.Drawing.Font("宋体", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.labNoteName.Location = New System.Drawing.Point(8, 8)
        Me.labNoteName.Name = "labNoteName"
        Me.labNoteName.Size = New System.Drawing.Size(119, 15)
        Me.labNoteName.TabIndex = 0
        Me.labNoteName.Text = "数量金额明细账"
        Me.labNoteName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlRight
        '
        Me.pnlRight.BackColor = System.Drawing.Color.Transparent
        Me.pnlRight.Controls.Add(Me.labPage)
        Me.pnlRight.Controls.Add(Me.labLine)
        Me.pnlRight.Controls.Add(Me.linklabPrintSet)
        Me.pnlRight.Controls.Add(Me.labPrint)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlRight.Location = New System.Drawing.Point(463, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(320, 46)
        Me.pnlRight.TabIndex = 8
        '
        'labPage
        '
        Me.labPage.AutoSize = True
        Me.labPage.Location = New System.Drawing.Point(6, 26)
        Me.labPage.Name = "labPage"
        Me.labPage.Size = New System.Drawing.Size(311, 12)
        Me.labPage.TabIndex = 1
        Me.labPage.Text = "针式多栏明细账KZ-Z108(辅1) X:-1000 Y:-1500 320×270"
        Me.labPage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labLine
        '
        Me.labLine.BackColor = System.Drawing.Color.Blue
        Me.labLine.Location = New System.Drawing.Point(3, 6)
        Me.labLine.Name = "labLine"
        Me.labLine.Size = New System.Drawing.Size(1, 34)
        Me.labLine.TabIndex = 3
        '
        'linklabPrintSet
        '
        Me.linklabPrintSet.Location = New System.Drawing.Point(272, 8)
        Me.linklabPrintSet.Name = "linklabPrintSet"
        Me.linklabPrintSet.Size = New System.Drawing.Size(48, 17)
        Me.linklabPrintSet.TabIndex = 2
        Me.linklabPrintSet.TabStop = True
        Me.linklabPrintSet.Text = "设置"
        Me.linklabPrintSet.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labPrint
        '
        Me.labPrint.AutoSize = True
        Me.labPrint.Location = New System.Drawing.Point(6, 8)
        Me.labPrint.Name = "labPrint"
        Me.labPrint.Size = New System.Drawing.Size(335, 12)
        Me.labPrint.TabIndex = 0
        Me.labPrint.Text = "\\192.168.14.239\Microsoft Office Document Image Writer"
        Me.labPrint.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Note
        '
        Me.Note.Location = New System.Drawing.Point(0, 0)
        Me.Note.Name = "Note"
        Me.Note.OcxState = CType(resources.GetObject("Note.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Note.Size = New System.Drawing.Size(10, 10)
        Me.Note.TabIndex = 2
        '
        'NotePrint
        '
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.toolbar)
        Me.Controls.Add(Me.Note)
        Me.Name = "NotePrint"
        Me.Size = New System.Drawing.Size(783, 85)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PictureBox1.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlLeft.PerformLayout()
        Me.pnlRight.ResumeLayout(False)
        Me.pnlRight.PerformLayout()
        CType(Me.Note, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
