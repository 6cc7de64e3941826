Partial Public Class aNote
	Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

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

    Friend WithEvents SoftImg As System.Windows.Forms.PictureBox
	Friend WithEvents SoftName As System.Windows.Forms.Label
	'注意: 以下过程是 Windows 窗体设计器所必需的
	'您可以使用 Windows 窗体设计器修改此过程。
	'不要使用代码编辑器修改它。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(aNote))
        Me.SoftImg = New System.Windows.Forms.PictureBox
        Me.SoftName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'NoteImg
        '
        Me.SoftImg.Image = CType(resources.GetObject("NoteImg.Image"), System.Drawing.Image)
        Me.SoftImg.Location = New System.Drawing.Point(16, 3)
        Me.SoftImg.Name = "NoteImg"
        Me.SoftImg.Size = New System.Drawing.Size(40, 40)
        Me.SoftImg.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.SoftImg.TabIndex = 0
        Me.SoftImg.TabStop = False
        '
        'NoteName
        '
        Me.SoftName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(152, Byte), Integer))
        Me.SoftName.Location = New System.Drawing.Point(72, 6)
        Me.SoftName.Name = "NoteName"
        Me.SoftName.Size = New System.Drawing.Size(200, 34)
        Me.SoftName.TabIndex = 1
        Me.SoftName.Text = "Label1"
        Me.SoftName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'aNote
        '
        Me.Controls.Add(Me.SoftName)
        Me.Controls.Add(Me.SoftImg)
        Me.Name = "aNote"
        Me.Size = New System.Drawing.Size(300, 48)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
