Partial Class DesignForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ABar As AxActiveBar2Library.AxActiveBar2
    Friend WithEvents pcbClose As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Tab As System.Windows.Forms.TabControl

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DesignForm))
        Me.ABar = New AxActiveBar2Library.AxActiveBar2
        Me.pcbClose = New System.Windows.Forms.PictureBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Tab = New System.Windows.Forms.TabControl
        CType(Me.ABar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ABar
        '
        Me.ABar.ContainingControl = Me
        Me.ABar.Enabled = True
        Me.ABar.Location = New System.Drawing.Point(0, 0)
        Me.ABar.Name = "ABar"
        Me.ABar.OcxState = CType(resources.GetObject("ABar.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ABar.Size = New System.Drawing.Size(696, 26)
        Me.ABar.TabIndex = 10
        '
        'pcbClose
        '
        Me.pcbClose.Image = CType(resources.GetObject("pcbClose.Image"), System.Drawing.Image)
        Me.pcbClose.Location = New System.Drawing.Point(672, 30)
        Me.pcbClose.Name = "pcbClose"
        Me.pcbClose.Size = New System.Drawing.Size(16, 16)
        Me.pcbClose.TabIndex = 8
        Me.pcbClose.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ABar)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(696, 26)
        Me.Panel1.TabIndex = 11
        '
        'Tab
        '
        Me.Tab.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.Tab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tab.ItemSize = New System.Drawing.Size(0, 17)
        Me.Tab.Location = New System.Drawing.Point(0, 26)
        Me.Tab.Multiline = True
        Me.Tab.Name = "Tab"
        Me.Tab.SelectedIndex = 0
        Me.Tab.ShowToolTips = True
        Me.Tab.Size = New System.Drawing.Size(696, 332)
        Me.Tab.TabIndex = 12
        '
        'DesignForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(696, 358)
        Me.Controls.Add(Me.pcbClose)
        Me.Controls.Add(Me.Tab)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "DesignForm"
        Me.Text = "套打模板设计工具"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.ABar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
