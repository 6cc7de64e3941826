' Builds and shows an account balance ledger for a filtered range of years, periods, accounts,
' account levels and one currency, both in the grid control AccBalldg and through the NotePrint1
' print component. The filter dialog supplies every criterion. LoadRefreshAccBalLdg lays out the
' grid, then runs RefreshLedger or RefreshLedgerForCy on a worker thread while the UI thread
' waits. The refresh copies each period's rows from a view into a temp table, adds one '合计' total
' row per period, and reads the non-zero rows back into tAtBal. The grid's FillRow event and the
' print QueryData event then read tAtBal one row at a time into g_DataV and the m* fields. iCyMode
' selects either two header rows with eight amount columns, or three header rows with sixteen
' paired original/base-currency columns, and every row offset follows that choice.
Imports AxLEDGER50Lib
Imports System.Threading

Public Class frmAcctBal
    Inherits UnPrint.frmCommon
#Region "定义变量"

    ''' <summary>
    ''' Ledger rows read back from the temp table, sorted by year, period, account and detail. Grid
    ''' row lRow maps to index lRow - 3, or lRow - 4 in currency mode. Only the two refresh methods
    ''' replace it.
    ''' </summary>
    Private tAtBal As DataTable
    ''' <summary>
    ''' Kept as strings so they join straight into captions and date text. Each refresh resets them
    ''' to "" and then reloads them from the filter dialog.
    ''' </summary>
    Private iStartYear, iEndYear As String
    Private iStartPeriod, iEndPeriod As String
    ''' <summary>
    ''' Filter dialog handed in by the constructor. Every refresh reads its controls again, and the
    ''' double-click handler copies its level and currency settings into the sub-ledger filter.
    ''' </summary>
    Friend AcctBalFltTemp As dlgAcctBalFilter
    ''' <summary>
    ''' Row count of tAtBal. While it is 0, the font change, the double-click jump and the print
    ''' lookups do nothing, and the grid keeps only its header rows.
    ''' </summary>
    Private AcctCounts As Integer
    ''' <summary>
    ''' Period caption built during refresh and passed to NotePrint1.MSG1.
    ''' </summary>
    Private strYearPeriod As String
    ''' <summary>
    ''' Currency caption passed to NotePrint1.MSG2 and returned for the CyName and CyCode print
    ''' keys.
    ''' </summary>
    Private strCy As String
    ''' <summary>
    ''' These amounts of the current row have no slot in g_DataV, so they are held here. Each Get*
    ''' loader overwrites them before the fill or print code reads them.
    ''' </summary>
    Private mBegCrBal As Double
    Private mEndCrBal As Double
    Private mYTDDeBal As Double
    Private mYTDCrBal As Double
    Private sumYTDDebit As Double
    Private sumYTDCredit As Double
    '增加币别
    Private mBegDeBalFor As Double
    Private mBegCrBalFor As Double
    Private mDebitFor As Double
    Private mCreditFor As Double
    Private mEndCrBalFor As Double
    Private mEndDeBalFor As Double
    Private mYTDDeBalFor As Double
    Private mYTDCrBalFor As Double
    Private sumYTDDebitFor As Double
    Private sumYTDCreditFor As Double
    ''' <summary>
    ''' Number of distinct year/period pairs in dtBalPeriod. It sizes the array of per-period record
    ''' counts handed to the print component.
    ''' </summary>
    Private mPeriodCount As Integer
    ''' <summary>
    ''' Compared with glTypeForCy everywhere to choose the currency layout, the view and the row
    ''' offsets.
    ''' </summary>
    Private iCyMode As Integer
    ''' <summary>
    ''' Distinct Fyear/Period pairs matching the current criteria. The print RecordNo indexes this
    ''' table to choose a period.
    ''' </summary>
    Private dtBalPeriod As DataTable

    ''' <summary>
    ''' Detail text of the current row from getmDetailNumber. The fill methods show it in the name
    ''' column when item details are on.
    ''' </summary>
    Private mStrDetail As String = String.Empty
#End Region

#Region "构造函数"
    ''' <summary>
    ''' Takes the filter form and keeps it. The form's dialog is only shown later, by
    ''' AccountBalFilter.
    ''' </summary>
    Public Sub New(ByVal frmAcctBalFlt As System.Windows.Forms.Form)

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        AcctBalFltTemp = frmAcctBalFlt
    End Sub
#End Region

#Region "过程：打开筛选窗体"
    Private Sub AccountBalFilter()
        ' A refresh already running on the worker thread blocks a second filter-and-load, so two
        ' threads never rebuild tAtBal and the temp table at once.
        If thAcctBalLdg IsNot Nothing AndAlso thAcctBalLdg.IsAlive Then Exit Sub
        With AcctBalFltTemp
            If .ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If
            ' Runs only after OK. LoadRefreshAccBalLdg returns only once the worker thread has
            ' stopped, so selecting row 3 happens after the grid is resized.
            Call LoadRefreshAccBalLdg()
            Me.AccBalldg.Sel.Row = 3
        End With
    End Sub
#End Region

#Region "过程：NotePrint1按钮点击事件"
    ''' <summary>
    ''' Toolbar dispatch. Refresh only repaints the grid from the existing tAtBal; only Filter
    ''' queries the database again.
    ''' </summary>
    Private Sub NotePrint1_BottonClick(ByVal btn As ButtonValue) Handles NotePrint1.BottonClick

        Try
            Select Case btn
                Case ButtonValue.Filter
                    AccountBalFilter()
                Case ButtonValue.Refresh
                    AccBalldg.Face.ForceRefresh()
                Case ButtonValue.Exit
                    Me.Close()
            End Select

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "20001", "工具箱加载错误。", "")
        End Try

    End Sub
#End Region

#Region "过程：刷新科目余额表账簿"
    ''' <summary>
    ''' Call order matters. The header row count is set before the columns are sized and merged.
    ''' TheadRefreshLedger blocks until the data is loaded and the grid resized, and only then is
    ''' formatting applied. The ledger font is applied only when rows exist.
    ''' </summary>
    Public Sub LoadRefreshAccBalLdg()
        '取开始及结束年度会计期间 
        Me.iStartPeriod = AcctBalFltTemp.NumUpDoPeriod1.Value
        Me.iEndPeriod = AcctBalFltTemp.NumUpDoPeriod2.Value
        '增加币别组合
        Me.iCyMode = GetCyTypeFromList(AcctBalFltTemp.cbCury)
        Me.AcctCounts = 0

        ' Three header rows in currency mode, two otherwise. The refresh later grows the grid to
        ' AcctCounts plus this header count.
        If iCyMode = glTypeForCy Then Me.AccBalldg.Face.Rows = 3 Else Me.AccBalldg.Face.Rows = 2

        Call InitLdgColWidth() '预设列宽
        Call SetLdgColMerged()
        Call TheadRefreshLedger()
        Call SetLdgFormat() '设置格式
        If AcctCounts = 0 Then Exit Sub
        '设置账簿字体(与系统配置一致)
        Me.AccBalldg.Font = getLedgerFont("AcctBalLdg")

    End Sub
#End Region

#Region "过程：线程调用"
    ''' <summary>
    ''' Disables the toolbar and grid, starts the worker, then polls ThreadState every 50 ms.
    ''' Application.DoEvents keeps the window painting and the status text updating while it waits.
    ''' Control returns to the caller only after the thread has stopped.
    ''' </summary>
    Private Sub TheadRefreshLedger()

        Try
            Me.NotePrint1.Enabled = False
            Me.AccBalldg.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            '让线程直接访问控件,否则发生无效的跨线程操作的错误。 
            CheckForIllegalCrossThreadCalls = False

            ' The same thread field is checked in AccountBalFilter to refuse a new load while this
            ' one is alive.
            thAcctBalLdg = New Thread(AddressOf TheadLoadRefreshLdg)
            thAcctBalLdg.Start()

            ' Loops until the state is exactly Stopped, so the wait also covers the thread's
            ' start-up states.
            While Not thAcctBalLdg.ThreadState = Threading.ThreadState.Stopped
                SetMsgString("正在生成科目余额表,请稍候...")
                Application.DoEvents()
                Thread.Sleep(50)
            End While

            Me.Cursor = Cursors.Default
            SetMsgString("")
            Me.NotePrint1.Enabled = True
            Me.AccBalldg.Enabled = True

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. It picks the currency or plain refresh by iCyMode, which
    ''' LoadRefreshAccBalLdg set before starting the thread.
    ''' </summary>
    Private Sub TheadLoadRefreshLdg()
        If iCyMode = glTypeForCy Then
            Call RefreshLedgerForCy()
        Else
            Call RefreshLedger()
        End If
    End Sub

#End Region

#Region "事件：Form_Load"
    ''' <summary>
    ''' Configures the print toolbar for this report type. It also subscribes to the main form's
    ''' shared menu, a subscription that frmAcctBal_Closed removes.
    ''' </summary>
    Private Sub frmacctbal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            CheckedToolBar = False
            With NotePrint1
                .ShowDirection = False
                .ShowTreeBtn = False
                .NoteType = eNoteType.AcctBal
                .NoteName = "科目余额表"
            End With

            ' The menu's Click is shared by every child form, so MenuItem_Click has to filter on
            ' the active child.
            AddHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "20002", "读取数据库失败。", "")

        End Try
    End Sub
#End Region

