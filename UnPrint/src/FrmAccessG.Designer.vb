<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAccessG
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents tbbRefresh As System.Windows.Forms.ToolBarButton

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    Friend WithEvents ListView As System.Windows.Forms.ListView
    Friend WithEvents 账套 As System.Windows.Forms.ColumnHeader
    Friend WithEvents 年度 As System.Windows.Forms.ColumnHeader
    Friend WithEvents 核算单位名称 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolBarButton9 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents tbbDatabaseDTS As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbExit As System.Windows.Forms.ToolBarButton
    Friend WithEvents GroupBoxA As System.Windows.Forms.GroupBox
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ilToolBar As System.Windows.Forms.ImageList
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbConn As System.Windows.Forms.ToolBarButton
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAccessG))
        Me.GroupBoxA = New System.Windows.Forms.GroupBox
        Me.ListView = New System.Windows.Forms.ListView
        Me.账套 = New System.Windows.Forms.ColumnHeader
        Me.年度 = New System.Windows.Forms.ColumnHeader
        Me.核算单位名称 = New System.Windows.Forms.ColumnHeader
        Me.ToolBar = New System.Windows.Forms.ToolBar
        Me.tbbConn = New System.Windows.Forms.ToolBarButton
        Me.tbbRefresh = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.tbbDatabaseDTS = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton9 = New System.Windows.Forms.ToolBarButton
        Me.tbbExit = New System.Windows.Forms.ToolBarButton
        Me.ilToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.ProgressBar = New System.Windows.Forms.ProgressBar
        Me.GroupBoxA.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxA
        '
        Me.GroupBoxA.Controls.Add(Me.ListView)
        Me.GroupBoxA.Location = New System.Drawing.Point(8, 48)
        Me.GroupBoxA.Name = "GroupBoxA"
        Me.GroupBoxA.Size = New System.Drawing.Size(409, 267)
        Me.GroupBoxA.TabIndex = 37
        Me.GroupBoxA.TabStop = False
        '
        'ListView
        '
        Me.ListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.账套, Me.年度, Me.核算单位名称})
        Me.ListView.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.ListView.FullRowSelect = True
        Me.ListView.GridLines = True
        Me.ListView.Location = New System.Drawing.Point(10, 23)
        Me.ListView.MultiSelect = False
        Me.ListView.Name = "ListView"
        Me.ListView.Size = New System.Drawing.Size(387, 235)
        Me.ListView.TabIndex = 2
        Me.ListView.UseCompatibleStateImageBehavior = False
        Me.ListView.View = System.Windows.Forms.View.Details
        '
        '账套
        '
        Me.账套.Text = "账套"
        Me.账套.Width = 152
        '
        '年度
        '
        Me.年度.Text = "年度"
        Me.年度.Width = 64
        '
        '核算单位名称
        '
        Me.核算单位名称.Text = "核算单位名称"
        Me.核算单位名称.Width = 167
        '
        'ToolBar
        '
        Me.ToolBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbConn, Me.tbbRefresh, Me.ToolBarButton2, Me.tbbDatabaseDTS, Me.ToolBarButton9, Me.tbbExit})
        Me.ToolBar.DropDownArrows = True
        Me.ToolBar.ImageList = Me.ilToolBar
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.ShowToolTips = True
        Me.ToolBar.Size = New System.Drawing.Size(417, 43)
        Me.ToolBar.TabIndex = 1
        '
        'tbbConn
        '
        Me.tbbConn.ImageIndex = 0
        Me.tbbConn.Name = "tbbConn"
        Me.tbbConn.Tag = "ConnKISA"
        Me.tbbConn.Text = "配置"
        Me.tbbConn.ToolTipText = "账套文件路径"
        '
        'tbbRefresh
        '
        Me.tbbRefresh.ImageIndex = 3
        Me.tbbRefresh.Name = "tbbRefresh"
        Me.tbbRefresh.Tag = "refresh"
        Me.tbbRefresh.Text = "刷新"
        Me.tbbRefresh.ToolTipText = "刷新账套列表"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Name = "ToolBarButton2"
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbDatabaseDTS
        '
        Me.tbbDatabaseDTS.ImageIndex = 2
        Me.tbbDatabaseDTS.Name = "tbbDatabaseDTS"
        Me.tbbDatabaseDTS.Tag = "DatabaseDTS"
        Me.tbbDatabaseDTS.Text = "取数"
        Me.tbbDatabaseDTS.ToolTipText = "取数"
        '
        'ToolBarButton9
        '
        Me.ToolBarButton9.Name = "ToolBarButton9"
        Me.ToolBarButton9.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbExit
        '
        Me.tbbExit.ImageIndex = 1
        Me.tbbExit.Name = "tbbExit"
        Me.tbbExit.Tag = "Exit"
        Me.tbbExit.Text = "退出"
        Me.tbbExit.ToolTipText = "退出"
        '
        'ilToolBar
        '
        Me.ilToolBar.ImageStream = CType(resources.GetObject("ilToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilToolBar.TransparentColor = System.Drawing.Color.Transparent
        Me.ilToolBar.Images.SetKeyName(0, "tbtn_listfile.gif")
        Me.ilToolBar.Images.SetKeyName(1, "")
        Me.ilToolBar.Images.SetKeyName(2, "tbtn_switchorganise.gif")
        Me.ilToolBar.Images.SetKeyName(3, "tbtn_refresh.gif")
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(8, 321)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(409, 24)
        Me.ProgressBar.TabIndex = 7
        Me.ProgressBar.Visible = False
        '
        'FrmAccessG
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(417, 351)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.GroupBoxA)
        Me.Controls.Add(Me.ProgressBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAccessG"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "KISA"
        Me.Text = "财务软件(数据类型)"
        Me.GroupBoxA.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
