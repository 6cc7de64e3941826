<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmItemSubLdg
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

    Friend WithEvents ItemSLdg As AxLEDGER50Lib.AxLedger50
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents ISubNotePrint As UnPrint.NotePrint
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmItemSubLdg))
        Me.ItemSLdg = New AxLEDGER50Lib.AxLedger50
        Me.TreeView = New System.Windows.Forms.TreeView
        Me.ISubNotePrint = New UnPrint.NotePrint
        Me.Splitter1 = New System.Windows.Forms.Splitter
        CType(Me.ItemSLdg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ItemSLdg
        '
        Me.ItemSLdg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemSLdg.Location = New System.Drawing.Point(167, 85)
        Me.ItemSLdg.Name = "ItemSLdg"
        Me.ItemSLdg.OcxState = CType(resources.GetObject("ItemSLdg.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ItemSLdg.Size = New System.Drawing.Size(533, 294)
        Me.ItemSLdg.TabIndex = 20
        '
        'TreeView
        '
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeView.Location = New System.Drawing.Point(0, 85)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.Size = New System.Drawing.Size(164, 294)
        Me.TreeView.Sorted = True
        Me.TreeView.TabIndex = 19
        Me.TreeView.Visible = False
        '
        'ISubNotePrint
        '
        Me.ISubNotePrint.Dock = System.Windows.Forms.DockStyle.Top
        Me.ISubNotePrint.Location = New System.Drawing.Point(0, 0)
        Me.ISubNotePrint.Name = "ISubNotePrint"
        Me.ISubNotePrint.NoteType = eNoteType.Voucher
        Me.ISubNotePrint.ShowDirection = True
        Me.ISubNotePrint.ShowFirst = True
        Me.ISubNotePrint.ShowLast = True
        Me.ISubNotePrint.ShowNext = True
        Me.ISubNotePrint.ShowPre = True
        Me.ISubNotePrint.ShowToolBar = True
        Me.ISubNotePrint.ShowTreeBtn = True
        Me.ISubNotePrint.Size = New System.Drawing.Size(700, 85)
        Me.ISubNotePrint.TabIndex = 18
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(164, 85)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 294)
        Me.Splitter1.TabIndex = 21
        Me.Splitter1.TabStop = False
        '
        'frmItemSubLdg
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(700, 379)
        Me.Controls.Add(Me.ItemSLdg)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.TreeView)
        Me.Controls.Add(Me.ISubNotePrint)
        Me.Name = "frmItemSubLdg"
        Me.Text = "核算项目明细账"
        Me.Controls.SetChildIndex(Me.ISubNotePrint, 0)
        Me.Controls.SetChildIndex(Me.TreeView, 0)
        Me.Controls.SetChildIndex(Me.Splitter1, 0)
        Me.Controls.SetChildIndex(Me.ItemSLdg, 0)
        CType(Me.ItemSLdg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