#Region "菜单处理"
    ''' <summary>
    ''' Does nothing unless this form is the active child, because every open child receives the
    ''' same menu Click.
    ''' </summary>
    Private Sub MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not gMainform.ISActiveChild(Me) Then Exit Sub
        Dim oMenu As UMenuItem = sender
        Try
            Select Case oMenu.Name
                Case "NotePrintSet"
                    Call Me.NotePrint1.ButtonClick(NotePrint.MenuValue.PrintSet)
                Case "Design"
                    Call Me.NotePrint1.ButtonClick(NotePrint.MenuValue.Design)
                Case "NotePrintSetup"
                    Call Me.NotePrint1.ButtonClick(NotePrint.MenuValue.Print)
                Case "NotePrintView"
                    Call Me.NotePrint1.ButtonClick(NotePrint.MenuValue.PrintView)
                Case "Filter"
                    AccountBalFilter()
                Case "Refresh"
                    Me.AccBalldg.Face.ForceRefresh()
                Case "LedgerFont"
                    ' Without rows there is no font to change.
                    If AcctCounts = 0 Then Exit Sub
                    '设置新账簿字体
                    Me.AccBalldg.Font = SetLedgerFont("AcctBalLdg")
                Case "ResetColWidth"
                    ' Recomputes widths from the current font size and currency mode, dropping any
                    ' column resizing the user has done.
                    Call InitLdgColWidth() '预设列宽
                Case "ToolBars"
                    Call ShowToolBars(Me.NotePrint1)
                Case "ExportExcel"
                    ' Exports the rows currently in tAtBal, total rows included, with the currency
                    ' mode deciding the layout.
                    Call mdlExcel.SaveToExcel(Me.tAtBal, mdlExcel.FTypes.AcctBal, Nothing, Me.iCyMode, "", "")

            End Select

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "20003", "菜单处理出错。", "")
        End Try
    End Sub
#End Region

#Region "过程：根据记录条数获取相关币别值"
    '根据记录条数获取相关币别值
    Private Sub GetBalPeriodEntryRecord(ByRef EntryNo As Integer, ByRef RecordNo As Integer)
        If EntryNo < 0 Then Exit Sub
        'Note: Entry number starts from 0
        If tAtBal Is Nothing Then Exit Sub
        If dtBalPeriod Is Nothing Then Exit Sub
        If AcctCounts = 0 Then Exit Sub

        ' This first read of year and period only builds the filter below; it is overwritten from
        ' the selected row afterwards.
        g_DataV.mYear = VIsDBNulls(dtBalPeriod.Rows(RecordNo).Item("Fyear"), 1)
        g_DataV.mPeriod = VIsDBNulls(dtBalPeriod.Rows(RecordNo).Item("Period"), 1)

        Dim eRows() As DataRow = tAtBal.Select("FYear=" & g_DataV.mYear & " and Period='" & g_DataV.mPeriod & "'")
        If eRows Is Nothing Then Exit Sub
        If eRows.Length = 0 Then Exit Sub
        ' An EntryNo at or past the period's row count raises an index exception, which reaches
        ' the Try in NotePrint1_QueryData.
        Dim row As DataRow = eRows(EntryNo)

        g_DataV.mYear = VIsDBNulls(row("FYear"), CLng(1))
        g_DataV.mPeriod = VIsDBNulls(row("Period"), CLng(1))
        g_DataV.mAcctID = Trim(VIsDBNulls(row("AccountID"), 0))
        g_DataV.mFullName = VIsDBNulls(row("FullName"), 0)
        g_DataV.mDetailID = VIsDBNulls(row("DetailNumber"), 0)
        g_DataV.mBegBal = VIsDBNulls(row("BegDeBal"), 1) '期初借方
        ' Nes is applied to both credit balances here, and on every path that loads or sums
        ' BegCrBal and EndCrBal.
        mBegCrBal = Nes(VIsDBNulls(row("BegCrBal"), 1)) '期初贷方
        g_DataV.mDebit = VIsDBNulls(row("DeBal"), 1) '本期发生额：借方
        g_DataV.mCredit = VIsDBNulls(row("CrBal"), 1) '本期发生额：贷方
        mYTDDeBal = VIsDBNulls(row("ytddebal"), 1) '本年累计发生额：借方
        mYTDCrBal = VIsDBNulls(row("ytdcrbal"), 1) '本年累计发生额：贷方
        g_DataV.mEndBal = VIsDBNulls(row("EndDeBal"), CLng(1)) '期末余额
        mEndCrBal = Nes(VIsDBNulls(row("EndCrBal"), 1))

    End Sub
#End Region

#Region "过程：根据记录条数获取相关币别值"
    '根据记录条数获取相关币别值
    Private Sub GetBalPeriodEntryRecordFor(ByRef EntryNo As Integer, ByRef RecordNo As Integer)
        If EntryNo < 0 Then Exit Sub
        'Note: Entry number starts from 0
        If tAtBal Is Nothing Then Exit Sub
        If dtBalPeriod Is Nothing Then Exit Sub
        If AcctCounts = 0 Then Exit Sub

        g_DataV.mYear = VIsDBNulls(dtBalPeriod.Rows(RecordNo).Item("Fyear"), 1)
        g_DataV.mPeriod = VIsDBNulls(dtBalPeriod.Rows(RecordNo).Item("Period"), 1)

        Dim eRows() As DataRow = tAtBal.Select("FYear=" & g_DataV.mYear & " and Period='" & g_DataV.mPeriod & "'")
        If eRows Is Nothing Then Exit Sub
        If eRows.Length = 0 Then Exit Sub
        Dim row As DataRow = eRows(EntryNo)

        g_DataV.mYear = VIsDBNulls(row("FYear"), CLng(1))
        g_DataV.mPeriod = VIsDBNulls(row("Period"), CLng(1))
        g_DataV.mAcctID = Trim(VIsDBNulls(row("AccountID"), 0))
        g_DataV.mFullName = VIsDBNulls(row("FullName"), 0)
        g_DataV.mDetailID = VIsDBNulls(row("DetailNumber"), 0)


        mBegDeBalFor = VIsDBNulls(row("BegDeBalfor"), CLng(1)) '期初借方
        g_DataV.mBegBal = VIsDBNulls(row("BegDeBal"), 1) '期初借方
        mBegCrBalFor = Nes(VIsDBNulls(row("BegCrBalfor"), 1)) '期初贷方
        mBegCrBal = Nes(VIsDBNulls(row("BegCrBal"), 1)) '期初贷方
        mDebitFor = VIsDBNulls(row("DeBalfor"), 1) '本期发生额：借方
        g_DataV.mDebit = VIsDBNulls(row("DeBal"), 1) '本期发生额：借方
        mCreditFor = VIsDBNulls(row("CrBalfor"), 1) '本期发生额：贷方
        g_DataV.mCredit = VIsDBNulls(row("CrBal"), 1) '本期发生额：贷方
        mYTDDeBalFor = VIsDBNulls(row("ytddebalfor"), 1) '本年累计发生额：借方
        mYTDDeBal = VIsDBNulls(row("ytddebal"), 1) '本年累计发生额：借方
        mYTDCrBalFor = VIsDBNulls(row("ytdcrbalfor"), 1) '本年累计发生额：贷方
        mYTDCrBal = VIsDBNulls(row("ytdcrbal"), 1) '本年累计发生额：贷方
        mEndDeBalFor = VIsDBNulls(row("EndDeBalfor"), CLng(1)) '期末余额
        g_DataV.mEndBal = VIsDBNulls(row("EndDeBal"), CLng(1)) '期末余额
        mEndCrBalFor = Nes(VIsDBNulls(row("EndCrBalfor"), 1))
        mEndCrBal = Nes(VIsDBNulls(row("EndCrBal"), 1))

    End Sub
#End Region

#Region "过程：根据记录条数获取相关科目"
    ''' <summary>
    ''' Grid lookup by direct index into tAtBal. The fill routine passes lRow - 3. A negative index
    ''' or an empty table leaves g_DataV and the fields as they were.
    ''' </summary>
    Private Sub GetDataRecordValue(ByRef i As Integer)
        If i < 0 Then Exit Sub
        If tAtBal Is Nothing Then Exit Sub
        If tAtBal.Rows.Count = 0 Then Exit Sub
        Dim row As DataRow
        row = tAtBal.Rows(i)

        g_DataV.mYear = VIsDBNulls(row("Fyear"), CLng(1))
        g_DataV.mPeriod = VIsDBNulls(row("Period"), CLng(1))
        g_DataV.mAcctID = Trim(VIsDBNulls(row("AccountID"), 0))
        g_DataV.mFullName = VIsDBNulls(row("FullName"), 0)
        g_DataV.mDetailID = VIsDBNulls(row("DetailNumber"), 0)


        g_DataV.mBegBal = VIsDBNulls(row("BegDeBal"), 1)
        mBegCrBal = Nes(VIsDBNulls(row("BegCrBal"), 1))
        g_DataV.mDebit = VIsDBNulls(row("DeBal"), 1)
        g_DataV.mCredit = VIsDBNulls(row("CrBal"), 1)
        mYTDDeBal = VIsDBNulls(row("ytddebal"), 1) '本年累计发生额：借方
        mYTDCrBal = VIsDBNulls(row("ytdcrbal"), 1)
        g_DataV.mEndBal = VIsDBNulls(row("EndDeBal"), CLng(1))
        mEndCrBal = Nes(VIsDBNulls(row("EndCrBal"), 1))
        row = Nothing
    End Sub
    '增加币别

    Private Sub GetDataRecordValueFor(ByRef i As Integer)
        If i < 0 Then Exit Sub
        If tAtBal Is Nothing Then Exit Sub
        If tAtBal.Rows.Count = 0 Then Exit Sub
        Dim row As DataRow
        row = tAtBal.Rows(i)

        g_DataV.mYear = VIsDBNulls(row("Fyear"), CLng(1))
        g_DataV.mPeriod = VIsDBNulls(row("Period"), CLng(1))
        g_DataV.mAcctID = Trim(VIsDBNulls(row("AccountID"), 0))
        g_DataV.mFullName = VIsDBNulls(row("FullName"), 0)
        g_DataV.mDetailID = VIsDBNulls(row("DetailNumber"), 0)
        '增加币别
        mBegDeBalFor = VIsDBNulls(row("BegDeBalFor"), CLng(1))
        g_DataV.mBegBal = VIsDBNulls(row("BegDeBal"), CLng(1))
        mBegCrBalFor = Nes(VIsDBNulls(row("BegCrBalFor"), 1))
        mBegCrBal = Nes(VIsDBNulls(row("BegCrBal"), 1))

        mDebitFor = VIsDBNulls(row("DeBalFor"), CLng(1))
        g_DataV.mDebit = VIsDBNulls(row("DeBal"), CLng(1))

        mCreditFor = VIsDBNulls(row("CrBalFor"), CLng(1))
        g_DataV.mCredit = VIsDBNulls(row("CrBal"), CLng(1))

        mYTDDeBalFor = VIsDBNulls(row("ytddebalFor"), CLng(1)) '本年累计发生额：借方
        mYTDDeBal = VIsDBNulls(row("ytddebal"), CLng(1))
        mYTDCrBalFor = VIsDBNulls(row("ytdcrbalFor"), CLng(1))
        mYTDCrBal = VIsDBNulls(row("ytdcrbal"), CLng(1))

        mEndDeBalFor = VIsDBNulls(row("EndDeBalFor"), CLng(1))
        g_DataV.mEndBal = VIsDBNulls(row("EndDeBal"), CLng(1))
        mEndCrBalFor = Nes(VIsDBNulls(row("EndCrBalFor"), 1))
        mEndCrBal = Nes(VIsDBNulls(row("EndCrBal"), 1))
        row = Nothing
    End Sub
