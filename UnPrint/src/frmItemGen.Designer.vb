<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmItemGen
    Inherits UnPrint.frmCommon

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmItemGen))
        Me.ItemGenLdg = New AxLEDGER50Lib.AxLedger50
        Me.IGenNotePrint = New UnPrint.NotePrint
        CType(Me.ItemGenLdg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ItemGenLdg
        '
        Me.ItemGenLdg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemGenLdg.Location = New System.Drawing.Point(0, 85)
        Me.ItemGenLdg.Name = "ItemGenLdg"
        Me.ItemGenLdg.OcxState = CType(resources.GetObject("ItemGenLdg.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ItemGenLdg.Size = New System.Drawing.Size(567, 219)
        Me.ItemGenLdg.TabIndex = 10
        '
        'IGenNotePrint
        '
        Me.IGenNotePrint.Dock = System.Windows.Forms.DockStyle.Top
        Me.IGenNotePrint.Location = New System.Drawing.Point(0, 0)
        Me.IGenNotePrint.Name = "IGenNotePrint"
        Me.IGenNotePrint.NoteType = UnPrint.eNoteType.GenLdg
        Me.IGenNotePrint.ShowDirection = True
        Me.IGenNotePrint.ShowFirst = True
        Me.IGenNotePrint.ShowLast = True
        Me.IGenNotePrint.ShowNext = True
        Me.IGenNotePrint.ShowPre = True
        Me.IGenNotePrint.ShowToolBar = True
        Me.IGenNotePrint.ShowTreeBtn = True
        Me.IGenNotePrint.Size = New System.Drawing.Size(567, 85)
        Me.IGenNotePrint.TabIndex = 9
        '
        'frmItemGen
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(567, 304)
        Me.Controls.Add(Me.ItemGenLdg)
        Me.Controls.Add(Me.IGenNotePrint)
        Me.Name = "frmItemGen"
        Me.Text = "核算项目分类总账"
        Me.Controls.SetChildIndex(Me.IGenNotePrint, 0)
        Me.Controls.SetChildIndex(Me.ItemGenLdg, 0)
        CType(Me.ItemGenLdg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ItemGenLdg As AxLEDGER50Lib.AxLedger50
    Friend WithEvents IGenNotePrint As UnPrint.NotePrint
End Class
