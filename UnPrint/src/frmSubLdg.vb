<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSubLdg
    Inherits frmCommon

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSubLdg))
        Me.Subldg = New AxLEDGER50Lib.AxLedger50()
        Me.TreeView = New System.Windows.Forms.TreeView()
        Me.SubNotePrint = New UnPrint.NotePrint()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        CType(Me.Subldg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Subldg
        '
        Me.Subldg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Subldg.Location = New System.Drawing.Point(164, 85)
        Me.Subldg.Name = "Subldg"
        Me.Subldg.OcxState = CType(resources.GetObject("Subldg.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Subldg.Size = New System.Drawing.Size(536, 294)
        Me.Subldg.TabIndex = 20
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
        'SubNotePrint
        '
        Me.SubNotePrint.Dock = System.Windows.Forms.DockStyle.Top
        Me.SubNotePrint.Location = New System.Drawing.Point(0, 0)
        Me.SubNotePrint.Name = "SubNotePrint"
        Me.SubNotePrint.NoteType = UnPrint.eNoteType.Voucher
        Me.SubNotePrint.ShowDirection = True
        Me.SubNotePrint.ShowFirst = True
        Me.SubNotePrint.ShowLast = True
        Me.SubNotePrint.ShowNext = True
        Me.SubNotePrint.ShowPre = True
        Me.SubNotePrint.ShowToolBar = True
        Me.SubNotePrint.ShowTreeBtn = True
        Me.SubNotePrint.Size = New System.Drawing.Size(700, 85)
        Me.SubNotePrint.TabIndex = 18
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Splitter1.Location = New System.Drawing.Point(164, 85)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 294)
        Me.Splitter1.TabIndex = 21
        Me.Splitter1.TabStop = False
        '
        'frmSubLdg
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(700, 379)
        Me.Controls.Add(Me.Subldg)
        Me.Controls.Add(Me.TreeView)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.SubNotePrint)
        Me.Name = "frmSubLdg"
        Me.Controls.SetChildIndex(Me.SubNotePrint, 0)
        Me.Controls.SetChildIndex(Me.TreeView, 0)
        Me.Controls.SetChildIndex(Me.Splitter1, 0)
        Me.Controls.SetChildIndex(Me.Subldg, 0)
        CType(Me.Subldg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' Ledger grid. WithEvents lets the FillRow handler supply its two header rows and the data
    ''' rows from 3 on.
    ''' </summary>
    Friend WithEvents Subldg As AxLEDGER50Lib.AxLedger50
    ''' <summary>
    ''' Holds one node per row of dtSubAcct. The tree is sorted, so nodes are matched to rows
    ''' through their Tag index, not their position.
    ''' </summary>
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents SubNotePrint As NotePrint
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter

    ''' <summary>
    ''' Read from the currency box on every load. It selects the header captions, the column merges
    ''' and whether LoadSubAcct filters by one currency.
    ''' </summary>
    Private iCyMode As Integer
    Private tSub As DataTable
    Private tAllSub As DataTable
    Private tCyCount As Integer
    Private Sldt As DataTable
    Private CheckedShowTree As Boolean
    Private FirstCol As Long = 4
    ''' <summary>
    ''' Year and period bounds are kept as text taken from the dialog's numeric boxes. They are
    ''' parsed again with CDate and CInt when the filter is built.
    ''' </summary>
    Private iStartYear As String
    Private iEndYear As String
    Private iStartPeriod As String
    Private iEndPeriod As String
    Private SubCounts As Integer
    Private SubAllCount As Integer
    Private AllSubEntryCount As Integer
    Private FEndBal As Double
    Private FEndBal_B As Double
    Private AcctName As String = String.Empty
    Private AcctName2 As String = String.Empty
    Friend SlFilterTemp As dlgSLFilter
    Private strYearPeriod As String
    Private strCy As String
    Private dtSubAcct As DataTable
    Private _NoteType As eNoteType
    ''' <summary>
    ''' The header layouts assume 0 or 1. A value of 1 leaves out the counterpart account column.
    ''' </summary>
    Private AcctID2Count As Integer
    Private ChkNotePrintViewNext As Boolean = False
    Private mPerEntrys As Integer
    Private SubAcctCount As Integer
    Private ActiveAcctRow As Integer = 0
    ''' <summary>
    ''' Row index shown last. RefreshLedger compares the new index with it to decide which
    ''' navigation buttons to turn on.
    ''' </summary>
    Private ActiveAcctRow2 As Integer = 0
    Private Acctblnl As Boolean = True
    Private mCyID As String = String.Empty
    ''' <summary>
    ''' Polled by TheadRefreshLedger. Once it is True, the controls are restored even if the worker
    ''' thread is still running.
    ''' </summary>
    Private _IsSubLdg As Boolean

    Public Sub New(ByVal frmSlFlt As System.Windows.Forms.Form)
        MyBase.New()
        InitializeComponent()
        ' Throws InvalidCastException unless the form is a dlgSLFilter; every later filter and
        ' load call goes through SlFilterTemp.
        SlFilterTemp = CType(frmSlFlt, dlgSLFilter)
    End Sub

    Private Sub SldgFilter()
        ' Returns while the previous load thread is alive, so the filter cannot start a second
        ' load while one is running.
        If thSubLdg IsNot Nothing AndAlso thSubLdg.IsAlive Then Exit Sub
        ' A cancelled dialog returns before any reload, so the grid keeps its previous entries.
        If SlFilterTemp.ShowDialog <> DialogResult.OK Then Exit Sub
        LoadRefreshSubLdg()
        ' Set only after the reload, so the selection applies to the refreshed grid.
        Subldg.Sel.Row = 2
    End Sub

#Region "Property"
    Public Property NoteType() As eNoteType
        Get
            Return _NoteType
        End Get
        Set(ByVal Value As eNoteType)
            _NoteType = Value
        End Set
    End Property
    ''' <summary>
    ''' Note types other than the three ledgers yield an empty name.
    ''' </summary>
    Private ReadOnly Property MyBaseName() As String
        Get
            Dim sReport As String
            sReport = ""
            Select Case Me.NoteType
                Case eNoteType.SubLdg
                    sReport = "明细分类账"
                Case eNoteType.CashLdg
                    sReport = "现金日记账"
                Case eNoteType.BankLdg
                    sReport = "银行存款日记账"
            End Select
            Return sReport
        End Get
    End Property
#End Region

#Region "  父窗口调用客户如响应的事情  "
    Public Sub LoadRefreshSubLdg(Optional ByVal sDetailID As String = "")
        ' The voucher date table is fetched only once and reused on every later load.
        If GLApp.dtVchDate Is Nothing Then GLApp.dtVchDate = GLApp.getdtVchDate
        ' The currency mode is read again from the dialog's currency box on each load.
        iCyMode = GLApp.GetCyTypeFromList(SlFilterTemp.cbCury)
        ' When account loading fails, the ledger data is not refreshed.
        If Not LoadSubAcct(sDetailID) Then Exit Sub
        ' Reached only when several accounts were loaded. The single-account case was already
        ' shown inside LoadSubAcct.
        RefreshLedgerData(0)
    End Sub
#End Region

End Class
