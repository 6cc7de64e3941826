<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQtySLdg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQtySLdg))
        Me.QSldg = New AxLEDGER50Lib.AxLedger50
        Me.TreeView = New System.Windows.Forms.TreeView
        Me.QtyNotePrint = New UnPrint.NotePrint
        Me.Splitter1 = New System.Windows.Forms.Splitter
        CType(Me.QSldg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'QSldg
        '
        Me.QSldg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.QSldg.Location = New System.Drawing.Point(163, 85)
        Me.QSldg.Name = "QSldg"
        Me.QSldg.OcxState = CType(resources.GetObject("QSldg.OcxState"), System.Windows.Forms.AxHost.State)
        Me.QSldg.Size = New System.Drawing.Size(504, 256)
        Me.QSldg.TabIndex = 17
        '
        'TreeView
        '
        Me.TreeView.AllowDrop = True
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeView.Location = New System.Drawing.Point(0, 85)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.Size = New System.Drawing.Size(160, 256)
        Me.TreeView.Sorted = True
        Me.TreeView.TabIndex = 16
        Me.TreeView.Visible = False
        '
        'QtyNotePrint
        '
        Me.QtyNotePrint.Dock = System.Windows.Forms.DockStyle.Top
        Me.QtyNotePrint.Location = New System.Drawing.Point(0, 0)
        Me.QtyNotePrint.Name = "QtyNotePrint"
        Me.QtyNotePrint.NoteType = UnPrint.eNoteType.Voucher
        Me.QtyNotePrint.ShowDirection = True
        Me.QtyNotePrint.ShowFirst = True
        Me.QtyNotePrint.ShowLast = True
        Me.QtyNotePrint.ShowNext = True
        Me.QtyNotePrint.ShowPre = True
        Me.QtyNotePrint.ShowToolBar = True
        Me.QtyNotePrint.ShowTreeBtn = True
        Me.QtyNotePrint.Size = New System.Drawing.Size(667, 85)
        Me.QtyNotePrint.TabIndex = 15
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(160, 85)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 256)
        Me.Splitter1.TabIndex = 19
        Me.Splitter1.TabStop = False
        '
        'frmQtySLdg
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(667, 341)
        Me.Controls.Add(Me.QSldg)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.TreeView)
        Me.Controls.Add(Me.QtyNotePrint)
        Me.Name = "frmQtySLdg"
        Me.Text = "数量金额明细账"
        Me.Controls.SetChildIndex(Me.QtyNotePrint, 0)
        Me.Controls.SetChildIndex(Me.TreeView, 0)
        Me.Controls.SetChildIndex(Me.Splitter1, 0)
        Me.Controls.SetChildIndex(Me.QSldg, 0)
        CType(Me.QSldg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents QSldg As AxLEDGER50Lib.AxLedger50
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents QtyNotePrint As UnPrint.NotePrint
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
End Class
