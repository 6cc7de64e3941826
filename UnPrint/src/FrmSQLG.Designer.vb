Partial Class FrmSQLG
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents dgData As System.Windows.Forms.DataGrid
    Friend WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton9 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ilToolBar As System.Windows.Forms.ImageList
    Friend WithEvents ToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents tbbSetConn As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbDatabaseDTS As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbExit As System.Windows.Forms.ToolBarButton
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer
    Friend WithEvents tbbRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents GetDataMenu As System.Windows.Forms.MainMenu
    '注意：以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它
    '不要使用代码编辑器修改它
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSQLG))
        Me.GroupBox = New System.Windows.Forms.GroupBox
        Me.ProgressBar = New System.Windows.Forms.ProgressBar
        Me.dgData = New System.Windows.Forms.DataGrid
        Me.ilToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolBar = New System.Windows.Forms.ToolBar
        Me.tbbSetConn = New System.Windows.Forms.ToolBarButton
        Me.tbbRefresh = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton6 = New System.Windows.Forms.ToolBarButton
        Me.tbbDatabaseDTS = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton9 = New System.Windows.Forms.ToolBarButton
        Me.tbbExit = New System.Windows.Forms.ToolBarButton
        Me.GetDataMenu = New System.Windows.Forms.MainMenu(Me.components)
        Me.GroupBox.SuspendLayout()
        CType(Me.dgData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox
        '
        Me.GroupBox.Controls.Add(Me.ProgressBar)
        Me.GroupBox.Controls.Add(Me.dgData)
        Me.GroupBox.Location = New System.Drawing.Point(0, 48)
        Me.GroupBox.Name = "GroupBox"
        Me.GroupBox.Size = New System.Drawing.Size(512, 304)
        Me.GroupBox.TabIndex = 2
        Me.GroupBox.TabStop = False
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(8, 272)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(496, 24)
        Me.ProgressBar.TabIndex = 3
        '
        'dgData
        '
        Me.dgData.AllowDrop = True
        Me.dgData.BackgroundColor = System.Drawing.Color.LightGray
        Me.dgData.CaptionForeColor = System.Drawing.Color.AliceBlue
        Me.dgData.DataMember = ""
        Me.dgData.Enabled = False
        Me.dgData.GridLineColor = System.Drawing.Color.MediumSeaGreen
        Me.dgData.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgData.Location = New System.Drawing.Point(8, 16)
        Me.dgData.Name = "dgData"
        Me.dgData.ParentRowsBackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.dgData.PreferredColumnWidth = 90
        Me.dgData.ReadOnly = True
        Me.dgData.RowHeadersVisible = False
        Me.dgData.Size = New System.Drawing.Size(496, 280)
        Me.dgData.TabIndex = 2
        '
        'ilToolBar
        '
        Me.ilToolBar.ImageStream = CType(resources.GetObject("ilToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilToolBar.TransparentColor = System.Drawing.Color.Transparent
        Me.ilToolBar.Images.SetKeyName(0, "")
        Me.ilToolBar.Images.SetKeyName(1, "")
        Me.ilToolBar.Images.SetKeyName(2, "tbtn_switchorganise.gif")
        Me.ilToolBar.Images.SetKeyName(3, "tbtn_refresh.gif")
        '
        'ToolBar
        '
        Me.ToolBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbSetConn, Me.tbbRefresh, Me.ToolBarButton6, Me.tbbDatabaseDTS, Me.ToolBarButton9, Me.tbbExit})
        Me.ToolBar.DropDownArrows = True
        Me.ToolBar.ImageList = Me.ilToolBar
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.ShowToolTips = True
        Me.ToolBar.Size = New System.Drawing.Size(514, 43)
        Me.ToolBar.TabIndex = 1
        '
        'tbbSetConn
        '
        Me.tbbSetConn.ImageIndex = 0
        Me.tbbSetConn.Name = "tbbSetConn"
        Me.tbbSetConn.Tag = "SetConn"
        Me.tbbSetConn.Text = "配置"
        Me.tbbSetConn.ToolTipText = "配置"
        '
        'tbbRefresh
        '
        Me.tbbRefresh.ImageIndex = 3
        Me.tbbRefresh.Name = "tbbRefresh"
        Me.tbbRefresh.Tag = "refresh"
        Me.tbbRefresh.Text = "刷新"
        Me.tbbRefresh.ToolTipText = "刷新账套列表"
        '
        'ToolBarButton6
        '
        Me.ToolBarButton6.Name = "ToolBarButton6"
        Me.ToolBarButton6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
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
        'FrmSQLG
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(514, 395)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.GroupBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Menu = Me.GetDataMenu
        Me.MinimizeBox = False
        Me.Name = "FrmSQLG"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "财务软件(数据类型)"
        Me.GroupBox.ResumeLayout(False)
        CType(Me.dgData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
