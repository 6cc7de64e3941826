Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form 设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows Form 设计器所必需的
    '可以使用 Windows Form 设计器修改它。  
    '不要使用代码编辑器修改它。
    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents tbStatus As System.Windows.Forms.StatusBar
    Friend WithEvents DataSource As System.Windows.Forms.StatusBarPanel
    Friend WithEvents AcctYear As System.Windows.Forms.StatusBarPanel
    Friend WithEvents CopmanyName As System.Windows.Forms.StatusBarPanel
    Friend WithEvents AcctDateTime As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbUsers As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbPanel0 As System.Windows.Forms.StatusBarPanel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainMenu = New System.Windows.Forms.MainMenu(Me.components)
        Me.tbStatus = New System.Windows.Forms.StatusBar
        Me.sbPanel0 = New System.Windows.Forms.StatusBarPanel
        Me.CopmanyName = New System.Windows.Forms.StatusBarPanel
        Me.AcctYear = New System.Windows.Forms.StatusBarPanel
        Me.DataSource = New System.Windows.Forms.StatusBarPanel
        Me.AcctDateTime = New System.Windows.Forms.StatusBarPanel
        Me.sbUsers = New System.Windows.Forms.StatusBarPanel
        CType(Me.sbPanel0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CopmanyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AcctYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AcctDateTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbStatus
        '
        Me.tbStatus.Location = New System.Drawing.Point(0, 549)
        Me.tbStatus.Name = "tbStatus"
        Me.tbStatus.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbPanel0, Me.CopmanyName, Me.AcctYear, Me.DataSource, Me.AcctDateTime, Me.sbUsers})
        Me.tbStatus.ShowPanels = True
        Me.tbStatus.Size = New System.Drawing.Size(792, 24)
        Me.tbStatus.SizingGrip = False
        Me.tbStatus.TabIndex = 2
        '
        'sbPanel0
        '
        Me.sbPanel0.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.sbPanel0.Name = "sbPanel0"
        Me.sbPanel0.Text = "就绪"
        Me.sbPanel0.Width = 39
        '
        'CopmanyName
        '
        Me.CopmanyName.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.CopmanyName.Name = "CopmanyName"
        Me.CopmanyName.Text = "示例企业"
        Me.CopmanyName.Width = 200
        '
        'AcctYear
        '
        Me.AcctYear.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.AcctYear.Name = "AcctYear"
        Me.AcctYear.Text = "网址："
        Me.AcctYear.Width = 52
        '
        'DataSource
        '
        Me.DataSource.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.DataSource.Name = "DataSource"
        Me.DataSource.Text = "http://www.vendor.example"
        Me.DataSource.Width = 144
        '
        'AcctDateTime
        '
        Me.AcctDateTime.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.AcctDateTime.Name = "AcctDateTime"
        Me.AcctDateTime.Text = "电话：010-5550 0100"
        Me.AcctDateTime.Width = 138
        '
        'sbUsers
        '
        Me.sbUsers.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbUsers.Name = "sbUsers"
        Me.sbUsers.Text = "Admin"
        Me.sbUsers.ToolTipText = "用户名称"
        Me.sbUsers.Width = 68
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.Controls.Add(Me.tbStatus)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.Menu = Me.MainMenu
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "通用查询平台"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.sbPanel0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CopmanyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AcctYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AcctDateTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbUsers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
