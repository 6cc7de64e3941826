<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMAcctBal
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
    '可以使用 Windows 窗体设计器修改。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMAcctBal))
        Me.AccBalldg = New AxLEDGER50Lib.AxLedger50
        Me.NotePrint1 = New UnPrint.NotePrint
        CType(Me.AccBalldg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AccBalldg
        '
        Me.AccBalldg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AccBalldg.Location = New System.Drawing.Point(0, 82)
        Me.AccBalldg.Name = "AccBalldg"
        Me.AccBalldg.OcxState = CType(resources.GetObject("AccBalldg.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AccBalldg.Size = New System.Drawing.Size(567, 222)
        Me.AccBalldg.TabIndex = 4
        '
        'NotePrint1
        '
        Me.NotePrint1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NotePrint1.Location = New System.Drawing.Point(0, 0)
        Me.NotePrint1.Name = "NotePrint1"
        Me.NotePrint1.NoteType = eNoteType.Voucher
        Me.NotePrint1.ShowDirection = True
        Me.NotePrint1.ShowFirst = True
        Me.NotePrint1.ShowLast = True
        Me.NotePrint1.ShowNext = True
        Me.NotePrint1.ShowPre = True
        Me.NotePrint1.ShowToolBar = True
        Me.NotePrint1.ShowTreeBtn = True
        Me.NotePrint1.Size = New System.Drawing.Size(567, 82)
        Me.NotePrint1.TabIndex = 3
        '
        'frmAcctBal
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(567, 304)
        Me.Controls.Add(Me.AccBalldg)
        Me.Controls.Add(Me.NotePrint1)
        Me.Name = "frmAcctBal"
        Me.Text = "科目余额表"
        CType(Me.AccBalldg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AccBalldg As AxLEDGER50Lib.AxLedger50
    Friend WithEvents NotePrint1 As UnPrint.NotePrint
End Class
