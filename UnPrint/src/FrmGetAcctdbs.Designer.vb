Partial Class FrmGetAcctdbs
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents ListView As System.Windows.Forms.ListView
    Friend WithEvents 数据源 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolBarButton9 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents tbbDatabaseDTS As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbExit As System.Windows.Forms.ToolBarButton
    Friend WithEvents GroupBoxA As System.Windows.Forms.GroupBox
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ilToolBar As System.Windows.Forms.ImageList
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbConn As System.Windows.Forms.ToolBarButton
#Region " Windows 窗体设计器生成的代码 "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGetAcctdbs))
        Me.GroupBoxA = New System.Windows.Forms.GroupBox
        Me.ListView = New System.Windows.Forms.ListView
        Me.数据源 = New System.Windows.Forms.ColumnHeader
        Me.ToolBar = New System.Windows.Forms.ToolBar
        Me.tbbConn = New System.Windows.Forms.ToolBarButton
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
        Me.GroupBoxA.Size = New System.Drawing.Size(333, 249)
        Me.GroupBoxA.TabIndex = 37
        Me.GroupBoxA.TabStop = False
        '
        'ListView
        '
        Me.ListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.数据源})
        Me.ListView.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ListView.FullRowSelect = True
        Me.ListView.GridLines = True
        Me.ListView.Location = New System.Drawing.Point(10, 20)
        Me.ListView.MultiSelect = False
        Me.ListView.Name = "ListView"
        Me.ListView.Size = New System.Drawing.Size(317, 223)
        Me.ListView.TabIndex = 2
        Me.ListView.UseCompatibleStateImageBehavior = False
        Me.ListView.View = System.Windows.Forms.View.Details
        '
        '数据源
        '
        Me.数据源.Text = "数据源"
        Me.数据源.Width = 313
        '
        'ToolBar
        '
        Me.ToolBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbConn, Me.ToolBarButton2, Me.tbbDatabaseDTS, Me.ToolBarButton9, Me.tbbExit})
        Me.ToolBar.DropDownArrows = True
        Me.ToolBar.ImageList = Me.ilToolBar
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.ShowToolTips = True
        Me.ToolBar.Size = New System.Drawing.Size(348, 43)
        Me.ToolBar.TabIndex = 1
        '
        'tbbConn
        '
        Me.tbbConn.ImageIndex = 0
        Me.tbbConn.Name = "tbbConn"
        Me.tbbConn.Tag = "OpenAcct"
        Me.tbbConn.Text = "打开"
        Me.tbbConn.ToolTipText = "打开账套文件"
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
        Me.tbbDatabaseDTS.Tag = "get"
        Me.tbbDatabaseDTS.Text = "提取"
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
        Me.ProgressBar.Location = New System.Drawing.Point(8, 302)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(333, 24)
        Me.ProgressBar.TabIndex = 7
        Me.ProgressBar.Visible = False
        '
        'FrmGetAcctdbs
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(348, 330)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.GroupBoxA)
        Me.Controls.Add(Me.ProgressBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmGetAcctdbs"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.Text = "打开备份数据源"
        Me.GroupBoxA.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