#End Region

#Region "过程：科目余额表账簿填充"

    ''' <summary>
    ''' Builds one data row for the two-header grid. Data rows run from 3 to AcctCounts + 2.
    ''' Example: with AcctCounts 5, rows 3 to 7 read tAtBal indexes 0 to 4, and row 8 is ignored.
    ''' </summary>
    Private Sub LoadAcctBalLdgFillRow(ByRef clrBack As UInteger, ByRef lRow As Integer, ByRef strRowData As String)

        If lRow > AcctCounts + 2 Then Exit Sub
        ' Row colour comes from the row number; total rows override it below.
        clrBack = SepLdgRowColor(lRow)
        '通过记录条数获取相关科目值
        GetDataRecordValue(lRow - 3)
        mStrDetail = getmDetailNumber("")
        ' The first column is year.period, for example 5.3, and AccBalldg_DblClick splits this
        ' text on "." later.
        strRowData = g_DataV.mYear & "." & g_DataV.mPeriod & Z_

        If AcctBalFltTemp.schkObj = True Then
            ' With item details on and a real detail on the row, the name column shows the detail
            ' text instead of the account name.
            If g_DataV.mDetailID <> idsEmpty And g_DataV.mDetailID <> idsDummy Then
                strRowData = strRowData & g_DataV.mAcctID & Z_ & mStrDetail & Z_
            Else
                strRowData = strRowData & g_DataV.mAcctID & Z_ & g_DataV.mFullName & Z_
            End If
        Else
            strRowData = strRowData & g_DataV.mAcctID & Z_ & g_DataV.mFullName & Z_
        End If

        ' The eight amounts follow the header order: beginning, period movement, year-to-date and
        ' ending balance, each as debit then credit.
        strRowData = strRowData & VIsZero(g_DataV.mBegBal, 0) & VIsZero(mBegCrBal, 0) _
                  & VIsZero(g_DataV.mDebit, 0) & VIsZero(g_DataV.mCredit, 0) & VIsZero(mYTDDeBal, 0) _
                  & VIsZero(mYTDCrBal, 0) & VIsZero(g_DataV.mEndBal, 0) & VIsZero(mEndCrBal, 0)

        ' The refresh inserts total rows with AccountID '合计'. They blank the period and code
        ' columns, put a label in the name column, and take their own background colour.
        If g_DataV.mAcctID = "合计" Then
            strRowData = idsEmpty & Z_ & idsEmpty & Z_ & "     合    计  " & Z_ & VIsZero(g_DataV.mBegBal, 0) & VIsZero(mBegCrBal, 0) _
            & VIsZero(g_DataV.mDebit, 0) & VIsZero(g_DataV.mCredit, 0) & VIsZero(mYTDDeBal, 0) & VIsZero(mYTDCrBal, 0) _
            & VIsZero(g_DataV.mEndBal, 0) & VIsZero(mEndCrBal, 0)

            clrBack = SetDCLdgColor
        End If
    End Sub
    '增加币别

    Private Sub LoadAcctBalForLdgFillRow(ByRef clrBack As UInteger, ByRef lRow As Integer, ByRef strRowData As String)

        If lRow > AcctCounts + 3 Then Exit Sub
        clrBack = SepLdgRowColor(lRow)
        '通过记录条数获取相关科目值
        GetDataRecordValueFor(lRow - 4)
        mStrDetail = getmDetailNumber("")
        If mStrDetail <> idsEmpty Then
            ' Only the second character becomes a space, because the Mid statement replaces no
            ' more characters than the replacement string holds.
            Mid(mStrDetail, 2, 2) = " "
        End If
        strRowData = g_DataV.mYear & "." & g_DataV.mPeriod & Z_

        If AcctBalFltTemp.schkObj = True Then
            If g_DataV.mDetailID <> idsEmpty And g_DataV.mDetailID <> idsDummy Then
                strRowData = strRowData & g_DataV.mAcctID & Z_ & mStrDetail & Z_
            Else
                strRowData = strRowData & g_DataV.mAcctID & Z_ & g_DataV.mFullName & Z_
            End If
        Else
            strRowData = strRowData & g_DataV.mAcctID & Z_ & g_DataV.mFullName & Z_
        End If
        '增加币别

        strRowData = strRowData _
                   & VIsZero(mBegDeBalFor, 0) _
                   & VIsZero(g_DataV.mBegBal, 0) _
                   & VIsZero(mBegCrBalFor, 0) _
                   & VIsZero(mBegCrBal, 0) _
                   & VIsZero(mDebitFor, 0) _
                   & VIsZero(g_DataV.mDebit, 0) _
                   & VIsZero(mCreditFor, 0) _
                   & VIsZero(g_DataV.mCredit, 0) _
                   & VIsZero(mYTDDeBalFor, 0) _
                   & VIsZero(mYTDDeBal, 0) _
                   & VIsZero(mYTDCrBalFor, 0) _
                   & VIsZero(mYTDCrBal, 0) _
                   & VIsZero(mEndDeBalFor, 0) _
                   & VIsZero(g_DataV.mEndBal, 0) _
                   & VIsZero(mEndCrBalFor, 0) _
                   & VIsZero(mEndCrBal, 0)


        ' The total row gets the same blanked layout as in the plain builder, with all sixteen
        ' amounts.
        If g_DataV.mAcctID = "合计" Then

            strRowData = idsEmpty & Z_ & idsEmpty & Z_ & "     合    计  " & Z_ _
                          & VIsZero(mBegDeBalFor, 0) _
                          & VIsZero(g_DataV.mBegBal, 0) _
                          & VIsZero(mBegCrBalFor, 0) _
                          & VIsZero(mBegCrBal, 0) _
                          & VIsZero(mDebitFor, 0) _
                          & VIsZero(g_DataV.mDebit, 0) _
                          & VIsZero(mCreditFor, 0) _
                          & VIsZero(g_DataV.mCredit, 0) _
                          & VIsZero(mYTDDeBalFor, 0) _
                          & VIsZero(mYTDDeBal, 0) _
                          & VIsZero(mYTDCrBalFor, 0) _
                          & VIsZero(mYTDCrBal, 0) _
                          & VIsZero(mEndDeBalFor, 0) _
                          & VIsZero(g_DataV.mEndBal, 0) _
                          & VIsZero(mEndCrBalFor, 0) _
                          & VIsZero(mEndCrBal, 0)

            clrBack = SetDCLdgColor
        End If
    End Sub
#End Region

#Region "设置科目余额表账簿合并列 "
    ''' <summary>
    ''' Header merges must match the header strings in AccBalldg_FillRow. UnMergeAll runs first so
    ''' that merges from the other currency mode do not remain.
    ''' </summary>
    Private Sub SetLdgColMerged()

        Try
            '重新设置列融合
            Me.AccBalldg.Merge.UnMergeAll()
            Dim i, j As Integer '横竖循环变量，融合开始行列
            j = 3
            If iCyMode = glTypeForCy Then
                Me.AccBalldg.Face.FixedRows = 3 '设置为三排固定
                ' Period, code and name cells span all three header rows.
                For i = 1 To j
                    Me.AccBalldg.Merge.MergeCell(1, i, 3, i)
                Next
                ' Row 2 joins each original/base pair under one debit or credit caption. Columns
                ' 4-5, 6-7, and so on up to 18-19.
                Me.AccBalldg.Merge.MergeCell(2, j + 1, 2, j + 2)
                Me.AccBalldg.Merge.MergeCell(2, j + 3, 2, j + 4)
                Me.AccBalldg.Merge.MergeCell(2, j + 5, 2, j + 6)
                Me.AccBalldg.Merge.MergeCell(2, j + 7, 2, j + 8)
                Me.AccBalldg.Merge.MergeCell(2, j + 9, 2, j + 10)
                Me.AccBalldg.Merge.MergeCell(2, j + 11, 2, j + 12)
                Me.AccBalldg.Merge.MergeCell(2, j + 13, 2, j + 14)
                Me.AccBalldg.Merge.MergeCell(2, j + 15, 2, j + 16)
                ' Row 1 joins four columns per balance group. Columns 4-7 are the beginning
                ' balance, 8-11 the period movement, 12-15 year-to-date and 16-19 the ending
                ' balance.
                Me.AccBalldg.Merge.MergeCell(1, j + 1, 1, j + 4)
                Me.AccBalldg.Merge.MergeCell(1, j + 5, 1, j + 8)
                Me.AccBalldg.Merge.MergeCell(1, j + 9, 1, j + 12)
                Me.AccBalldg.Merge.MergeCell(1, j + 13, 1, j + 16)
            Else
                Me.AccBalldg.Face.FixedRows = 2  '设置为二排固定
                ' Plain layout: the first three columns span both header rows, and row 1 joins the
                ' debit/credit pairs 4-5, 6-7, 8-9 and 10-11.
                For i = 1 To j
                    Me.AccBalldg.Merge.MergeCell(1, i, 2, i)
                Next
                Me.AccBalldg.Merge.MergeCell(1, j + 1, 1, j + 2)
                Me.AccBalldg.Merge.MergeCell(1, j + 3, 1, j + 4)
                Me.AccBalldg.Merge.MergeCell(1, j + 5, 1, j + 6)
                Me.AccBalldg.Merge.MergeCell(1, j + 7, 1, j + 8)
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "20010", "表头融合出错。", "")
        End Try
    End Sub
