Imports System.Data.OleDb

Partial Public Class frmBankJnl
    Inherits frmCommon

#Region " Windows 窗体设计器生成的代码 "

    ''' <summary>
    ''' Fills the space left by the toolbar and the tree; its selected row is set to 2 after each
    ''' confirmed filter reload.
    ''' </summary>
    Friend WithEvents BJnlLdg As AxLEDGER50Lib.AxLedger50
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    ''' <summary>
    ''' Docked at the top, 85 pixels high, with the voucher note type and its navigation, tree and
    ''' toolbar buttons all shown.
    ''' </summary>
    Friend WithEvents BJnlNPrint As UnPrint.NotePrint
    ''' <summary>
    ''' Sits between the tree and the ledger, so the tree's width can be dragged once the tree is
    ''' made visible.
    ''' </summary>
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components in the container are released only on explicit disposal; the base form is
        ' disposed in both cases.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBankJnl))
        Me.BJnlLdg = New AxLEDGER50Lib.AxLedger50
        Me.TreeView = New System.Windows.Forms.TreeView
        Me.BJnlNPrint = New UnPrint.NotePrint
        Me.Splitter1 = New System.Windows.Forms.Splitter
        CType(Me.BJnlLdg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BJnlLdg
        '
        Me.BJnlLdg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BJnlLdg.Location = New System.Drawing.Point(167, 85)
        Me.BJnlLdg.Name = "BJnlLdg"
        Me.BJnlLdg.OcxState = CType(resources.GetObject("BJnlLdg.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BJnlLdg.Size = New System.Drawing.Size(533, 294)
        Me.BJnlLdg.TabIndex = 20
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
        'BJnlNPrint
        '
        Me.BJnlNPrint.Dock = System.Windows.Forms.DockStyle.Top
        Me.BJnlNPrint.Location = New System.Drawing.Point(0, 0)
        Me.BJnlNPrint.Name = "BJnlNPrint"
        Me.BJnlNPrint.NoteType = UnPrint.eNoteType.Voucher
        Me.BJnlNPrint.ShowDirection = True
        Me.BJnlNPrint.ShowFirst = True
        Me.BJnlNPrint.ShowLast = True
        Me.BJnlNPrint.ShowNext = True
        Me.BJnlNPrint.ShowPre = True
        Me.BJnlNPrint.ShowToolBar = True
        Me.BJnlNPrint.ShowTreeBtn = True
        Me.BJnlNPrint.Size = New System.Drawing.Size(700, 85)
        Me.BJnlNPrint.TabIndex = 18
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(164, 85)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 294)
        Me.Splitter1.TabIndex = 21
        Me.Splitter1.TabStop = False
        '
        'frmBankJnl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(700, 379)
        Me.Controls.Add(Me.BJnlLdg)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.TreeView)
        Me.Controls.Add(Me.BJnlNPrint)
        Me.Name = "frmBankJnl"
        Me.Text = "银行存款日记账"
        Me.Controls.SetChildIndex(Me.BJnlNPrint, 0)
        Me.Controls.SetChildIndex(Me.TreeView, 0)
        Me.Controls.SetChildIndex(Me.Splitter1, 0)
        Me.Controls.SetChildIndex(Me.BJnlLdg, 0)
        CType(Me.BJnlLdg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

    Private iCyMode As Integer      'TreeView是否点选到 Cy01外币现汇  =1;Cy02外币现钞 =2;Cy03小计  4调整后小计  9合计
    Private dtCash As System.Data.DataTable '现金流量表项
    Private dtAllCs As System.Data.DataTable '所有现金流量表项
    Private tCyCount As Integer

    Dim Sldt As DataTable


    Dim CheckedShowTree As Boolean

    Dim FirstCol As Long = 4 '数据列的左边界

    Dim iStartYear As String
    Dim iEndYear As String
    Dim iStartPeriod As String
    Dim iEndPeriod As String

    Dim CCounts As Integer '分录行数
    Dim AllCCount As Integer '总明细账目行数（各会计科目的分录行数之和）
    Dim AllSubEntryCount As Integer '总明细账目新页数（各会计科目的分录行数除以每页行数后之和）

    Dim FEndBal As Double
    Dim FEndBal_B As Double

    Dim AcctName2 As String = String.Empty

    Dim gYHmc As String, gYHzh As String
    Dim gBegDeBal As Double, gBegCrBal As Double
    Dim gBegDeBalFor As Double, gBegCrBalFor As Double

    Friend CJnlFltTemp As dlgBClFilter

    Private strYearPeriod As String, strCy As String '用户当前所在会计期间,币别

    Public Sub New(ByVal frmCJnlFlt As System.Windows.Forms.Form)
        MyBase.New()
        InitializeComponent()

        ' The filter form must be a dlgBClFilter, otherwise the assignment throws
        ' InvalidCastException when the form is built.
        CJnlFltTemp = frmCJnlFlt '现金日记帐过滤器窗口
    End Sub

    Private dtCAcct As System.Data.DataTable

    ''' <summary>
    ''' Shows the filter dialog and reloads the ledger only when the user confirms with OK.
    ''' </summary>
    Private Sub CJnlldgFilter()
        ' If the dialog is cancelled nothing reloads, so the ledger keeps showing the previous
        ' account and periods.
        If CJnlFltTemp.ShowDialog() <> DialogResult.OK Then Exit Sub
        LoadRefreshCJnlLdg()
        ' Set after the reload so the selection applies to the new rows.
        BJnlLdg.Sel.Row = 2
    End Sub

    Dim ChkNotePrintViewNext As Boolean = False

    '刷新分录
    Public Sub LoadRefreshCJnlLdg()

        ' The date table is fetched only while it is Nothing, so later refreshes reuse it.
        If GLApp.dtcn_date Is Nothing Then GLApp.dtcn_date = GLApp.getdtcn_Date() '如果为空,则再取一次
        ' If loading the accounts fails, ActiveAcctRow and the ledger stay as they were.
        If LoadCJnlAcct() = False Then Exit Sub
        ' The filter dialog's mNo decides which account row becomes active, and that row is handed
        ' to RefreshLedgerData.
        ActiveAcctRow = CJnlFltTemp.mNo
        RefreshLedgerData(ActiveAcctRow)

    End Sub

    Dim mPerEntrys As Integer


    Dim CAcctCount As Integer
    ''' <summary>
    ''' Stays 0 until a reload succeeds and copies the filter's mNo.
    ''' </summary>
    Dim ActiveAcctRow As Integer = 0
    Dim ActiveAcctRow2 As Integer = 0
    Private Acctblnl As Boolean = True

End Class
