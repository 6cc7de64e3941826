Option Strict On
Option Explicit On 

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectVer
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents tree As System.Windows.Forms.TreeView
	Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectVer))
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.tree = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Scheme = New System.Windows.Forms.GroupBox
        Me.btnDeleteScheme = New System.Windows.Forms.Button
        Me.btnSaveScheme = New System.Windows.Forms.Button
        Me.comboScheme = New System.Windows.Forms.ComboBox
        Me.lblScheme = New System.Windows.Forms.Label
        Me.lab = New System.Windows.Forms.Label
        Me.Scheme.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(203, 410)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(87, 24)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "下一步"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(310, 410)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(87, 24)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "取消"
        '
        'tree
        '
        Me.tree.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.tree.ImageIndex = 0
        Me.tree.ImageList = Me.ImageList1
        Me.tree.Location = New System.Drawing.Point(4, 99)
        Me.tree.Name = "tree"
        Me.tree.SelectedImageIndex = 1
        Me.tree.Size = New System.Drawing.Size(393, 304)
        Me.tree.TabIndex = 4
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "tbtn_Newfolder.gif")
        Me.ImageList1.Images.SetKeyName(1, "tbtn_open.gif")
        '
        'Scheme
        '
        Me.Scheme.Controls.Add(Me.btnDeleteScheme)
        Me.Scheme.Controls.Add(Me.btnSaveScheme)
        Me.Scheme.Controls.Add(Me.comboScheme)
        Me.Scheme.Controls.Add(Me.lblScheme)
        Me.Scheme.Location = New System.Drawing.Point(4, 6)
        Me.Scheme.Name = "Scheme"
        Me.Scheme.Size = New System.Drawing.Size(393, 56)
        Me.Scheme.TabIndex = 15
        Me.Scheme.TabStop = False
        Me.Scheme.Text = "设置方案"
        '
        'btnDeleteScheme
        '
        Me.btnDeleteScheme.Location = New System.Drawing.Point(310, 22)
        Me.btnDeleteScheme.Name = "btnDeleteScheme"
        Me.btnDeleteScheme.Size = New System.Drawing.Size(72, 24)
        Me.btnDeleteScheme.TabIndex = 2
        Me.btnDeleteScheme.Text = "删除(&D)"
        '
        'btnSaveScheme
        '
        Me.btnSaveScheme.Location = New System.Drawing.Point(231, 22)
        Me.btnSaveScheme.Name = "btnSaveScheme"
        Me.btnSaveScheme.Size = New System.Drawing.Size(71, 24)
        Me.btnSaveScheme.TabIndex = 1
        Me.btnSaveScheme.Text = "另存为(&A)"
        '
        'comboScheme
        '
        Me.comboScheme.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboScheme.Items.AddRange(New Object() {"（缺省方案）"})
        Me.comboScheme.Location = New System.Drawing.Point(76, 24)
        Me.comboScheme.Name = "comboScheme"
        Me.comboScheme.Size = New System.Drawing.Size(148, 20)
        Me.comboScheme.TabIndex = 0
        '
        'lblScheme
        '
        Me.lblScheme.Location = New System.Drawing.Point(7, 27)
        Me.lblScheme.Name = "lblScheme"
        Me.lblScheme.Size = New System.Drawing.Size(64, 16)
        Me.lblScheme.TabIndex = 14
        Me.lblScheme.Text = "方案(&S)："
        '
        'lab
        '
        Me.lab.Location = New System.Drawing.Point(23, 68)
        Me.lab.Name = "lab"
        Me.lab.Size = New System.Drawing.Size(369, 24)
        Me.lab.TabIndex = 2
        Me.lab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmSelectVer
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(403, 446)
        Me.Controls.Add(Me.lab)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.Scheme)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.tree)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectVer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "服务器配置工具"
        Me.Scheme.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Scheme As System.Windows.Forms.GroupBox
    Friend WithEvents btnDeleteScheme As System.Windows.Forms.Button
    Friend WithEvents btnSaveScheme As System.Windows.Forms.Button
    Friend WithEvents comboScheme As System.Windows.Forms.ComboBox
    Friend WithEvents lblScheme As System.Windows.Forms.Label
    Friend WithEvents lab As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
#End Region
End Class