#End Region

#Region "事件：转入明细账"
    ''' <summary>
    ''' Opens the sub-ledger form for the double-clicked row. It copies period, levels, currency,
    ''' item class, item and account from this row and this filter into the sub-ledger filter, then
    ''' loads it.
    ''' </summary>
    Private Sub AccBalldg_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AccBalldg.DblClick
        Dim sLdg As frmSubLdg
        Dim iDetail As String
        Dim strDetailNumber, strClsID As String
        Dim iLen As Integer
        Dim dlgStateObj As dlgSLFilter
        Try
            If AcctCounts = 0 Then Exit Sub
            If tAtBal Is Nothing Then Exit Sub
            ' Column 1 holds the year.period text written by the fill routines; when it equals
            ' idsEmpty the handler stops.
            strDetailNumber = Trim(Me.AccBalldg.Cell(Me.AccBalldg.Sel.Row, 1).Text)
            If strDetailNumber = idsEmpty Then Exit Sub

            ' Header row count, so that Sel.Row - iLen gives the tAtBal index, the same offset the
            ' fill routines use.
            iLen = 3
            '增加币别
            If iCyMode = glTypeForCy Then iLen = 4
            sLdg = PubModel.getLdgForm(eNoteType.SubLdg, "")

            dlgStateObj = sLdg.SlFilterTemp
            Call FillCyList(dlgStateObj.cbCury, True, True)
            '取会计月份
            Dim array() As String = strDetailNumber.Split(".")
            If array.Length > 0 Then
                dlgStateObj.NumUpDoYear1.Value = CDec(array(0))
                dlgStateObj.NumUpDoYear2.Value = dlgStateObj.NumUpDoYear1.Value
                dlgStateObj.NumUpDoPeriod1.Value = CDec(array(1))
                dlgStateObj.NumUpDoPeriod2.Value = dlgStateObj.NumUpDoPeriod1.Value
            End If

            dlgStateObj.NumUpDoLevenl1.Value = AcctBalFltTemp.sLevenl1
            dlgStateObj.NumUpDoLevenl2.Value = AcctBalFltTemp.sLevenl2
            dlgStateObj.rbtLevenl.Checked = True
            dlgStateObj.rbtShowSubAcct.Checked = False

            dlgStateObj.FirstLoadSlFilter = False
            dlgStateObj.cbCury.Text = AcctBalFltTemp.sCury
            dlgStateObj.chkOnlyShowDC.Checked = False

            dlgStateObj.schkDisplayMoney = True '金额选择

            FillItemClassList(dlgStateObj.cbItemClass, 0)

            ' The item class is read from the data row rather than the grid, because the grid does
            ' not display it.
            strClsID = Trim(VIsDBNulls(Me.tAtBal.Rows(Me.AccBalldg.Sel.Row - iLen).Item("ClsID"), 0))
            dlgStateObj.cbItemClass.Text = getStrItemClass("", strClsID)

            iDetail = Trim(VIsDBNulls(Me.tAtBal.Rows(Me.AccBalldg.Sel.Row - iLen).Item("DetailNumber"), 0))


            ' A dummy detail means the row has no item, so item display is switched off and the
            ' detail becomes idsEmpty.
            If iDetail = idsDummy Then
                iDetail = idsEmpty
                dlgStateObj.chkShowItem.Checked = False
            Else
                dlgStateObj.chkShowItem.Checked = True
            End If

            ' Detail text containing a comma is used unchanged. Otherwise GetItemNumberID resolves
            ' it together with the class ID.
            If InStr(iDetail, ",") > 0 Then
                dlgStateObj.cbItemStartID.Text = iDetail
            Else
                dlgStateObj.cbItemStartID.Text = GetItemNumberID(iDetail, strClsID)
            End If

            dlgStateObj.cbItemEndID.Text = dlgStateObj.cbItemStartID.Text
            dlgStateObj.cbStartAcct.Text = Trim(Me.AccBalldg.Cell(Me.AccBalldg.Sel.Row, 2).Text)
            dlgStateObj.cbEndAcct.Text = dlgStateObj.cbStartAcct.Text

            ' The form is shown or activated before LoadRefreshSubLdg runs, so the load happens on
            ' a visible form.
            If sLdg.Visible = True Then
                sLdg.Activate()
            Else
                sLdg.Show()
            End If
            sLdg.LoadRefreshSubLdg(iDetail)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "20020", "获取明细账数据失败。", "")
        End Try
    End Sub
#End Region

#Region "事件：AccBalldg_FillRow"
    ''' <summary>
    ''' The grid asks for each row's text on demand. Rows 1 and 2, and row 3 in currency mode, are
    ''' fixed header captions. Empty cells in them fall inside the ranges merged by SetLdgColMerged.
    ''' </summary>
    Private Sub AccBalldg_FillRow(ByVal sender As System.Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FillRowEvent) Handles AccBalldg.FillRow
        Try
            If e.lRow = 1 Then
                If iCyMode = glTypeForCy Then
                    ' A caption followed by three empty cells fills its four merged currency
                    ' columns.
                    e.strRowData = "期间|科目代码|科目名称|期初余额||||本期发生额||||本年累计发生额||||期末余额||||"

                Else
                    e.strRowData = "期间|科目代码|科目名称|期初余额||本期发生额||本年累计发生额||期末余额||"
                End If
            ElseIf e.lRow = 2 Then
                If iCyMode = glTypeForCy Then
                    e.strRowData = "|||借方||贷方||借方||贷方||借方||贷方||借方||贷方||"
                Else
                    e.strRowData = "|||借方|贷方|借方|贷方|借方|贷方|借方|贷方|"
                End If
            ElseIf iCyMode = glTypeForCy Then   '增加币别
                If e.lRow = 3 Then
                    e.strRowData = "|||原币|本位币|原币|本位币|原币|本位币|原币|本位币|原币|本位币|原币|本位币|原币|本位币|原币|本位币|"
                    Exit Sub
                Else
                    LoadAcctBalForLdgFillRow(e.clrBack, e.lRow, e.strRowData)
                End If
            Else
                LoadAcctBalLdgFillRow(e.clrBack, e.lRow, e.strRowData)
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "20004", "加载数据失败。", "")
        End Try

    End Sub

#End Region

#Region "事件：AccBalldg_FormatValue"
    ''' <summary>
    ''' Applies the column's format string, such as idsCurFmt from SetLdgFormat, with VB Format to
    ''' each cell value.
    ''' </summary>
    Private Sub AccBalldg_FormatValue(ByVal sender As System.Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FormatValueEvent) Handles AccBalldg.FormatValue
        e.strResult = Format(e.varValue, e.strFormat)
    End Sub
#End Region

#Region "过程：科目余额表账簿刷新"
    '相同科目，不同部门，在DeptLedger.dept_id 为20

    Private Sub RefreshLedger()

        Dim strSQL, strCriteria As String
        Dim sumBegDebit As Double
        Dim sumBegCredit As Double
        Dim sumDebit As Double
        Dim sumCredit As Double
        Dim sumEndDebit As Double
        Dim sumEndCredit As Double

        strCriteria = ""
        strSQL = ""
        sumBegDebit = 0
        sumBegCredit = 0
        sumEndDebit = 0
        sumEndCredit = 0
        sumDebit = 0
        sumCredit = 0
        sumYTDDebit = 0
        sumYTDCredit = 0
        iStartYear = ""
        iEndYear = ""
        iStartPeriod = ""
        iEndPeriod = ""

        Try

            With AcctBalFltTemp
                '取开始及结束年度会计期间 
                iStartYear = .NumUpDoYear1.Value
                iEndYear = .NumUpDoYear2.Value
                iStartPeriod = .NumUpDoPeriod1.Value
                iEndPeriod = .NumUpDoPeriod2.Value

                strYearPeriod = "会计期间：" & iStartYear & "年第" & iStartPeriod & "期"
                strCy = "币别：" & Trim(AcctBalFltTemp.cbCury.Text)
                NotePrint1.MSG2 = strCy
                ' Captions: the same year and period give "…年第3期"; the same year with different
                ' periods gives "…年第3期-5期"; different years add the end year, "…-Y2年第5期".
                If iStartYear = iEndYear And iStartPeriod = iEndPeriod Then
                    strYearPeriod = strYearPeriod
                ElseIf iStartYear = iEndYear And iStartPeriod <> iEndPeriod Then
                    strYearPeriod = strYearPeriod & "-" & iEndPeriod & "期"
                Else
                    strYearPeriod = strYearPeriod & "-" & iEndYear & "年第" & iEndPeriod & "期"

                End If
                NotePrint1.MSG1 = strYearPeriod

                strSQL = "SELECT * FROM V_AcctBal"
                ' Periods are treated as calendar months. Start is day 1 of the start period, and
                ' end is the last day of the end period from DaysInMonth. Example: end period 2 of
                ' a leap year ends on day 29.
                strCriteria = " where format(FStartDate,'YYYY-MM-dd')>='" & Format(CDate(iStartYear & "-" & iStartPeriod & "-" & "01"), "yyyy-MM-dd") & "' and  format(FEndDate,'YYYY-MM-dd')<='" & Format(CDate(iEndYear & "-" & iEndPeriod & "-" & CStr(DateTime.DaysInMonth(iEndYear, iEndPeriod))), "yyyy-MM-dd") & "'"

                If Not IsEmptyStr(.cbStartAcct.Text) Then
                    strCriteria = strCriteria & " AND AccountID>= '" & CheckSQL(.cbStartAcct.Text.Trim) & "'"
                End If
                If Not IsEmptyStr(.cbEndAcct.Text) Then
                    strCriteria = strCriteria & " AND AccountID<= '" & CheckSQL(.cbEndAcct.Text.Trim) & "'"
                End If

                strCriteria = strCriteria & " AND CurrencyID =  '" & GetCyIDFromList(.cbCury.Text, "") & "' "

                ' Equal level bounds produce a single equality test instead of a range.
                If AcctBalFltTemp.NumUpDoLevenl1.Value = AcctBalFltTemp.NumUpDoLevenl2.Value Then
                    strCriteria = strCriteria & " AND Levenl= " & AcctBalFltTemp.NumUpDoLevenl1.Value
                Else
                    strCriteria = strCriteria & " AND Levenl>= " & AcctBalFltTemp.NumUpDoLevenl1.Value
                    strCriteria = strCriteria & " AND Levenl<= " & AcctBalFltTemp.NumUpDoLevenl2.Value
                End If
                ' With item details off, only rows whose DetailNumber is idsDummy remain.
                If Not AcctBalFltTemp.schkObj Then
                    strCriteria = strCriteria & " AND DetailNumber = '" & idsDummy & "'"
                End If
            End With

            ' Keeps only base=0 rows, and only those that either have no item class or carry a
            ' real detail.
            strCriteria = strCriteria & " AND base=0 AND (ClsID='" & idsDummy & "'" & " OR DetailNumber<>'" & idsDummy & "')"
            strSQL = strSQL & strCriteria

            AcctCounts = 0
            ' Shrinks the grid to its two header rows first, so an early exit below leaves an
            ' empty grid with AcctCounts 0.
            Me.AccBalldg.Face.Rows = 2


            Dim dsSave As DataSet
            Dim dTmp As DataTable = SelectRecord(strSQL).Tables(0)
            If dTmp Is Nothing Then Exit Sub
            If dTmp.Rows.Count = 0 Then Exit Sub

            ' Uses the same criteria as dTmp, so every listed period has at least one source row.
            dtBalPeriod = SelectRecord("SELECT distinct Fyear,Period FROM V_AcctBal" & strCriteria).Tables(0)
            If dtBalPeriod Is Nothing Then Exit Sub

            mPeriodCount = dtBalPeriod.Rows.Count
            If mPeriodCount = 0 Then Exit Sub

            ' Clears the previous run. Every row inserted below is appended to an empty table.
            If Not ExecuteAccess("delete from AcctBalTemp", True) Then Exit Sub

            Dim i, iPeriod, iYear As Integer
            For i = 0 To mPeriodCount - 1
                iPeriod = dtBalPeriod.Rows(i).Item("Period")
                iYear = dtBalPeriod.Rows(i).Item("Fyear")
                ' Copies this period's view rows with an INSERT…SELECT, so AcctBalTemp must keep
                ' the view's column layout.
                If Not ExecuteAccess("insert into AcctBalTemp  " & strSQL & " and Fyear=" & iYear & " and Period =" & iPeriod, True) Then Exit Sub

                ' The total row's UID is the current maximum plus one, so it stays unique in the
                ' temp table.
                dsSave = SelectRecord("select max(UID)as FUID from AcctBalTemp")
                ' A missing dataset skips the total row for this period only; the loop goes on
                ' with the next period.
                If dsSave Is Nothing Then Continue For
                If dsSave.Tables(0).Rows.Count = 0 Then Exit Sub

                Dim iStrUID As Integer = VIsDBNulls(dsSave.Tables(0).Rows(0).Item("FUID"), 1) + 1
                Dim strSelect As String

                ' Totals sum the rows at the filter's lowest level that have no item class and no
                ' detail. If a period has none at that level, the filter falls back to all such
                ' rows in the period.
                strSelect = "Levenl=" & AcctBalFltTemp.NumUpDoLevenl1.Value & " and Fyear=" & iYear & " and Period =" & iPeriod & " AND base=0 AND ClsID='" & idsDummy & "'" & " AND DetailNumber='" & idsDummy & "'"

                Dim dRows() As DataRow = dTmp.Select(strSelect)
                If dRows IsNot Nothing Then
                    If dRows.Length = 0 Then strSelect = "Period =" & iPeriod & " and Fyear=" & iYear & " and base=0" & " AND ClsID='" & idsDummy & "'" & " AND DetailNumber='" & idsDummy & "'"
                    dRows = Nothing
                End If

                ' DataTable.Compute returns DBNull when no row matches, which VIsDBNulls handles.
                sumBegDebit = VIsDBNulls(dTmp.Compute("sum(BegDeBal)", strSelect), 1)
                sumBegCredit = Nes(VIsDBNulls(dTmp.Compute("sum(BegCrBal)", strSelect), 1))

                sumDebit = VIsDBNulls(dTmp.Compute("sum(DeBal)", strSelect), 1)
                sumCredit = VIsDBNulls(dTmp.Compute("sum(crbal)", strSelect), 1)
                sumYTDDebit = VIsDBNulls(dTmp.Compute("sum(ytddebal)", strSelect), 1)
                sumYTDCredit = VIsDBNulls(dTmp.Compute("sum(ytdcrbal)", strSelect), 1)
                sumEndDebit = VIsDBNulls(dTmp.Compute("sum(EndDeBal)", strSelect), 1)
                sumEndCredit = Nes(VIsDBNulls(dTmp.Compute("sum(EndCrBal)", strSelect), 1))

                ' The literal AccountID '合计' marks this row as a total; the fill, print and
                ' double-click code all test for it.
                strSelect = "insert into  AcctBalTemp values(" & iStrUID & "," & iYear & "," & iPeriod & ",'合计','','','',0," _
                            & sumBegDebit & "," & sumBegCredit & "," & sumDebit & "," & sumCredit _
                            & "," & sumYTDDebit & "," & sumYTDCredit & "," & sumEndDebit & "," & sumEndCredit & ",'',0,'2009-01-01','2009-01-01')"

                If Not ExecuteAccess(strSelect, True) Then Exit Sub
                dsSave = Nothing
            Next

            ' Rows whose eight amounts are all zero are left out. The sort by year and period keeps
            ' each period's rows together, which the print lookups rely on.
            Me.tAtBal = SelectRecord("select * from AcctBalTemp  where (begdebal<>0 or begcrbal<>0 or debal<>0 or crbal<>0 or ytddebal<>0 or ytdcrbal<>0 or enddebal<>0 or endcrbal<>0) order by fyear,period,accountid,DetailNumber").Tables(0)
            If tAtBal Is Nothing Then Exit Sub

            ' Grid rows are the data rows plus the two header rows.
            AcctCounts = tAtBal.Rows.Count
            If AcctCounts = 0 Then Exit Sub
            Me.AccBalldg.Face.Rows = AcctCounts + 2


        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "20005", "获取科目余额数据失败。", "")
        End Try

    End Sub
#End Region

#Region "过程：科目余额表账簿刷新   带币别"

    ''' <summary>
    ''' Currency refresh on V_AcctBalFor and AcctBalForTemp. Unlike RefreshLedger, base is left out
    ''' of the criteria, so dTmp holds both base=0 and base=-1 rows. Only base=0 rows are copied to
    ''' the temp table. UpdateAcctBalanceTemp then fills their base-currency columns from the
    ''' matching base=-1 rows.
    ''' </summary>
    Private Sub RefreshLedgerForCy()

        Dim strSQL, strCriteria As String
        Dim sumBegDebit As Double
        Dim sumBegCredit As Double
        Dim sumDebit As Double
        Dim sumCredit As Double
        Dim sumEndDebit As Double
        Dim sumEndCredit As Double
        '增加币别
        Dim sumBegDebitFor As Double
        Dim sumBegCreditFor As Double
        Dim sumDebitFor As Double
        Dim sumCreditFor As Double
        Dim sumEndDebitFor As Double
        Dim sumEndCreditFor As Double


        strCriteria = ""
        strSQL = ""
        sumBegDebit = 0
        sumBegCredit = 0
        sumEndDebit = 0
        sumEndCredit = 0
        sumDebit = 0
        sumCredit = 0
        sumYTDDebit = 0
        sumYTDCredit = 0
        iStartYear = ""
        iEndYear = ""
        iStartPeriod = ""
        iEndPeriod = ""

        Try

            With AcctBalFltTemp
                '取开始及结束年度会计期间 
                iStartYear = .NumUpDoYear1.Value
                iEndYear = .NumUpDoYear2.Value
                iStartPeriod = .NumUpDoPeriod1.Value
                iEndPeriod = .NumUpDoPeriod2.Value

                strYearPeriod = "会计期间：" & iStartYear & "年第" & iStartPeriod & "期"
                strCy = "币别：" & Trim(AcctBalFltTemp.cbCury.Text)
                NotePrint1.MSG2 = strCy
                If iStartYear = iEndYear And iStartPeriod = iEndPeriod Then
                    strYearPeriod = strYearPeriod
                ElseIf iStartYear = iEndYear And iStartPeriod <> iEndPeriod Then
                    strYearPeriod = strYearPeriod & "-" & iEndPeriod & "期"
                Else
                    strYearPeriod = strYearPeriod & "-" & iEndYear & "年第" & iEndPeriod & "期"

                End If
                NotePrint1.MSG1 = strYearPeriod

                strSQL = "SELECT * FROM V_AcctBalFor"
                strCriteria = " where format(FStartDate,'YYYY-MM-dd')>='" & Format(CDate(iStartYear & "-" & iStartPeriod & "-" & "01"), "yyyy-MM-dd") & "' and  format(FEndDate,'YYYY-MM-dd')<='" & Format(CDate(iEndYear & "-" & iEndPeriod & "-" & CStr(DateTime.DaysInMonth(iEndYear, iEndPeriod))), "yyyy-MM-dd") & "'"

                If Not IsEmptyStr(.cbStartAcct.Text) Then
                    strCriteria = strCriteria & " AND AccountID>= '" & CheckSQL(.cbStartAcct.Text.Trim) & "'"
                End If
                If Not IsEmptyStr(.cbEndAcct.Text) Then
                    strCriteria = strCriteria & " AND AccountID<= '" & CheckSQL(.cbEndAcct.Text.Trim) & "'"
                End If

                strCriteria = strCriteria & " AND CurrencyID =  '" & GetCyIDFromList(.cbCury.Text, "") & "' "

                If AcctBalFltTemp.NumUpDoLevenl1.Value = AcctBalFltTemp.NumUpDoLevenl2.Value Then
                    strCriteria = strCriteria & " AND Levenl= " & AcctBalFltTemp.NumUpDoLevenl1.Value
                Else
                    strCriteria = strCriteria & " AND Levenl>= " & AcctBalFltTemp.NumUpDoLevenl1.Value
                    strCriteria = strCriteria & " AND Levenl<= " & AcctBalFltTemp.NumUpDoLevenl2.Value
                End If
                If Not AcctBalFltTemp.schkObj Then
                    strCriteria = strCriteria & " AND DetailNumber = '" & idsDummy & "'"
                End If
            End With

            ' No base filter here; both base values must stay in dTmp for the two sets of totals
            ' below.
            strCriteria = strCriteria & " AND (ClsID='" & idsDummy & "'" & " OR DetailNumber<>'" & idsDummy & "')"
            strSQL = strSQL & strCriteria

            AcctCounts = 0

            ' Shrinks the grid to its three header rows before any early exit.
            Me.AccBalldg.Face.Rows = 3

            Dim dsSave As DataSet
            Dim dTmp As DataTable = SelectRecord(strSQL).Tables(0)
            If dTmp Is Nothing Then Exit Sub
            If dTmp.Rows.Count = 0 Then Exit Sub

            dtBalPeriod = SelectRecord("SELECT distinct Fyear,Period FROM V_AcctBalFor" & strCriteria).Tables(0)
            If dtBalPeriod Is Nothing Then Exit Sub

            mPeriodCount = dtBalPeriod.Rows.Count
            If mPeriodCount = 0 Then Exit Sub

            If Not ExecuteAccess("delete from AcctBalForTemp", True) Then Exit Sub

            Dim i, iPeriod, iYear As Integer
            For i = 0 To mPeriodCount - 1
                iPeriod = dtBalPeriod.Rows(i).Item("Period")
                iYear = dtBalPeriod.Rows(i).Item("Fyear")
                ' Copies only this period's base=0 rows; base=-1 rows feed the update and the
                ' totals.
                If Not ExecuteAccess("insert into AcctBalForTemp  " & strSQL & " and base=0 and Fyear=" & iYear & " and Period =" & iPeriod, True) Then Exit Sub

                ' Must run after this period's insert, because it updates the rows just copied.
                Call UpdateAcctBalanceTemp(strSQL, iYear, iPeriod)

                dsSave = SelectRecord("select max(UID)as FUID from AcctBalForTemp")
                If dsSave Is Nothing Then Continue For
                If dsSave.Tables(0).Rows.Count = 0 Then Exit Sub

                Dim iStrUID As Integer = VIsDBNulls(dsSave.Tables(0).Rows(0).Item("FUID"), 1) + 1
                Dim strSelect As String

                ' Original-currency totals: the *For columns summed over base=0 rows at the lowest
                ' level, with the same fallback to all levels as in the plain refresh.
                strSelect = "Levenl=" & AcctBalFltTemp.NumUpDoLevenl1.Value & " and Fyear=" & iYear & " and Period =" & iPeriod & " and base=0 " & " AND ClsID='" & idsDummy & "'" & " AND DetailNumber='" & idsDummy & "'"

                Dim dRows() As DataRow = dTmp.Select(strSelect)
                If dRows Is Nothing Then Exit For
                If dRows.Length = 0 Then strSelect = "Period =" & iPeriod & " and Fyear=" & iYear & " and base=0 and " & " ClsID='" & idsDummy & "'" & " AND DetailNumber='" & idsDummy & "'"

                sumBegDebitFor = VIsDBNulls(dTmp.Compute("sum(BegDeBalFor)", strSelect), 1)
                sumBegCreditFor = Nes(VIsDBNulls(dTmp.Compute("sum(BegCrBalFor)", strSelect), 1))
                sumDebitFor = VIsDBNulls(dTmp.Compute("sum(DeBalFor)", strSelect), 1)
                sumCreditFor = VIsDBNulls(dTmp.Compute("sum(crbalFor)", strSelect), 1)
                sumYTDDebitFor = VIsDBNulls(dTmp.Compute("sum(ytddebalFor)", strSelect), 1)
                sumYTDCreditFor = VIsDBNulls(dTmp.Compute("sum(ytdcrbalFor)", strSelect), 1)
                sumEndDebitFor = VIsDBNulls(dTmp.Compute("sum(EndDeBalFor)", strSelect), 1)
                sumEndCreditFor = Nes(VIsDBNulls(dTmp.Compute("sum(EndCrBalFor)", strSelect), 1))

                ' Base-currency totals: the *For columns again, this time summed over the base=-1
                ' rows of the period.
                strSelect = "Levenl=" & AcctBalFltTemp.NumUpDoLevenl1.Value & " and Fyear=" & iYear & " and Period =" & iPeriod & " and base=-1 " & " AND ClsID='" & idsDummy & "'" & " AND DetailNumber='" & idsDummy & "'"
                dRows = dTmp.Select(strSelect)
                If dRows Is Nothing Then Exit For
                If dRows.Length = 0 Then strSelect = "Period =" & iPeriod & " and Fyear=" & iYear & " and base=-1 and " & " ClsID='" & idsDummy & "'" & " AND DetailNumber='" & idsDummy & "'"

                sumBegDebit = VIsDBNulls(dTmp.Compute("sum(BegDeBalFor)", strSelect), 1)
                sumBegCredit = Nes(VIsDBNulls(dTmp.Compute("sum(BegCrBalFor)", strSelect), 1))
                sumDebit = VIsDBNulls(dTmp.Compute("sum(DeBalFor)", strSelect), 1)
                sumCredit = VIsDBNulls(dTmp.Compute("sum(crbalFor)", strSelect), 1)
                sumYTDDebit = VIsDBNulls(dTmp.Compute("sum(ytddebalFor)", strSelect), 1)
                sumYTDCredit = VIsDBNulls(dTmp.Compute("sum(ytdcrbalFor)", strSelect), 1)
                sumEndDebit = VIsDBNulls(dTmp.Compute("sum(EndDeBalFor)", strSelect), 1)
                sumEndCredit = Nes(VIsDBNulls(dTmp.Compute("sum(EndCrBalFor)", strSelect), 1))

                ' Values alternate original then base for each balance, matching the column pairs
                ' of AcctBalForTemp and the grid.
                strSelect = "insert into  AcctBalForTemp values(" & iStrUID & "," & iYear & "," & iPeriod & ",'合计','','','',0," _
                            & sumBegDebitFor & "," & sumBegDebit & "," & sumBegCreditFor & "," & sumBegCredit _
                            & "," & sumDebitFor & "," & sumDebit & "," & sumCreditFor & "," & sumCredit _
                            & "," & sumYTDDebitFor & "," & sumYTDDebit & "," & sumYTDCreditFor & "," & sumYTDCredit & "," & sumEndDebitFor & "," & sumEndDebit & "," & sumEndCreditFor & "," & sumEndCredit & ",'',0,'2009-01-01','2009-01-01')"

                If Not ExecuteAccess(strSelect, True) Then Exit Sub
                dsSave = Nothing
            Next

            ' A row is kept when any of its sixteen amounts is non-zero.
            Me.tAtBal = SelectRecord("select * from AcctBalForTemp  where (begdebal<>0 or begcrbal<>0 or debal<>0 or crbal<>0 or ytddebal<>0 or ytdcrbal<>0 or enddebal<>0 or endcrbal<>0 or begdebalFor<>0 or begcrbalFor<>0 or debalFor<>0 or crbalFor<>0 or ytddebalFor<>0 or ytdcrbalFor<>0 or enddebalFor<>0 or endcrbalFor<>0) order by fyear,period,accountid,DetailNumber").Tables(0)

            If tAtBal Is Nothing Then Exit Sub

            AcctCounts = tAtBal.Rows.Count
            If AcctCounts = 0 Then Exit Sub
            ' Grid rows are the data rows plus the three header rows.
            Me.AccBalldg.Face.Rows = AcctCounts + 3

        Catch ex As Exception

            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "20020", "获取科目余额数据失败。", "")
        End Try
    End Sub
#End Region

#Region "过程：更新计算的合计科目"

    ''' <summary>
    ''' For each base=-1 row of the period, finds the AcctBalForTemp row with the same account,
    ''' currency, class, detail, year and period. It copies that row's *For amounts into the
    ''' base-currency columns. Temp rows with no base=-1 match keep the base amounts from the view.
    ''' The first failed update stops the loop, and errors are only logged.
    ''' </summary>
    Private Sub UpdateAcctBalanceTemp(ByVal iStrSql As String, ByVal iYear As Integer, ByVal iPeriod As Integer)

        Dim aTable As DataTable
        Dim intI As Integer
        Try

            aTable = SelectRecord(iStrSql & " and Fyear=" & iYear & " and  Period=" & iPeriod & " and base=-1 ").Tables(0)
            If aTable Is Nothing Then Exit Sub
            If aTable.Rows.Count = 0 Then Exit Sub

            For intI = 0 To aTable.Rows.Count - 1

                If Not ExecuteAccess("update AcctBalForTemp set BegDeBal=" & VIsDBNulls(aTable.Rows(intI).Item("BegDeBalFor"), 1) _
                                                     & ",BegCrBal=" & VIsDBNulls(aTable.Rows(intI).Item("BegCrBalFor"), 1) _
                                                     & ",DeBal=" & VIsDBNulls(aTable.Rows(intI).Item("DeBalFor"), 1) _
                                                     & ",CrBal=" & VIsDBNulls(aTable.Rows(intI).Item("CrBalFor"), 1) _
                                                     & ", YTDDeBal=" & VIsDBNulls(aTable.Rows(intI).Item("YTDDeBalFor"), 1) _
                                                     & ",YTDCrBal=" & VIsDBNulls(aTable.Rows(intI).Item("YTDCrBalFor"), 1) _
                                                     & ",EndDeBal=" & VIsDBNulls(aTable.Rows(intI).Item("EndDeBalFor"), 1) _
                                                     & ",EndCrBal=" & VIsDBNulls(aTable.Rows(intI).Item("EndCrBalFor"), 1) & " " _
                                                     & "  where  AccountID='" & CheckSQL(VIsDBNulls(aTable.Rows(intI).Item("AccountID"), 0)) & "'" & " and CurrencyID='" & CheckSQL(VIsDBNulls(aTable.Rows(intI).Item("CurrencyID"), 0)) & "'" & " and ClsID='" & CheckSQL(VIsDBNulls(aTable.Rows(intI).Item("ClsID"), 0)) & "'" & " and DetailNumber='" & CheckSQL(VIsDBNulls(aTable.Rows(intI).Item("DetailNumber"), 0)) & "'" & " and FYear=" & VIsDBNulls(aTable.Rows(intI).Item("FYear"), 1) & " and Period=" & iPeriod, True) Then
                    Exit Sub

                End If
            Next

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)

        End Try
    End Sub

#End Region

#Region "过程:初设列宽"
    ''' <summary>
    ''' Widths scale with the grid font size. With a 10 pt font, the name column is 150, and each
    ''' amount column is 80 in currency mode or 120 otherwise. Column counts are 3 + 16 and 3 + 8.
    ''' </summary>
    Private Sub InitLdgColWidth()
        Try

            With Me.AccBalldg
                Dim iZOOM As Single
                iZOOM = .Font.Size
                If iCyMode = glTypeForCy Then
                    .Face.Cols = 19
                    .Col(1).Width = 6 * iZOOM '期间
                    .Col(2).Width = 8 * iZOOM  '科目代码
                    .Col(3).Width = 15 * iZOOM  '科目名称
                    .Col(4).Width = 8 * iZOOM  '期初余额借方
                    .Col(5).Width = 8 * iZOOM
                    .Col(6).Width = 8 * iZOOM
                    .Col(7).Width = 8 * iZOOM
                    .Col(8).Width = 8 * iZOOM
                    .Col(9).Width = 8 * iZOOM
                    .Col(10).Width = 8 * iZOOM
                    .Col(11).Width = 8 * iZOOM
                    .Col(12).Width = 8 * iZOOM
                    .Col(13).Width = 8 * iZOOM
                    .Col(14).Width = 8 * iZOOM
                    .Col(15).Width = 8 * iZOOM
                    .Col(16).Width = 8 * iZOOM
                    .Col(17).Width = 8 * iZOOM
                    .Col(18).Width = 8 * iZOOM
                    .Col(19).Width = 8 * iZOOM
                Else
                    .Face.Cols = 11
                    .Col(1).Width = 6 * iZOOM
                    .Col(2).Width = 8 * iZOOM
                    .Col(3).Width = 15 * iZOOM
                    .Col(4).Width = 12 * iZOOM
                    .Col(5).Width = 12 * iZOOM
                    .Col(6).Width = 12 * iZOOM
                    .Col(7).Width = 12 * iZOOM
                    .Col(8).Width = 12 * iZOOM
                    .Col(9).Width = 12 * iZOOM
                    .Col(10).Width = 12 * iZOOM
                    .Col(11).Width = 12 * iZOOM
                End If
                ' Fixes the period and account-code columns.
                .Face.FixedCols = 2
                .Face.ForceRefresh()
            End With
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "20006", "预设列宽出错。", "")
        End Try
    End Sub
#End Region

#Region "过程:设置格式"
    ''' <summary>
    ''' Left/centre alignment for the three text columns, currency format and right alignment for
    ''' every amount column. The format string reaches AccBalldg_FormatValue.
    ''' </summary>
    Private Sub SetLdgFormat()
        Try
            With Me.AccBalldg
                .Face.PrefixHeight = 0 '不显示固定栏
                .Face.Switch(eLdg_SnapToGridAuto) = True
                .Face.Switch(eLdg_ScrollProportional) = False
                .Face.Switch(eLdg_TrackingCursor) = True
                If iCyMode = glTypeForCy Then
                    .Col(1).Align = eLdg_AlignCenter
                    .Col(2).Align = eLdg_AlignLeft
                    .Col(3).Align = eLdg_AlignLeft

                    .Col(4).Format = idsCurFmt
                    .Col(4).Align = eLdg_AlignRight
                    .Col(5).Format = idsCurFmt
                    .Col(5).Align = eLdg_AlignRight
                    .Col(6).Format = idsCurFmt
                    .Col(6).Align = eLdg_AlignRight
                    .Col(7).Format = idsCurFmt
                    .Col(7).Align = eLdg_AlignRight
                    .Col(8).Format = idsCurFmt
                    .Col(8).Align = eLdg_AlignRight
                    .Col(9).Format = idsCurFmt
                    .Col(9).Align = eLdg_AlignRight
                    .Col(10).Format = idsCurFmt
                    .Col(10).Align = eLdg_AlignRight
                    .Col(11).Format = idsCurFmt
                    .Col(11).Align = eLdg_AlignRight
                    .Col(12).Format = idsCurFmt
                    .Col(12).Align = eLdg_AlignRight
                    .Col(13).Format = idsCurFmt
                    .Col(13).Align = eLdg_AlignRight
                    .Col(14).Format = idsCurFmt
                    .Col(14).Align = eLdg_AlignRight
                    .Col(15).Format = idsCurFmt
                    .Col(15).Align = eLdg_AlignRight
                    .Col(16).Format = idsCurFmt
                    .Col(16).Align = eLdg_AlignRight
                    .Col(17).Format = idsCurFmt
                    .Col(17).Align = eLdg_AlignRight
                    .Col(18).Format = idsCurFmt
                    .Col(18).Align = eLdg_AlignRight
                    .Col(19).Format = idsCurFmt
                    .Col(19).Align = eLdg_AlignRight
                Else
                    .Col(1).Align = eLdg_AlignCenter
                    .Col(2).Align = eLdg_AlignLeft
                    .Col(3).Align = eLdg_AlignLeft

                    .Col(4).Format = idsCurFmt
                    .Col(4).Align = eLdg_AlignRight
                    .Col(5).Format = idsCurFmt
                    .Col(5).Align = eLdg_AlignRight
                    .Col(6).Format = idsCurFmt
                    .Col(6).Align = eLdg_AlignRight
                    .Col(7).Format = idsCurFmt
                    .Col(7).Align = eLdg_AlignRight
                    .Col(8).Format = idsCurFmt
                    .Col(8).Align = eLdg_AlignRight
                    .Col(9).Format = idsCurFmt
                    .Col(9).Align = eLdg_AlignRight
                    .Col(10).Format = idsCurFmt
                    .Col(10).Align = eLdg_AlignRight
                    .Col(11).Format = idsCurFmt
                    .Col(11).Align = eLdg_AlignRight
                End If
                .Face.ForceRefresh()
            End With
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "20007", "设置格式出错。", "")
        End Try
    End Sub
#End Region

#Region "事件：frmAcctBal_Activated"
    ''' <summary>
    ''' Switches the shared main menu to this report's state whenever the form gains focus.
    ''' </summary>
    Private Sub frmAcctBal_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Call gMainform.ChangeMenuState(MenuState.AcctBal)
    End Sub
