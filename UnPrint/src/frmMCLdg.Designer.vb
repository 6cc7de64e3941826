<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMCLdg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMCLdg))
        Me.MCLdg = New AxLEDGER50Lib.AxLedger50
        Me.MCNotePrint = New UnPrint.NotePrint
        CType(Me.MCLdg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MCLdg
        '
        Me.MCLdg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MCLdg.Location = New System.Drawing.Point(0, 82)
        Me.MCLdg.Name = "MCLdg"
        Me.MCLdg.OcxState = CType(resources.GetObject("MCLdg.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MCLdg.Size = New System.Drawing.Size(564, 260)
        Me.MCLdg.TabIndex = 16
        '
        'MCNotePrint
        '
        Me.MCNotePrint.Dock = System.Windows.Forms.DockStyle.Top
        Me.MCNotePrint.Location = New System.Drawing.Point(0, 0)
        Me.MCNotePrint.Name = "MCNotePrint"
        Me.MCNotePrint.NoteType = UnPrint.eNoteType.Voucher
        Me.MCNotePrint.ShowDirection = True
        Me.MCNotePrint.ShowFirst = True
        Me.MCNotePrint.ShowLast = True
        Me.MCNotePrint.ShowNext = True
        Me.MCNotePrint.ShowPre = True
        Me.MCNotePrint.ShowToolBar = True
        Me.MCNotePrint.ShowTreeBtn = True
        Me.MCNotePrint.Size = New System.Drawing.Size(564, 82)
        Me.MCNotePrint.TabIndex = 15
        '
        'frmMCLdg
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(564, 342)
        Me.Controls.Add(Me.MCLdg)
        Me.Controls.Add(Me.MCNotePrint)
        Me.Name = "frmMCLdg"
        Me.Text = "多栏式明细账"
        CType(Me.MCLdg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MCLdg As AxLEDGER50Lib.AxLedger50
    Friend WithEvents MCNotePrint As UnPrint.NotePrint
End Class
