' Shows a cash journal form: a ledger ActiveX control fills the client area, a hidden, sorted tree
' view sits on the left behind a splitter, and a note-print toolbar is docked on top. The filter
' dialog passed to the constructor controls reloading. When it returns OK, LoadRefreshCJnlLdg
' loads the cash accounts and redraws the ledger for the account number the dialog holds. The
' connection date on GLApp is fetched once and then reused.
Imports System
Imports System.Data
Imports System.Diagnostics
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCashJnl
    Inherits UnPrint.frmCommon

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Frees the designer-created components only on an explicit dispose, then lets the base form
    ''' clean up.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents CJnlLdg As AxLEDGER50Lib.AxLedger50
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents CJnlNPrint As UnPrint.NotePrint
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它
    '不要使用代码编辑器修改它
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCashJnl))
        Me.CJnlLdg = New AxLEDGER50Lib.AxLedger50()
        Me.TreeView = New System.Windows.Forms.TreeView()
        Me.CJnlNPrint = New UnPrint.NotePrint()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        CType(Me.CJnlLdg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CJnlLdg
        '
        Me.CJnlLdg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CJnlLdg.Location = New System.Drawing.Point(167, 85)
        Me.CJnlLdg.Name = "CJnlLdg"
        Me.CJnlLdg.OcxState = CType(resources.GetObject("CJnlLdg.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CJnlLdg.Size = New System.Drawing.Size(533, 294)
        Me.CJnlLdg.TabIndex = 20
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
        'CJnlNPrint
        '
        Me.CJnlNPrint.Dock = System.Windows.Forms.DockStyle.Top
        Me.CJnlNPrint.Location = New System.Drawing.Point(0, 0)
        Me.CJnlNPrint.Name = "CJnlNPrint"
        Me.CJnlNPrint.NoteType = UnPrint.eNoteType.Voucher
        Me.CJnlNPrint.ShowDirection = True
        Me.CJnlNPrint.ShowFirst = True
        Me.CJnlNPrint.ShowLast = True
        Me.CJnlNPrint.ShowNext = True
        Me.CJnlNPrint.ShowPre = True
        Me.CJnlNPrint.ShowToolBar = True
        Me.CJnlNPrint.ShowTreeBtn = True
        Me.CJnlNPrint.Size = New System.Drawing.Size(700, 85)
        Me.CJnlNPrint.TabIndex = 18
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(164, 85)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 294)
        Me.Splitter1.TabIndex = 21
        Me.Splitter1.TabStop = False
        '
        'frmCashJnl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(700, 379)
        Me.Controls.Add(Me.CJnlLdg)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.TreeView)
        Me.Controls.Add(Me.CJnlNPrint)
        Me.Name = "frmCashJnl"
        Me.Text = "现金日记账"
        Me.Controls.SetChildIndex(Me.CJnlNPrint, 0)
        Me.Controls.SetChildIndex(Me.TreeView, 0)
        Me.Controls.SetChildIndex(Me.Splitter1, 0)
        Me.Controls.SetChildIndex(Me.CJnlLdg, 0)
        CType(Me.CJnlLdg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#Region "定义变量"
    '定义变量

    Private iCyMode As Integer   '界面显示模式 0-本位币  1-原币  2-折合本位币
    Private dtCash As DataTable  '现金类科目
    Private dtAllCs As DataTable '所有操作权限下现金类科目
    Private tCyCount As Integer  '货币种类
    Private Sldt As DataTable
    Private CheckedShowTree As Boolean
    Dim FirstCol As Long = 4
    Private iStartYear As String     '期初截止日期
    Private iEndYear As String       '期末截止日期
    Private iStartPeriod As String     '期初截止日期
    Private iEndPeriod As String       '期末截止日期
    Private CCounts As Integer     '科目数(总账科目，以及所有一级科目的数量)
    Private AllCCount As Integer     '汇总预览时，科目数(总账科目，以及所有一级科目的数量)
    Private AllSubEntryCount As Integer     '汇总预览时，所有子目录分录记录总数
    Private FEndBal As Double       '金额期末余额
    Private FEndBal_B As Double       '金额期末余额
    Private AcctName2 As String = String.Empty
    Dim gBegDeBal As Double ' 期初借贷平
    Dim gBegCrBal As Double
    Dim gBegDeBalFor As Double
    Dim gBegCrBalFor As Double
    Friend CJnlFltTemp As dlgBClFilter
    Dim strYearPeriod, strCy As String

    Dim dtCAcct As DataTable    '定义现金科目表
    Dim ChkNotePrintViewNext As Boolean = False
    Dim mPerEntrys As Integer
    Dim CAcctCount As Integer  '记录现金科目数量
    Dim ActiveAcctRow As Integer = 0
    Dim ActiveAcctRow2 As Integer = 0
    Dim Acctblnl As Boolean = True

#End Region

    ''' <summary>
    ''' The dialog must be given here, because CJnlldgFilter and LoadRefreshCJnlLdg both read it.
    ''' </summary>
    Sub New(ByVal frmCJnlFlt As Form)
        InitializeComponent()
        CJnlFltTemp = frmCJnlFlt
    End Sub

#Region "菜单事件"
    '现金日记账的筛选
    Private Sub CJnlldgFilter()

        ' Cancelling the dialog leaves the ledger showing what it showed before.
        If CJnlFltTemp.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        LoadRefreshCJnlLdg()
        CJnlLdg.Sel.Row = 2

    End Sub

#End Region

    Public Sub LoadRefreshCJnlLdg()
        ' Fetched only on first use and then cached on GLApp for later refreshes.
        If GLApp.dtcn_date Is Nothing Then GLApp.dtcn_date = getdtcn_Date()


        ' If the cash accounts fail to load, the ledger is not refreshed.
        If (LoadCJnlAcct() = False) Then Exit Sub

        ' The dialog's mNo picks the account to show and is kept in ActiveAcctRow.
        ActiveAcctRow = CJnlFltTemp.mNo
        RefreshLedgerData(ActiveAcctRow)
    End Sub


End Class