#End Region

#Region "事件：frmAcctBal_Closed"
    ''' <summary>
    ''' Restores the main menu, detaches from its shared Click event so a closed form is no longer
    ''' called, and clears AcctBalTemp. AcctBalForTemp is left for the next currency refresh to
    ''' clear.
    ''' </summary>
    Private Sub frmAcctBal_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Call gMainform.ChangeMenuState(MenuState.MainFormActive)
        RemoveHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
        If Not ExecuteAccess("delete from AcctBalTemp", True) Then Exit Sub
    End Sub
#End Region

#Region "事件：NotePrint1_QueryData"
    '科目代码|科目名称|期初余额|本期发生额|本期累计发生额|期末余额
    'Acct 代码-科目名称|AcctName 科目名称 |AcctNumber 科目代码| BegDebit 年初余额 |BegCredit|Debit 本期借方发生额 |Credit 本期贷方发生额 |
    'YtdDebit 本年累计借方发生额| YtdCredit 本年累计贷方发生额 |EndDebit 年末借方余额 |EndCredit 年末贷方余额
    Private Sub NotePrint1_QueryData(ByVal szKey As String, ByVal nRecordNo As Long, ByVal nEntryNo As Long, ByRef szText As String, ByVal nRcdNo As Integer) Handles NotePrint1.QueryData
        Try
            ' Set before the row load, so the currency caption is returned even when the lookup
            ' exits early.
            If szKey = "CyName" Or szKey = "CyCode" Then
                szText = LabelValue(strCy)
            End If
            If iCyMode = glTypeForCy Then
                Call GetBalPeriodEntryRecordFor(nEntryNo - 1, nRecordNo - 1) '取得关键字相关的值
            Else
                Call GetBalPeriodEntryRecord(nEntryNo - 1, nRecordNo - 1) '取得关键字相关的值
            End If
            If szKey = "PeriodRange" Then
                szText = g_DataV.mYear & "年第" & g_DataV.mPeriod & "期"
            End If
            If szKey = "Year" Then
                szText = g_DataV.mYear
            End If
            Select Case szKey
                Case "Acct"  '代码-科目名称 （设置了科目明细项，则把明细项在此处一起输出到科目名称）
                    If AcctBalFltTemp.schkObj = True Then
                        If g_DataV.mDetailID <> idsEmpty And g_DataV.mDetailID <> idsDummy Then
                            szText = StrmAcctFullName() & " (" & Trim(getmDetailNumber("")) & ")"
                        Else
                            szText = StrmAcctFullName()
                        End If
                    Else
                        szText = StrmAcctFullName()
                    End If
                Case "AcctName" '科目名称
                    If AcctBalFltTemp.schkObj = True Then
                        If g_DataV.mDetailID <> idsEmpty And g_DataV.mDetailID <> idsDummy Then
                            szText = getmDetailNumber("")
                        Else
                            szText = g_DataV.mFullName
                        End If
                    Else
                        szText = g_DataV.mFullName
                    End If

                Case "AcctNumber" '科目代码
                    If AcctBalFltTemp.schkObj = True Then
                        If g_DataV.mDetailID <> idsEmpty And g_DataV.mDetailID <> idsDummy Then
                            szText = g_DataV.mAcctID & "-" & g_DataV.mDetailID
                        Else
                            szText = g_DataV.mAcctID
                        End If
                    Else
                        szText = g_DataV.mAcctID
                    End If

                    '本币
                Case "BegDebit" '年初余额借方   Text
                    szText = g_DataV.mBegBal
                Case "BegDebitOrigin" '年初余额借方   Text 外币
                    szText = g_DataV.mBegBal
                    If iCyMode = glTypeForCy Then
                        szText = mBegDeBalFor
                    End If
                Case "BegCredit" '年初余额贷方   Text  
                    szText = mBegCrBal
                Case "BegCreditOrigin" '年初余额贷方   Text 外币
                    szText = mBegCrBal
                    If iCyMode = glTypeForCy Then
                        szText = mBegCrBalFor
                    End If

                Case "Debit" '本期借方发生额   Text1
                    szText = g_DataV.mDebit
                Case "DebitOrigin" '本期借方发生额   Text1 外币
                    szText = g_DataV.mDebit
                    If iCyMode = glTypeForCy Then
                        szText = mDebitFor
                    End If
                Case "Credit" '本期贷方发生额   Text2
                    szText = g_DataV.mCredit
                Case "CreditOrigin" '本期贷方发生额   Text2 外币
                    szText = g_DataV.mCredit
                    If iCyMode = glTypeForCy Then
                        szText = mCreditFor
                    End If
                Case "YtdDebit" '本年累计借方发生额   Text3
                    szText = mYTDDeBal
                Case "YtdDebitOrigin" '本年累计借方发生额   Text3 外币
                    szText = mYTDDeBal
                    If iCyMode = glTypeForCy Then
                        szText = mYTDDeBalFor
                    End If
                Case "YtdCredit" '本年累计贷方发生额   Text4
                    szText = mYTDCrBal
                Case "YtdCreditOrigin" '本年累计贷方发生额   Text4 外币
                    szText = mYTDCrBal
                    If iCyMode = glTypeForCy Then
                        szText = mYTDCrBalFor
                    End If
                Case "EndDebit" '年末借方余额   Text5
                    szText = g_DataV.mEndBal
                Case "EndDebitOrigin" '年末借方余额   Text5 外币
                    szText = g_DataV.mEndBal
                    If iCyMode = glTypeForCy Then
                        szText = mEndDeBalFor
                    End If
                Case "EndCredit" '年末贷方余额   Text6
                    szText = mEndCrBal
                Case "EndCreditOrigin" '年末贷方余额   Text6 外币
                    szText = mEndCrBal
                    If iCyMode = glTypeForCy Then
                        szText = mEndCrBalFor
                    End If
            End Select
            ' Total rows replace the three account-text keys with the total label; their amount
            ' keys give the same values as the Select above.
            If g_DataV.mAcctID = "合计" Then '用科目代码判断，只会有一行合计！
                Select Case szKey
                    Case "Acct", "AcctName", "AcctNumber"
                        szText = "   合    计"

                    Case "BegDebit" '年初余额借方   Text
                        szText = g_DataV.mBegBal
                    Case "BegDebitOrigin" '年初余额借方   Text 外币
                        szText = g_DataV.mBegBal
                        If iCyMode = glTypeForCy Then
                            szText = mBegDeBalFor
                        End If
                    Case "BegCredit" '年初余额贷方   Text
                        szText = mBegCrBal
                    Case "BegCreditOrigin" '年初余额贷方   Text 外币
                        szText = mBegCrBal
                        If iCyMode = glTypeForCy Then
                            szText = mBegCrBalFor
                        End If
                    Case "Debit" '本期借方发生额   Text
                        szText = g_DataV.mDebit
                    Case "DebitOrigin" '本期借方发生额   Text 外币
                        szText = g_DataV.mDebit
                        If iCyMode = glTypeForCy Then
                            szText = mDebitFor
                        End If
                    Case "Credit" '本期贷方发生额   Text
                        szText = g_DataV.mCredit
                    Case "CreditOrigin" '本期贷方发生额   Text 外币
                        szText = g_DataV.mCredit
                        If iCyMode = glTypeForCy Then
                            szText = mCreditFor
                        End If
                    Case "YtdDebit" '本年累计借方发生额   Text
                        szText = mYTDDeBal
                    Case "YtdDebitOrigin" '本年累计借方发生额   Text 外币
                        szText = mYTDDeBal
                        If iCyMode = glTypeForCy Then
                            szText = mYTDDeBalFor
                        End If
                    Case "YtdCredit" '本年累计贷方发生额   Text
                        szText = mYTDCrBal
                    Case "YtdCreditOrigin" '本年累计贷方发生额   Text 外币
                        szText = mYTDCrBal
                        If iCyMode = glTypeForCy Then
                            szText = mYTDCrBalFor
                        End If
                    Case "EndDebit" '年末借方余额   Text
                        szText = g_DataV.mEndBal
                    Case "EndDebitOrigin" '年末借方余额   Text 外币
                        szText = g_DataV.mEndBal
                        If iCyMode = glTypeForCy Then
                            szText = mEndDeBalFor
                        End If

                    Case "EndCredit" '年末贷方余额   Text
                        szText = mEndCrBal
                    Case "EndCreditOrigin" '年末贷方余额   Text 外币
                        szText = mEndCrBal
                        If iCyMode = glTypeForCy Then
                            szText = mEndCrBalFor
                        End If
                End Select
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "20008", "套打请求数据出错。", "")
        End Try
    End Sub
#End Region

#Region "事件：NotePrint1_QueryDate"
    ''' <summary>
    ''' Print date range. The start is day 1 of the first tAtBal row's period, and the end is the
    ''' last day of the period in the row at index AcctCounts - 2.
    ''' </summary>
    Private Sub NotePrint1_QueryDate(ByRef BeginDate As Date, ByRef EndDate As Date) Handles NotePrint1.QueryDate
        If AcctCounts = 0 Then Exit Sub
        If tAtBal Is Nothing Then Exit Sub
        BeginDate = CDate(tAtBal.Rows(0).Item("FYear") & "-" & tAtBal.Rows(0).Item("Period") & "-" & "01")
        Dim Year = CInt(tAtBal.Rows(AcctCounts - 2).Item("FYear"))
        Dim Period = CInt(tAtBal.Rows(AcctCounts - 2).Item("Period"))
        EndDate = CDate(Year & "-" & Period & "-" & CStr(DateTime.DaysInMonth(Year, Period)))
    End Sub
#End Region

#Region "事件：NotePrint1_QueryRecordCounts"
    ''' <summary>
    ''' The print component receives one row count per period.
    ''' </summary>
    Private Sub NotePrint1_QueryRecordCounts(ByRef rCounts() As Long, ByVal perEntrys As Integer) Handles NotePrint1.QueryRecordCounts
        rCounts = getAcctBalRecord()
    End Sub
#End Region

#Region "函数：getAcctBalRecord 获取科目余额表套打的条数，"
    ''' <summary>
    ''' Returns one element per dtBalPeriod row, each the number of tAtBal rows in that period.
    ''' Example: two periods with 5 and 7 rows give {5, 7}. A period with no rows in tAtBal ends the
    ''' scan, leaving that and later elements 0. An exception returns Nothing.
    ''' </summary>
    Private Function getAcctBalRecord() As Long()

        Dim aRecord() As Long
        Dim dataRows() As DataRow
        Dim intI As Integer

        Try
            ReDim aRecord(0) : aRecord(0) = 0

            If tAtBal Is Nothing Then Return aRecord
            If AcctCounts = 0 Then Return aRecord
            If mPeriodCount = 0 Then Return aRecord

            ReDim aRecord((mPeriodCount - 1)) '获取期间数

            For intI = 0 To mPeriodCount - 1
                ' Year and period are matched as quoted strings here, while the entry lookups use
                ' an unquoted year.
                dataRows = tAtBal.Select("Fyear='" & dtBalPeriod.Rows(intI).Item("Fyear") & "' and Period='" & dtBalPeriod.Rows(intI).Item("Period") & "'")
                If dataRows Is Nothing Then Return aRecord
                If dataRows.Length = 0 Then Return aRecord
                aRecord(intI) = dataRows.Length
            Next

            Return aRecord

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return Nothing
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Swallows the listed window messages before the base form sees them. These are system-command
    ''' messages (&amp;H112) with WParam &amp;HF060 or &amp;HF012, and message &amp;HA3, which the
    ''' existing comment ties to title-bar double-clicks. Every other message goes on to
    ''' MyBase.WndProc.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        If msg.Msg = &H112 AndAlso msg.WParam = &HF060 Then Return
        If msg.Msg = &HA3 Then Return '禁用左侧标题栏双击


        If msg.Msg = &H112 AndAlso msg.WParam = &HF012 Then Return
        MyBase.WndProc(msg)
    End Sub
End Class
