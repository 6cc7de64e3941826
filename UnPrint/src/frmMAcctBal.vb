' Shows an account balance summary in a ledger grid and feeds the same data to a NotePrint print
' template. The filter dialog passed to the constructor supplies years, periods, account range,
' currency, levels and options. LoadRefreshAccBalLdg lays out the grid, then runs RefreshLedger on
' a worker thread while the UI thread waits for it. RefreshLedger copies the matching rows of
' V_MAcctBalALL into the AcctBalALLTemp table, adds a 小  计 row for each year, period and account,
' and reads the rows that have a nonzero amount back into tAtBal. The grid's FillRow event and the
' printer's QueryData and QueryRecordCounts events then read tAtBal one row at a time into g_DataV
' and this form's credit and foreign-currency fields, which act as shared scratch state
' overwritten on every call.
Imports System.Data.SqlTypes
Imports System.Data.OleDb
Imports System.Threading
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports LdgFlag = LEDGER50Lib.E_LDG_LdgFlag
Imports Align = LEDGER50Lib.E_LDG_Align

Public Class frmMAcctBal : Inherits frmCommon

    ''' <summary>
    ''' Rows read back from AcctBalALLTemp, ordered by uid, with all-zero rows left out. Grid row n
    ''' shows row n-3, print entries are picked from it by year and period, and the Excel export
    ''' writes it as a whole. A failed or empty refresh leaves the old table in place, so AcctCounts
    ''' = 0 is what marks it as having no data.
    ''' </summary>
    Private tAtBal As DataTable

    ''' <summary>
    ''' Kept as strings taken from the dialog's numeric boxes, so the equality tests in
    ''' RefreshLedger compare text.
    ''' </summary>
    Private iStartYear, iEndYear As String
    Private iStartPeriod, iEndPeriod As String

    Friend AcctBalFltTemp As dlgMActBalFilter
    ''' <summary>
    ''' Set to tAtBal.Rows.Count by RefreshLedger and reset to 0 before each load. Most readers exit
    ''' early when it is 0, and the grid gets AcctCounts + 2 rows.
    ''' </summary>
    Private AcctCounts As Integer '账户数量（从0开始）
    ''' <summary>
    ''' The period caption that RefreshLedger builds and shows through NotePrint1.MSG1.
    ''' </summary>
    Private strYearPeriod As String
    ''' <summary>
    ''' 币别： followed by the chosen currency's text. It goes to NotePrint1.MSG2 and answers the
    ''' CyName and CyCode print keys.
    ''' </summary>
    Private strCy As String '币别
    ''' <summary>
    ''' These credit-side and year-to-date amounts belong to the row last read. The matching
    ''' debit-side amounts are held in g_DataV.
    ''' </summary>
    Private mBegCrBal As Double  '期初贷方余额
    Private mEndCrBal As Double  '期末贷方余额
    Private mYTDDeBal As Double  '累计借方发生额
    Private mYTDCrBal As Double  '累计贷方发生额
    ''' <summary>
    ''' Scratch totals for one account's subtotal row inside the RefreshLedger loop; they hold no
    ''' report-wide sum.
    ''' </summary>
    Private sumYTDDebit As Double
    Private sumYTDCredit As Double

    '外币金额
    Private mBegDeBalFor, mBegCrBalFor As Double
    Private mDebitFor, mCreditFor As Double
    Private mEndCrBalFor, mEndDeBalFor As Double
    Private mYTDDeBalFor, mYTDCrBalFor As Double
    Private sumYTDDebitFor, sumYTDCreditFor As Double

    ''' <summary>
    ''' Number of rows in dtBalPeriod: distinct year, period and account while RefreshLedger adds
    ''' the subtotals, then distinct year and period, one per print record.
    ''' </summary>
    Private mPeriodCount As Integer '会计区间记录条数
    ''' <summary>
    ''' Currency mode from the dialog's currency list. Equal to glTypeForCy, it selects the
    ''' 19-column, three-header-row foreign-currency layout; any other value selects the 12-column
    ''' local layout.
    ''' </summary>
    Private iCyMode As Integer
    ''' <summary>
    ''' Row i describes print record i + 1. After RefreshLedger finishes, it has only the Fyear and
    ''' Period columns.
    ''' </summary>
    Private dtBalPeriod As DataTable

    Public Sub New(ByVal frmAcctBalFlt As System.Windows.Forms.Form)
        MyBase.New()

        InitializeComponent()

        ' The dialog is kept and reused for every filter, so its last settings stay in place for
        ' the next ShowDialog.
        AcctBalFltTemp = CType(frmAcctBalFlt, dlgMActBalFilter)
    End Sub

    Private Sub AccountBalFilter()

        ' Cancelling the dialog leaves the grid and tAtBal as they were.
        If AcctBalFltTemp.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        LoadRefreshAccBalLdg()
        ' Row 3 is the first data row in the local layout, since rows 1 and 2 carry the headers.
        AccBalldg.Sel.Row = 3
    End Sub

    Private Sub NotePrint1_BottonClick(ByVal btn As ButtonValue) Handles NotePrint1.BottonClick
        Try
            Select Case btn
                Case ButtonValue.Filter
                    AccountBalFilter()
                Case ButtonValue.Refresh
                    ' Only repaints the grid from tAtBal; nothing is queried again.
                    AccBalldg.Face.ForceRefresh()
                ' The tree and navigation buttons do nothing on this form.
                Case ButtonValue.ShowTree

                Case ButtonValue.First

                Case ButtonValue.Pre

                Case ButtonValue.Next

                Case ButtonValue.Last

                Case ButtonValue.Exit
                    ' Closing goes through Close, so the WndProc filter on the system menu's close
                    ' command does not block it.
                    Me.Close()
            End Select
        Catch err As Exception
            WriteErrorLogs(err.ToString())
            MsgShow(err, "20001", "工具箱加载错误。", "")
        End Try
    End Sub

    Public Sub LoadRefreshAccBalLdg()
        ' These two are read again inside RefreshLedger, which also reads the years.
        iStartPeriod = AcctBalFltTemp.NumUpDoPeriod1.Value
        iEndPeriod = AcctBalFltTemp.NumUpDoPeriod2.Value

        iCyMode = GetCyTypeFromList(AcctBalFltTemp.cbCury)
        AcctCounts = 0  '初始化账户数量
        ' The grid first gets only its header rows (three, or two in the local layout);
        ' RefreshLedger later sets the full row count.
        If iCyMode = glTypeForCy Then
            AccBalldg.Face.Rows = 3
        Else
            AccBalldg.Face.Rows = 2
        End If

        ' Column count, merges and header row count must be set before the data load, and formats
        ' after it, because SetLdgFormat addresses columns that InitLdgColWidth creates.
        InitLdgColWidth()
        SetLdgColMerged()
        TheadRefreshLedger() '刷新工具箱(科目余额数据加载)
        SetLdgFormat()

        ' With no rows, the font reset is skipped.
        If AcctCounts = 0 Then
            Exit Sub
        End If
        'Ledger 中的表头，备用列及表尾的字体呈倾斜，只能重新设定字体以消除倾斜现象
        AccBalldg.Font = getLedgerFont("AcctBalLdg")
    End Sub

    '数据量大时，进行刷新操作
    Private Sub TheadRefreshLedger()
        Try
            NotePrint1.Enabled = False
            AccBalldg.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            ' RefreshLedger runs on the worker thread and reads the filter dialog, which would
            ' throw with this check on. It sets the grid's rows and the print labels through
            ' Invoke on this thread.
            Control.CheckForIllegalCrossThreadCalls = False

            ' thAcctBalLdg is declared outside this file. MenuItem_Click checks it to refuse menu
            ' commands while the load is still running.
            thAcctBalLdg = New Thread(AddressOf TheadLoadRefreshLdg)
            thAcctBalLdg.Start()

            ' The wait makes this method synchronous for its caller, so SetLdgFormat runs only
            ' after the data is loaded. DoEvents keeps the window painting. The disabled controls
            ' cannot re-enter through their own clicks meanwhile, and MenuItem_Click ignores the
            ' main menu until the worker ends.
            Do While thAcctBalLdg.ThreadState <> ThreadState.Stopped
                ' The status text is set again on each 50 ms pass, so it stays in place while the
                ' worker runs.
                SetMsgString("正在生成,请稍候...")
                Application.DoEvents()
                Thread.Sleep(50)
            Loop

            ' Reached only when the loop ends without an exception; only then are the controls
            ' enabled again and the cursor restored.
            Me.Cursor = Cursors.Default
            SetMsgString("")
            NotePrint1.Enabled = True
            AccBalldg.Enabled = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Thread entry point, because the thread is started with a method that takes no arguments.
    ''' </summary>
    Private Sub TheadLoadRefreshLdg()
        RefreshLedger()
    End Sub

    Private Sub frmacctbal_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Sets up the print toolbar for this report and subscribes to the shared main menu.
            ' The handler is removed again in frmAcctBal_Closed.
            CheckedToolBar = False
            With NotePrint1
                .ShowDirection = False
                .ShowTreeBtn = False
                .NoteType = eNoteType.AcctBal
                .NoteName = "科目余额汇总表"
            End With
            ' The main menu raises Click for every child form, so MenuItem_Click must filter on
            ' the active child itself.
            AddHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
        Catch err As Exception
            WriteErrorLogs(err.ToString())
            MsgShow(err, "20002", "读取数据库失败。", "")
        End Try
    End Sub

    Private Sub MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Ignores clicks meant for another child window and clicks made while the worker thread is
        ' alive.
        If gMainform.ISActiveChild(Me) = False Then Exit Sub
        If thAcctBalLdg IsNot Nothing AndAlso thAcctBalLdg.IsAlive Then Exit Sub
        Dim mi As UMenuItem
        Dim xKey As String

        mi = CType(sender, UMenuItem)
        Try
            xKey = mi.Name
            Select Case xKey
                Case "NotePrintSet" : NotePrint1.ButtonClick(NotePrint.MenuValue.PrintSet)
                Case "Design" : NotePrint1.ButtonClick(NotePrint.MenuValue.Design)
                Case "NotePrintSetup" : NotePrint1.ButtonClick(NotePrint.MenuValue.Print)
                Case "NotePrintView" : NotePrint1.ButtonClick(NotePrint.MenuValue.PrintView)
                Case "Filter" : AccountBalFilter()
                ' Same as the toolbar refresh: a repaint only.
                Case "Refresh" : AccBalldg.Face.ForceRefresh()
                Case "LedgerFont"
                    ' Font and export need loaded rows; with AcctCounts = 0 they do nothing.
                    If AcctCounts = 0 Then Exit Sub
                    AccBalldg.Font = SetLedgerFont("AcctBalLdg")
                ' Puts the widths back to the defaults scaled to the current font.
                Case "ResetColWidth" : InitLdgColWidth()
                Case "ToolBars" : ShowToolBars(NotePrint1)
                Case "ExportExcel" : If AcctCounts > 0 Then SaveToExcel(tAtBal, FTypes.AcctBal, Nothing, iCyMode, "", "")
            End Select
        Catch err As Exception
            WriteErrorLogs(err.ToString())
            MsgShow(err, "20003", "菜单处理出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Print-path reader: RecordNo picks a year and period from dtBalPeriod, and EntryNo picks the
    ''' n-th tAtBal row of that period. The row's debit amounts go into g_DataV and its credit and
    ''' year-to-date amounts into this form's fields. Both indexes are zero-based; QueryData
    ''' subtracts 1 from the printer's numbers.
    ''' </summary>
    Private Sub GetBalPeriodEntryRecord(ByRef EntryNo As Integer, ByRef RecordNo As Integer)
        Dim tDR() As DataRow
        Dim drW As DataRow

        If EntryNo < 0 Then Exit Sub
        If tAtBal Is Nothing Then Exit Sub
        If dtBalPeriod Is Nothing Then Exit Sub
        If AcctCounts = 0 Then Exit Sub

        ' The year and period are written to g_DataV here only to build the filter; the row read
        ' below overwrites them.
        g_DataV.mYear = VIsDBNulls(dtBalPeriod.Rows(RecordNo).Item("Fyear"), 1)
        g_DataV.mPeriod = VIsDBNulls(dtBalPeriod.Rows(RecordNo).Item("Period"), 1)

        ' dtBalPeriod has one row per year and period, so each record holds all its accounts.
        tDR = tAtBal.Select("FYear=" & g_DataV.mYear & " and Period='" & g_DataV.mPeriod & "'")

        If tDR Is Nothing Then Exit Sub
        If tDR.Length = 0 Then Exit Sub

        ' An EntryNo past the end of tDR throws here, and the handler in NotePrint1_QueryData
        ' catches it. getAcctBalRecord reports the same per-period counts, so the printer's entry
        ' numbers stay in range.
        drW = tDR(EntryNo) 'pagenumber的输入来控制，而不是用变量来控制
        g_DataV.mYear = VIsDBNulls(drW.Item("FYear"), 1)
        g_DataV.mPeriod = VIsDBNulls(drW.Item("Period"), 1)
        g_DataV.mAcctID = Trim(VIsDBNulls(drW.Item("AccountID"), 0))
        g_DataV.mFullName = VIsDBNulls(drW.Item("FullName"), 0)
        g_DataV.mDetailID = VIsDBNulls(drW.Item("DetailNumber"), 0)   '明细账编号
        g_DataV.mBegBal = VIsDBNulls(drW.Item("BegDeBal"), 1)
        ' The credit amounts pass through Nes after the null check; the debit amounts do not.
        Me.mBegCrBal = Nes(VIsDBNulls(drW.Item("BegCrBal"), 1))

        g_DataV.mDebit = VIsDBNulls(drW.Item("DeBal"), 1)
        g_DataV.mCredit = VIsDBNulls(drW.Item("CrBal"), 1)

        Me.mYTDDeBal = VIsDBNulls(drW.Item("ytddebal"), 1)
        Me.mYTDCrBal = VIsDBNulls(drW.Item("ytdcrbal"), 1)

        g_DataV.mEndBal = VIsDBNulls(drW.Item("EndDeBal"), 1)
        Me.mEndCrBal = Nes(VIsDBNulls(drW.Item("EndCrBal"), 1))
    End Sub

    ''' <summary>
    ''' Same selection as GetBalPeriodEntryRecord, but it also loads the foreign-currency amount of
    ''' each pair. QueryData uses it when iCyMode is glTypeForCy.
    ''' </summary>
    Private Sub GetBalPeriodEntryRecordFor(ByRef EntryNo As Integer, ByRef RecordNo As Integer)
        Dim tDR() As DataRow
        Dim drW As DataRow
        If EntryNo < 0 Then Exit Sub
        If tAtBal Is Nothing Then Exit Sub
        If dtBalPeriod Is Nothing Then Exit Sub
        If AcctCounts = 0 Then Exit Sub

        g_DataV.mYear = VIsDBNulls(dtBalPeriod.Rows(RecordNo).Item("Fyear"), 1)
        g_DataV.mPeriod = VIsDBNulls(dtBalPeriod.Rows(RecordNo).Item("Period"), 1)

        ' Uses the same filter text as GetBalPeriodEntryRecord, so record and entry numbering
        ' match in both layouts.
        tDR = tAtBal.Select("FYear=" & g_DataV.mYear & " and Period='" & g_DataV.mPeriod & "'")

        If tDR Is Nothing Then Exit Sub
        If tDR.Length = 0 Then Exit Sub

        drW = tDR(EntryNo)
        g_DataV.mYear = VIsDBNulls(drW.Item("FYear"), 1)
        g_DataV.mPeriod = VIsDBNulls(drW.Item("Period"), 1)
        g_DataV.mAcctID = Trim(VIsDBNulls(drW.Item("AccountID"), 0))
        g_DataV.mFullName = VIsDBNulls(drW.Item("FullName"), 0)
        g_DataV.mDetailID = VIsDBNulls(drW.Item("DetailNumber"), 0)   '明细账编号

        Me.mBegDeBalFor = VIsDBNulls(drW.Item("BegDeBalfor"), 1)
        g_DataV.mBegBal = VIsDBNulls(drW.Item("BegDeBal"), 1)

        Me.mBegCrBalFor = Nes(VIsDBNulls(drW.Item("BegCrBalfor"), 1))
        Me.mBegCrBal = Nes(VIsDBNulls(drW.Item("BegCrBal"), 1))

        Me.mDebitFor = VIsDBNulls(drW.Item("DeBalfor"), 1)
        g_DataV.mDebit = VIsDBNulls(drW.Item("DeBal"), 1)

        Me.mCreditFor = VIsDBNulls(drW.Item("CrBalfor"), 1)
        g_DataV.mCredit = VIsDBNulls(drW.Item("CrBal"), 1)
        Me.mYTDDeBalFor = VIsDBNulls(drW.Item("ytddebalfor"), 1)
        Me.mYTDDeBal = VIsDBNulls(drW.Item("ytddebal"), 1)
        Me.mYTDCrBalFor = VIsDBNulls(drW.Item("ytdcrbalfor"), 1)
        Me.mYTDCrBal = VIsDBNulls(drW.Item("ytdcrbal"), 1)

        Me.mEndDeBalFor = VIsDBNulls(drW.Item("EndDeBalfor"), 1)
        g_DataV.mEndBal = VIsDBNulls(drW.Item("EndDeBal"), 1)
        Me.mEndCrBalFor = Nes(VIsDBNulls(drW.Item("EndCrBalfor"), 1))
        Me.mEndCrBal = Nes(VIsDBNulls(drW.Item("EndCrBal"), 1))
    End Sub

    ''' <summary>
    ''' Grid-path reader: i indexes tAtBal directly, with no grouping by period. It is the only
    ''' reader that fills _mCopmanyName, the grid's fourth column.
    ''' </summary>
    Private Sub GetDataRecordValue(ByRef i As Integer)
        Dim drW As DataRow
        If i < 0 Then Exit Sub
        If Not (tAtBal Is Nothing) Then
            ' An empty table leaves g_DataV and the fields holding the previous row's values.
            If tAtBal.Rows.Count = 0 Then Exit Sub
            drW = tAtBal.Rows(i)

            _mCopmanyName = VIsDBNulls(drW.Item("CopmanyName"), 0)
            g_DataV.mYear = VIsDBNulls(drW.Item("Fyear"), 1)
            g_DataV.mPeriod = VIsDBNulls(drW.Item("Period"), 1)
            g_DataV.mAcctID = Trim(VIsDBNulls(drW.Item("AccountID"), 0))
            g_DataV.mFullName = VIsDBNulls(drW.Item("FullName"), 0)
            g_DataV.mDetailID = VIsDBNulls(drW.Item("DetailNumber"), 0)   '明细账编号

            g_DataV.mBegBal = VIsDBNulls(drW.Item("BegDeBal"), 1)
            Me.mBegCrBal = Nes(VIsDBNulls(drW.Item("BegCrBal"), 1))

            g_DataV.mDebit = VIsDBNulls(drW.Item("DeBal"), 1)
            g_DataV.mCredit = VIsDBNulls(drW.Item("CrBal"), 1)

            Me.mYTDDeBal = VIsDBNulls(drW.Item("ytddebal"), 1)
            Me.mYTDCrBal = VIsDBNulls(drW.Item("ytdcrbal"), 1)

            g_DataV.mEndBal = VIsDBNulls(drW.Item("EndDeBal"), 1)
            Me.mEndCrBal = Nes(VIsDBNulls(drW.Item("EndCrBal"), 1))
            drW = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Foreign-currency copy of GetDataRecordValue. It is not called from the grid path, which
    ''' fills data rows only in the local layout.
    ''' </summary>
    Private Sub GetDataRecordValueFor(ByRef i As Integer)
        Dim drW As DataRow
        If i < 0 Then Exit Sub
        If Not (tAtBal Is Nothing) Then
            If tAtBal.Rows.Count = 0 Then Exit Sub
            drW = tAtBal.Rows(i)

            g_DataV.mYear = VIsDBNulls(drW.Item("Fyear"), 1)
            g_DataV.mPeriod = VIsDBNulls(drW.Item("Period"), 1)
            g_DataV.mAcctID = Trim(VIsDBNulls(drW.Item("AccountID"), 0))
            g_DataV.mFullName = VIsDBNulls(drW.Item("FullName"), 0)
            g_DataV.mDetailID = VIsDBNulls(drW.Item("DetailNumber"), 0) '明细账编号
            Me.mBegDeBalFor = VIsDBNulls(drW.Item("BegDeBalFor"), 1)
            g_DataV.mBegBal = VIsDBNulls(drW.Item("BegDeBal"), 1)

            Me.mBegCrBalFor = Nes(VIsDBNulls(drW.Item("BegCrBalFor"), 1))
            Me.mBegCrBal = Nes(VIsDBNulls(drW.Item("BegCrBal"), 1))

            Me.mDebitFor = VIsDBNulls(drW.Item("DeBalFor"), 1)
            g_DataV.mDebit = VIsDBNulls(drW.Item("DeBal"), 1)
            Me.mCreditFor = VIsDBNulls(drW.Item("CrBalFor"), 1)
            g_DataV.mCredit = VIsDBNulls(drW.Item("CrBal"), 1)

            Me.mYTDDeBalFor = VIsDBNulls(drW.Item("ytddebalFor"), 1)
            Me.mYTDDeBal = VIsDBNulls(drW.Item("ytddebal"), 1)
            Me.mYTDCrBalFor = VIsDBNulls(drW.Item("ytdcrbalFor"), 1)
            Me.mYTDCrBal = VIsDBNulls(drW.Item("ytdcrbal"), 1)

            Me.mEndDeBalFor = VIsDBNulls(drW.Item("EndDeBalFor"), 1)
            g_DataV.mEndBal = VIsDBNulls(drW.Item("EndDeBal"), 1)
            Me.mEndCrBalFor = Nes(VIsDBNulls(drW.Item("EndCrBalFor"), 1))
            Me.mEndCrBal = Nes(VIsDBNulls(drW.Item("EndCrBal"), 1))

            drW = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Detail text for the row being filled, read once per row and reused for the key of the
    ''' current and the previous row.
    ''' </summary>
    Private mStrDetail As String = String.Empty
    Private _mCopmanyName As String = ""
    ''' <summary>
    ''' Fills one data row of the local layout. Grid row lRow maps to tAtBal row lRow - 3, and its
    ''' cells hold the period, account, name, company and eight amounts. Year, period, account and
    ''' name are blanked when they repeat the row above.
    ''' </summary>
    Private Sub LoadAcctBalLdgFillRow(ByRef clrBack As UInteger, ByRef lRow As Integer, ByRef strRowData As String)
        ' The grid has AcctCounts + 2 rows, so the last data row is AcctCounts + 2 and maps to
        ' index AcctCounts - 1.
        If lRow > AcctCounts + 2 Then Exit Sub

        ' Alternating background from SepLdgRowColor; subtotal rows replace it below.
        clrBack = SepLdgRowColor(lRow)

        ' Must come before mStrDetail and the key building, since both read g_DataV as set by this
        ' call.
        GetDataRecordValue(lRow - 3)

        Dim strAcctValue As String = String.Empty
        Dim strtitle As String

        mStrDetail = getmDetailNumber("")

        ' Builds the same key from the previous row so repeated keys print once. The detail test
        ' comes from the current row; for detail rows the key matches only when the previous row
        ' has the same detail number.
        If (lRow - 3) > 0 Then
            If Not tAtBal Is Nothing Then
                ' Index lRow - 4 is the row just above this one in the grid.
                Dim drW As DataRow = tAtBal.Rows(lRow - 4)
                strAcctValue = VIsDBNulls(drW.Item("Fyear"), 1) & "." & VIsDBNulls(drW.Item("Period"), 1) & Z_
                If AcctBalFltTemp.schkObj Then
                    ' When the previous row's detail number differs, the key keeps only the year
                    ' and period and cannot match the title, so the detail row prints in full.
                    If CStr(g_DataV.mDetailID) <> idsEmpty And CStr(g_DataV.mDetailID) <> idsDummy Then
                        If CStr(VIsDBNulls(drW.Item("DetailNumber"), 0)) = CStr(g_DataV.mDetailID) Then
                            strAcctValue &= Trim(VIsDBNulls(drW.Item("AccountID"), 0)) & Z_ & mStrDetail & Z_
                        End If
                    Else
                        strAcctValue &= Trim(VIsDBNulls(drW.Item("AccountID"), 0)) + Z_ & VIsDBNulls(drW.Item("FullName"), 0) & Z_
                    End If
                Else
                    strAcctValue &= Trim(VIsDBNulls(drW.Item("AccountID"), 0)) + Z_ & VIsDBNulls(drW.Item("FullName"), 0) & Z_
                End If

                drW = Nothing
            End If
        End If

        ' Key of the current row, built the same way as strAcctValue. For example, two rows in a
        ' row with the same year, period, account and name give equal keys, and the second row
        ' shows empty leading cells.
        strtitle = CStr(g_DataV.mYear) & "." & g_DataV.mPeriod & Z_

        If AcctBalFltTemp.schkObj Then
            If CStr(g_DataV.mDetailID) <> idsEmpty And CStr(g_DataV.mDetailID) <> idsDummy Then
                strtitle &= g_DataV.mAcctID & Z_ & mStrDetail & Z_
            Else
                strtitle &= g_DataV.mAcctID + Z_ + g_DataV.mFullName & Z_
            End If
        Else
            strtitle &= g_DataV.mAcctID + Z_ + g_DataV.mFullName & Z_
        End If

        If strAcctValue = strtitle Then
            ' Only the first three cells are blanked; the company cell and amounts are still
            ' appended.
            strRowData = Z_ & Z_ & Z_
        Else
            strRowData = strtitle
        End If

        ' Column 4 is the company name, under the 单位 header.
        strRowData &= _mCopmanyName & Z_
        strRowData &= VIsZero(g_DataV.mBegBal, 0)
        strRowData &= VIsZero(Me.mBegCrBal, 0)
        strRowData &= VIsZero(g_DataV.mDebit, 0)
        strRowData &= VIsZero(g_DataV.mCredit, 0)
        strRowData &= VIsZero(mYTDDeBal, 0)
        strRowData &= VIsZero(mYTDCrBal, 0)
        strRowData &= VIsZero(g_DataV.mEndBal, 0)
        strRowData &= VIsZero(mEndCrBal, 0)
        '计算小计
        If g_DataV.mAcctID = "小  计" Then
            strRowData = idsEmpty & Z_
            strRowData &= idsEmpty & Z_ & idsEmpty & Z_ & "小  计" & Z_
            strRowData &= VIsZero(g_DataV.mBegBal, 0)
            strRowData &= VIsZero(Me.mBegCrBal, 0)
            strRowData &= VIsZero(g_DataV.mDebit, 0)
            strRowData &= VIsZero(g_DataV.mCredit, 0)
            strRowData &= VIsZero(mYTDDeBal, 0)
            strRowData &= VIsZero(mYTDCrBal, 0)
            strRowData &= VIsZero(g_DataV.mEndBal, 0)
            strRowData &= VIsZero(mEndCrBal, 0)
            clrBack = SetDCLdgColor
        End If
     End Sub

    '设置科目余额的表头融合
    Private Sub SetLdgColMerged()
        Try
            ' Existing merges are cleared first, because the layout can switch between the 12- and
            ' 19-column forms from one filter to the next.
            AccBalldg.Merge.UnMergeAll()

            Dim mCols As Integer
            ' The leading columns (four, or three in the foreign-currency layout) span all header rows.
            mCols = 4 '固定列

            ' Foreign-currency layout: columns 1 to 3 span rows 1 to 3. In row 2, each debit or
            ' credit spans its original and local columns. In row 1, each of the four groups
            ' (opening, current, year-to-date, closing) spans four columns, so the columns total 3
            ' + 16 = 19.
            If iCyMode = glTypeForCy Then
                AccBalldg.Face.FixedRows = 3
                mCols = 3
                For i As Integer = 1 To mCols
                    AccBalldg.Merge.MergeCell(1, i, 3, i)
                Next
                AccBalldg.Merge.MergeCell(2, mCols + 1, 2, mCols + 2)
                AccBalldg.Merge.MergeCell(2, mCols + 3, 2, mCols + 4)
                AccBalldg.Merge.MergeCell(2, mCols + 5, 2, mCols + 6)
                AccBalldg.Merge.MergeCell(2, mCols + 7, 2, mCols + 8)
                AccBalldg.Merge.MergeCell(2, mCols + 9, 2, mCols + 10)
                AccBalldg.Merge.MergeCell(2, mCols + 11, 2, mCols + 12)
                AccBalldg.Merge.MergeCell(2, mCols + 13, 2, mCols + 14)
                AccBalldg.Merge.MergeCell(2, mCols + 15, 2, mCols + 16)
                AccBalldg.Merge.MergeCell(1, mCols + 1, 1, mCols + 4)
                AccBalldg.Merge.MergeCell(1, mCols + 5, 1, mCols + 8)
                AccBalldg.Merge.MergeCell(1, mCols + 9, 1, mCols + 12)
                AccBalldg.Merge.MergeCell(1, mCols + 13, 1, mCols + 16)
            Else
                ' Local layout: columns 1 to 4 span rows 1 and 2, and each of the four amount
                ' groups spans its debit and credit columns in row 1, so the columns total 4 + 8 =
                ' 12.
                AccBalldg.Face.FixedRows = 2
                For i As Integer = 1 To mCols
                    AccBalldg.Merge.MergeCell(1, i, 2, i)
                Next
                AccBalldg.Merge.MergeCell(1, mCols + 1, 1, mCols + 2)
                AccBalldg.Merge.MergeCell(1, mCols + 3, 1, mCols + 4)
                AccBalldg.Merge.MergeCell(1, mCols + 5, 1, mCols + 6)
                AccBalldg.Merge.MergeCell(1, mCols + 7, 1, mCols + 8)
            End If

        Catch err As Exception
            WriteErrorLogs(err.ToString())
            MsgShow(err, "20010", "表头融合出错。", "")
        End Try
    End Sub

    'AccBalledg表头赋值
    Private Sub AccBalldg_FillRow(ByVal sender As System.Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FillRowEvent) Handles AccBalldg.FillRow
        Try
            If e.lRow = 1 Then
                If iCyMode = glTypeForCy Then
                    ' The empty fields leave room for the cells that the merges in SetLdgColMerged
                    ' join to the group title.
                    e.strRowData = "期间|科目代码|科目名称|期初余额||||本期发生额||||本年累计发生额||||期末余额||||"
                Else
                    e.strRowData = "期间|科目代码|科目名称|单位|期初余额||本期发生额||本年累计发生额||期末余额||"
                End If
            ElseIf e.lRow = 2 Then
                If iCyMode = glTypeForCy Then
                    e.strRowData = "|||借方||贷方||借方||贷方||借方||贷方||借方||贷方||"
                Else
                    e.strRowData = "||||借方|贷方|借方|贷方|借方|贷方|借方|贷方|"
                End If
            Else
                ' In the foreign-currency layout, rows after the third header row get no text
                ' here, because data rows are filled only in the local layout.
                If iCyMode = glTypeForCy Then
                    If e.lRow = 3 Then
                        e.strRowData = "|||原币|本位币|原币|本位币|原币|本位币|原币|本位币|原币|本位币|原币|本位币|原币|本位币|原币|本位币|"
                    End If
                Else
                    ' The control's clrBack and strRowData are passed ByRef, so the helper writes
                    ' the row's colour and text directly.
                    LoadAcctBalLdgFillRow(e.clrBack, e.lRow, e.strRowData)
                End If
            End If
        Catch err As Exception
            WriteErrorLogs(err.ToString())
            MsgShow(err, "20004", "加载数据失败。", "")
        End Try
    End Sub

    Private Sub AccBalldg_FormatValue(ByVal sender As System.Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FormatValueEvent) Handles AccBalldg.FormatValue
        ' Formats each cell with VB Format and the column's format string, which SetLdgFormat sets
        ' to idsCurFmt for amount columns.
        e.strResult = Format(e.varValue, e.strFormat)
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. It builds one WHERE clause from the dialog and copies each
    ''' matching year, period and account from V_MAcctBalALL into AcctBalALLTemp, followed by a 小  计
    ''' row totalled in memory. It then reads the nonzero rows back into tAtBal. Grid and toolbar
    ''' properties are set through Invoke so they run on the UI thread.
    ''' </summary>
    Private Sub RefreshLedger()
        '增加期初、期末发生额为零不取
        Dim StrSql As String = "" '科目余额sql语句
        Dim StrSqlW As String = "" '科目余额sql语句的Where条件
        Dim dBegAmt, dEndAmt, dDebitAmt, dCreditAmt As Double '用于合计
        Dim dBegAmtFor, dEndAmtFor As Double '用于合计
        Dim drData() As DataRow
        Dim DTLdgData As DataTable
        Dim strLdgData As String
        Dim iPeriod As Integer
        Dim iFYear As Integer
        Dim strAcctID As String
        Dim dsAcct As DataSet
        Dim ifuid As Integer

        Try
            Dim i As Integer
            dDebitAmt = 0
            dCreditAmt = 0
            dEndAmt = 0
            dEndAmtFor = 0
            dBegAmt = 0
            dBegAmtFor = 0
            sumYTDDebit = 0
            sumYTDCredit = 0
            iStartYear = ""
            iEndYear = ""
            iStartPeriod = ""
            iEndPeriod = ""

            With AcctBalFltTemp
                iStartYear = .NumUpDoYear1.Value
                iEndYear = .NumUpDoYear2.Value
                iStartPeriod = .NumUpDoPeriod1.Value
                iEndPeriod = .NumUpDoPeriod2.Value
                Dim sdate1 As String
                sdate1 = "会计期间：" & iStartYear & "年第" & iStartPeriod & "期"
                strCy = "币别：" & Trim(AcctBalFltTemp.cbCury.Text)
                Me.Invoke(New MethodInvoker(Sub() NotePrint1.MSG2 = strCy))
                ' Three caption forms: the same year and period give one period; the same year
                ' with different periods adds -N期; otherwise the end year and period are added as
                ' well.
                If iStartYear = iEndYear And iStartPeriod = iEndPeriod Then
                    strYearPeriod = sdate1
                ElseIf iStartYear = iEndYear And iStartPeriod <> iEndPeriod Then
                    strYearPeriod = sdate1 & "-" & iEndPeriod & "期"
                Else
                    Me.strYearPeriod = sdate1 & "-" & iEndYear & "年第" & iEndPeriod & "期"
                End If
                Me.Invoke(New MethodInvoker(Sub() NotePrint1.MSG1 = strYearPeriod))
                StrSql = "SELECT * FROM V_MAcctBalALL"
                ' Periods are treated as calendar months. The start bound is day 1 of the start
                ' period, and the end bound is the last day of the end period from DaysInMonth;
                ' for example, end period 4 gives day 30, and end period 2 gives 28 or 29
                ' depending on the year.
                StrSqlW = " where format(FStartDate,'YYYY-MM-dd')>='" & Format(CDate(iStartYear & "-" & iStartPeriod & "-01"), "yyyy-MM-dd") & "' and  format(FEndDate,'YYYY-MM-dd')<='" & Format(CDate(iEndYear & "-" & iEndPeriod & "-" & System.DateTime.DaysInMonth(CInt(iEndYear), CInt(iEndPeriod))), "yyyy-MM-dd") & "'"
                ' Empty account boxes leave that side of the range open. The typed text passes
                ' through CheckSQL before it is added to the clause.
                If Not IsEmptyStr(.cbStartAcct.Text) Then StrSqlW = StrSqlW & " AND AccountID>= '" & CheckSQL(.cbStartAcct.Text.Trim) & "'"
                If Not IsEmptyStr(.cbEndAcct.Text) Then StrSqlW = StrSqlW & " AND AccountID<= '" & CheckSQL(.cbEndAcct.Text.Trim) & "'"
                StrSqlW = StrSqlW & " AND CurrencyID =  '" & GetCyIDFromList(.cbCury.Text, "") & "' "
                ' When both level boxes hold the same value, the clause uses an equality test
                ' instead of a range.
                If .NumUpDoLevenl1.Value = .NumUpDoLevenl2.Value Then
                    StrSqlW = StrSqlW & " AND Levenl= " & .NumUpDoLevenl1.Value
                Else
                    StrSqlW = StrSqlW & " AND Levenl>= " & .NumUpDoLevenl1.Value
                    StrSqlW = StrSqlW & " AND Levenl<= " & .NumUpDoLevenl2.Value
                End If
                ' With the detail option off, only rows whose DetailNumber equals idsDummy are
                ' kept.
                If .schkObj = False Then StrSqlW = StrSqlW & " AND DetailNumber = '" & idsDummy & "'"
                If .sCopmanyName <> "" Then StrSqlW = StrSqlW & " AND CopmanyName =  '" & CheckSQL(.sCopmanyName) & "' "
            End With

            ' This part is added for every filter, so both the main query and the distinct period
            ' query see the same rows.
            StrSqlW = StrSqlW & " AND base=0 AND (ClsID='*' OR DetailNumber<>'*')"
            StrSql = StrSql & StrSqlW
            AcctCounts = 0
            ' The grid goes back to its two header rows before the query, so a failed or empty
            ' load shows no stale data rows.
            Me.Invoke(New MethodInvoker(Sub() AccBalldg.Face.Rows = 2))
            DTLdgData = SelectRecord(StrSql).Tables(0)

            ' An early exit here leaves AcctCounts at 0 and AcctBalALLTemp and tAtBal as they
            ' were.
            If DTLdgData Is Nothing Then Exit Sub
            If DTLdgData.Rows.Count = 0 Then Exit Sub

            '取符合条件的借贷会计期间
            dtBalPeriod = SelectRecord("SELECT distinct Fyear,Period,accountid FROM V_MAcctBalALL" & StrSqlW).Tables(0)

            If dtBalPeriod Is Nothing Then Exit Sub

            ' At this point the count is per year, period and account, and it drives the insert
            ' loop.
            mPeriodCount = dtBalPeriod.Rows.Count

            If mPeriodCount = 0 Then Exit Sub
            ' The temp table is emptied once per refresh, before any inserts; a failed delete ends
            ' the refresh with AcctCounts still 0.
            If (Not ExecuteAccess("delete from AcctBalALLTemp", True)) Then Exit Sub
            Dim strAcctID1 As String = ""
            dsAcct = Nothing
            For i = 0 To mPeriodCount - 1
                iPeriod = dtBalPeriod.Rows(i).Item("Period")
                iFYear = dtBalPeriod.Rows(i).Item("Fyear")
                strAcctID1 = CStr(dtBalPeriod.Rows(i).Item("accountid"))
                Dim str As String

                ' Appends the view's rows for one account and period by reusing the full SELECT
                ' with its WHERE clause, so the column order of the view must line up with
                ' AcctBalALLTemp.
                str = "insert into AcctBalALLTemp  " & StrSql & " and accountid='" & strAcctID1 & "' and Fyear=" & iFYear & " and Period =" & iPeriod
                If (Not ExecuteAccess(str, True)) Then
                    Exit Sub
                End If
                ' The subtotal's uid is one more than the largest uid present after the account's
                ' rows are inserted, so ordering by uid puts it after them.
                dsAcct = SelectRecord("select max(UID)as FUID from AcctBalALLTemp")
                If dsAcct.Tables(0).Rows.Count = 0 Then
                    Exit For
                End If

                ifuid = VIsDBNulls(dsAcct.Tables(0).Rows(0).Item("FUID"), 1) + 1

                ' The subtotal is first taken from the account's summary rows (ClsID and
                ' DetailNumber both '*') at the dialog's lower level. If none exist at that level,
                ' the level condition is dropped.
                strAcctID = "accountid='" & strAcctID1 & "' and Levenl=" & AcctBalFltTemp.NumUpDoLevenl1.Value & " and Fyear=" & iFYear & " and Period =" & iPeriod & " AND base=0 AND ClsID='*' AND DetailNumber='*'"
                drData = DTLdgData.Select(strAcctID)
                If drData.Length = 0 Then
                    strAcctID = "accountid='" & strAcctID1 & "' and Period =" & iPeriod & " and Fyear=" & iFYear & " and base=0 AND ClsID='*' AND DetailNumber='*'"
                End If
                ' Each Compute sums over DTLdgData in memory. dBegAmtFor and dEndAmtFor receive
                ' the opening and closing credit sums, which fill the credit columns of the
                ' subtotal row.
                dBegAmt = VIsDBNulls(DTLdgData.Compute("sum(BegDeBal)", strAcctID), 1)
                dBegAmtFor = Nes(VIsDBNulls(DTLdgData.Compute("sum(BegCrBal)", strAcctID), 1))
                dDebitAmt = VIsDBNulls(DTLdgData.Compute("sum(DeBal)", strAcctID), 1)
                dCreditAmt = VIsDBNulls(DTLdgData.Compute("sum(crbal)", strAcctID), 1)
                sumYTDDebit = VIsDBNulls(DTLdgData.Compute("sum(ytddebal)", strAcctID), 1)
                sumYTDCredit = VIsDBNulls(DTLdgData.Compute("sum(ytdcrbal)", strAcctID), 1)
                dEndAmt = VIsDBNulls(DTLdgData.Compute("sum(EndDeBal)", strAcctID), 1)
                dEndAmtFor = Nes(VIsDBNulls(DTLdgData.Compute("sum(EndCrBal)", strAcctID), 1))
                '添加合计行
                strLdgData = "insert into  AcctBalALLTemp values(" & ifuid & ",''," & iFYear & "," & iPeriod & ",'小  计','','','',0," & dBegAmt & "," & dBegAmtFor & "," & dDebitAmt & "," & dCreditAmt & "," & sumYTDDebit & "," & sumYTDCredit & "," & dEndAmt & "," & dEndAmtFor & ",'',0,'2009-01-01','2009-01-01')"
                ' Any failed insert ends the refresh before tAtBal is reloaded, so AcctCounts
                ' stays 0.
                If (Not ExecuteAccess(strLdgData, True)) Then
                    Exit Sub
                End If
            Next
            ' A print record is one period; its accounts print together once.
            dtBalPeriod = dtBalPeriod.DefaultView.ToTable(True, "Fyear", "Period")
            ' From here on, mPeriodCount is the number of print records used by getAcctBalRecord
            ' and the record readers.
            mPeriodCount = dtBalPeriod.Rows.Count
            ' A row is dropped when all eight of its amounts are zero. Subtotal rows are filtered
            ' the same way.
            tAtBal = SelectRecord("select * from AcctBalALLTemp  where (begdebal<>0 or begcrbal<>0 or debal<>0 or crbal<>0 or ytddebal<>0 or ytdcrbal<>0 or enddebal<>0 or endcrbal<>0) order by uid,fyear,period,accountid").Tables(0)

            If Not tAtBal Is Nothing Then
                AcctCounts = tAtBal.Rows.Count
                If AcctCounts = 0 Then Exit Sub
                ' Two header rows plus one grid row per tAtBal row.
                Me.Invoke(New MethodInvoker(Sub() AccBalldg.Face.Rows = AcctCounts + 2))
            End If
        Catch err As Exception
            WriteErrorLogs(err.ToString())
            MsgShow(err, "20005", "获取科目余额数据失败。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Sets the column count for the chosen layout and scales each width by the font size. For
    ''' example, at a 9-point font, column 3 is 15 × 9 = 135 wide. The Font menu command and a new
    ''' load both run through here.
    ''' </summary>
    Private Sub InitLdgColWidth()
        Try
            With AccBalldg
                Dim a_size As Single = .Font.Size
                If iCyMode = glTypeForCy Then
                    .Face.Cols = 19
                    .Col(1).Width = 6 * a_size
                    .Col(2).Width = 8 * a_size
                    .Col(3).Width = 15 * a_size
                    .Col(4).Width = 8 * a_size
                    .Col(5).Width = 8 * a_size
                    .Col(6).Width = 8 * a_size
                    .Col(7).Width = 8 * a_size
                    .Col(8).Width = 8 * a_size
                    .Col(9).Width = 8 * a_size
                    .Col(10).Width = 8 * a_size
                    .Col(11).Width = 8 * a_size
                    .Col(12).Width = 8 * a_size
                    .Col(13).Width = 8 * a_size
                    .Col(14).Width = 8 * a_size
                    .Col(15).Width = 8 * a_size
                    .Col(16).Width = 8 * a_size
                    .Col(17).Width = 8 * a_size
                    .Col(18).Width = 8 * a_size
                    .Col(19).Width = 8 * a_size
                Else
                    .Face.Cols = 12
                    .Col(1).Width = 6 * a_size
                    .Col(2).Width = 8 * a_size
                    .Col(3).Width = 15 * a_size
                    .Col(4).Width = 20 * a_size
                    .Col(5).Width = 12 * a_size
                    .Col(6).Width = 12 * a_size
                    .Col(7).Width = 12 * a_size
                    .Col(8).Width = 12 * a_size
                    .Col(9).Width = 12 * a_size
                    .Col(10).Width = 12 * a_size
                    .Col(11).Width = 12 * a_size
                    .Col(12).Width = 12 * a_size
                End If
                ' The first two columns, period and account code, are marked fixed.
                .Face.FixedCols = 2
                .Face.ForceRefresh()
            End With
        Catch err As Exception
            WriteErrorLogs(err.ToString())
            MsgShow(err, "20006", "预设列宽出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the load. Text columns are left-aligned, and amount columns get idsCurFmt, which
    ''' AccBalldg_FormatValue applies, and are right-aligned.
    ''' </summary>
    Private Sub SetLdgFormat()
        Try
            With AccBalldg
                .Face.PrefixHeight = 0
                .Face.Switch(LdgFlag.LDG_SIDE_HINTEXT) = True
                ' The control's own header switch is turned off; the column titles come from the
                ' rows that AccBalldg_FillRow fills.
                .Face.Switch(LdgFlag.LDG_HEADER_VISIBLE) = False
                .Face.Switch(LdgFlag.LDG_HIDE_FIXCOL_MBUTTON) = True
                If iCyMode = glTypeForCy Then
                    ' Column 1 holds the period in the foreign-currency layout and uses MClip
                    ' alignment there.
                    .Col(1).Align = Align.MClip
                    .Col(2).Align = Align.Left
                    .Col(3).Align = Align.Left
                    .Col(4).Format = idsCurFmt
                    .Col(4).Align = Align.Right
                    .Col(5).Format = idsCurFmt
                    .Col(5).Align = Align.Right
                    .Col(6).Format = idsCurFmt
                    .Col(6).Align = Align.Right
                    .Col(7).Format = idsCurFmt
                    .Col(7).Align = Align.Right
                    .Col(8).Format = idsCurFmt
                    .Col(8).Align = Align.Right
                    .Col(9).Format = idsCurFmt
                    .Col(9).Align = Align.Right
                    .Col(10).Format = idsCurFmt
                    .Col(10).Align = Align.Right
                    .Col(11).Format = idsCurFmt
                    .Col(11).Align = Align.Right
                    .Col(12).Format = idsCurFmt
                    .Col(12).Align = Align.Right
                    .Col(13).Format = idsCurFmt
                    .Col(13).Align = Align.Right
                    .Col(14).Format = idsCurFmt
                    .Col(14).Align = Align.Right
                    .Col(15).Format = idsCurFmt
                    .Col(15).Align = Align.Right
                    .Col(16).Format = idsCurFmt
                    .Col(16).Align = Align.Right
                    .Col(17).Format = idsCurFmt
                    .Col(17).Align = Align.Right
                    .Col(18).Format = idsCurFmt
                    .Col(18).Align = Align.Right
                    .Col(19).Format = idsCurFmt
                    .Col(19).Align = Align.Right
                Else
                    .Col(1).Align = Align.Left
                    .Col(2).Align = Align.Left
                    .Col(3).Align = Align.Left
                    .Col(4).Align = Align.Left
                    .Col(5).Format = idsCurFmt
                    .Col(5).Align = Align.Right
                    .Col(6).Format = idsCurFmt
                    .Col(6).Align = Align.Right
                    .Col(7).Format = idsCurFmt
                    .Col(7).Align = Align.Right
                    .Col(8).Format = idsCurFmt
                    .Col(8).Align = Align.Right
                    .Col(9).Format = idsCurFmt
                    .Col(9).Align = Align.Right
                    .Col(10).Format = idsCurFmt
                    .Col(10).Align = Align.Right
                    .Col(11).Format = idsCurFmt
                    .Col(11).Align = Align.Right
                    .Col(12).Format = idsCurFmt
                    .Col(12).Align = Align.Right
                End If
                .Face.ForceRefresh()
            End With
        Catch err As Exception
            WriteErrorLogs(err.ToString())
            MsgShow(err, "20007", "设置格式出错。", "")
        End Try
    End Sub

    Private Sub frmAcctBal_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The shared main menu is switched to this report's commands whenever this child window
        ' gains focus.
        gMainform.ChangeMenuState(MenuState.AcctBal)
    End Sub

    Private Sub frmAcctBal_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Unsubscribing here stops the main menu from calling into a closed form.
        RemoveHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
        gMainform.ChangeMenuState(MenuState.MainFormActive)
        'Delete AcctBalTemp
        If (Not ExecuteAccess("delete from AcctBalALLTemp", True)) Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The print engine asks for one field (szKey) at a time for a given record and entry. Both
    ''' numbers are 1-based and are shifted to 0-based before the row is loaded. The row is read
    ''' again for every key, so the shared fields always match the entry being printed.
    ''' </summary>
    Private Sub NotePrint1_QueryData(ByVal szKey As String, ByVal nRecordNo As Long, ByVal nEntryNo As Long, _
                                                                                                    ByRef szText As String, ByVal nRcdNo As Integer) Handles NotePrint1.QueryData
        Try

            ' Set before the row is loaded, so the currency label works even when the row read
            ' exits early.
            If szKey = "CyName" Or szKey = "CyCode" Then szText = LabelValue(strCy)
            If iCyMode = glTypeForCy Then
                GetBalPeriodEntryRecordFor(nEntryNo - 1, nRecordNo - 1)
            Else
                GetBalPeriodEntryRecord(nEntryNo - 1, nRecordNo - 1)
            End If
            If szKey = "PeriodRange" Then
                szText = CStr(g_DataV.mYear) & "年第" & CStr(g_DataV.mPeriod) & "期"
            End If
            If szKey = "Year" Then
                szText = CStr(g_DataV.mYear)
            End If

            Select Case szKey
                Case "Acct"
                    ' With the detail option on and a real detail number, the account prints with
                    ' the detail number in parentheses; otherwise only the account name prints.
                    If AcctBalFltTemp.schkObj Then
                        If CStr(g_DataV.mDetailID) <> idsEmpty And CStr(g_DataV.mDetailID) <> idsDummy Then
                            szText = StrmAcctFullName() & " (" & Trim(getmDetailNumber("")) & ")"
                        Else
                            szText = StrmAcctFullName()
                        End If
                    Else
                        szText = StrmAcctFullName()
                    End If
                Case "AcctName"
                    If AcctBalFltTemp.schkObj Then
                        If CStr(g_DataV.mDetailID) <> idsEmpty And CStr(g_DataV.mDetailID) <> idsDummy Then
                            szText = getmDetailNumber("")
                        Else
                            szText = g_DataV.mFullName
                        End If
                    Else
                        szText = g_DataV.mFullName
                    End If
                Case "AcctNumber"
                    If AcctBalFltTemp.schkObj Then
                        If CStr(g_DataV.mDetailID) <> idsEmpty And CStr(g_DataV.mDetailID) <> idsDummy Then
                            szText = g_DataV.mAcctID & "-" & g_DataV.mDetailID
                        Else
                            szText = g_DataV.mAcctID
                        End If
                    Else
                        szText = g_DataV.mAcctID
                    End If
                Case "BegDebit" : szText = CStr(g_DataV.mBegBal)
                ' Each ...Origin key gives the local amount by default and switches to the
                ' foreign-currency field in the foreign-currency layout.
                Case "BegDebitOrigin"
                    szText = CStr(g_DataV.mBegBal)
                    If iCyMode = glTypeForCy Then szText = CStr(mBegDeBalFor)
                Case "BegCredit" : szText = CStr(Me.mBegCrBal)
                Case "BegCreditOrigin"
                    szText = CStr(Me.mBegCrBal)
                    If iCyMode = glTypeForCy Then szText = CStr(mBegCrBalFor)
                Case "Debit" : szText = CStr(g_DataV.mDebit)
                Case "DebitOrigin"
                    szText = CStr(g_DataV.mDebit)
                    If iCyMode = glTypeForCy Then szText = CStr(mDebitFor)
                Case "Credit" : szText = CStr(g_DataV.mCredit)
                Case "CreditOrigin"
                    szText = CStr(g_DataV.mCredit)
                    If iCyMode = glTypeForCy Then szText = CStr(mCreditFor)
                Case "YtdDebit" : szText = CStr(mYTDDeBal)
                Case "YtdDebitOrigin"
                    szText = CStr(mYTDDeBal)
                    If iCyMode = glTypeForCy Then szText = CStr(mYTDDeBalFor)
                Case "YtdCredit" : szText = CStr(mYTDCrBal)
                Case "YtdCreditOrigin"
                    szText = CStr(mYTDCrBal)
                    If iCyMode = glTypeForCy Then szText = CStr(mYTDCrBalFor)
                Case "EndDebit" : szText = CStr(g_DataV.mEndBal)
                Case "EndDebitOrigin"
                    szText = CStr(g_DataV.mEndBal)
                    If iCyMode = glTypeForCy Then szText = CStr(mEndDeBalFor)
                Case "EndCredit" : szText = CStr(mEndCrBal)
                Case "EndCreditOrigin"
                    szText = CStr(mEndCrBal)
                    If iCyMode = glTypeForCy Then szText = CStr(mEndCrBalFor)
            End Select
            ' On subtotal rows, the three account keys print the 小  计 label instead of an account
            ' name or number.
            If g_DataV.mAcctID = "小  计" Then
                Select Case szKey
                    Case "Acct", "AcctName", "AcctNumber" : szText = "小  计"
                    Case "BegDebit" : szText = CStr(g_DataV.mBegBal)
                    Case "BegDebitOrigin"
                        szText = CStr(g_DataV.mBegBal)
                        If iCyMode = glTypeForCy Then szText = CStr(mBegDeBalFor)
                    Case "BegCredit" : szText = CStr(Me.mBegCrBal)
                    Case "BegCreditOrigin"
                        szText = CStr(Me.mBegCrBal)
                        If iCyMode = glTypeForCy Then szText = CStr(mBegCrBalFor)
                    Case "Debit" : szText = CStr(g_DataV.mDebit)
                    Case "DebitOrigin"
                        szText = CStr(g_DataV.mDebit)
                        If iCyMode = glTypeForCy Then szText = CStr(mDebitFor)
                    Case "Credit" : szText = CStr(g_DataV.mCredit)
                    Case "CreditOrigin"
                        szText = CStr(g_DataV.mCredit)
                        If iCyMode = glTypeForCy Then szText = CStr(mCreditFor)
                    Case "YtdDebit" : szText = CStr(mYTDDeBal)
                    Case "YtdDebitOrigin"
                        szText = CStr(mYTDDeBal)
                        If iCyMode = glTypeForCy Then szText = CStr(mYTDDeBalFor)
                    Case "YtdCredit" : szText = CStr(mYTDCrBal)
                    Case "YtdCreditOrigin"
                        szText = CStr(mYTDCrBal)
                        If iCyMode = glTypeForCy Then szText = CStr(mYTDCrBalFor)
                    Case "EndDebit" : szText = CStr(g_DataV.mEndBal)
                    Case "EndDebitOrigin"
                        szText = CStr(g_DataV.mEndBal)
                        If iCyMode = glTypeForCy Then szText = CStr(mEndDeBalFor)
                    Case "EndCredit" : szText = CStr(mEndCrBal)
                    Case "EndCreditOrigin"
                        szText = CStr(mEndCrBal)
                        If iCyMode = glTypeForCy Then szText = CStr(mEndCrBalFor)
                End Select
            End If

        Catch err As Exception
            WriteErrorLogs(err.ToString())
            MsgShow(err, "20008", "套打请求数据出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Gives the printer the date range of the loaded data. The begin date is day 1 of the first
    ''' row's period. The end date is the last day of the period of the next-to-last row; for
    ''' example, period 4 gives day 30.
    ''' </summary>
    Private Sub NotePrint1_QueryDate(ByRef BeginDate As Date, ByRef EndDate As Date) Handles NotePrint1.QueryDate
        If AcctCounts = 0 Then Exit Sub
        Dim EndYear, EndPeriod As Integer
        If Not (tAtBal Is Nothing) Then
            ' A year-period-day string is assigned to a Date here, so VB converts it when it is
            ' assigned.
            BeginDate = tAtBal.Rows(0).Item("FYear") & "-" & tAtBal.Rows(0).Item("Period") & "-01"
            EndYear = tAtBal.Rows(AcctCounts - 2).Item("FYear")
            EndPeriod = tAtBal.Rows(AcctCounts - 2).Item("Period")
            EndDate = EndYear & "-" & EndPeriod & "-" & System.DateTime.DaysInMonth(EndYear, EndPeriod)
        End If
    End Sub

    Private Sub NotePrint1_QueryRecordCounts(ByRef rCounts() As Long, ByVal perEntrys As Integer) Handles NotePrint1.QueryRecordCounts
        rCounts = getAcctBalRecord()
    End Sub

    ''' <summary>
    ''' Returns one count per print record: the number of tAtBal rows in that year and period. For
    ''' example, two periods with 5 and 3 rows give {5, 3}. With no data, the result is a single
    ''' element holding 0; if an exception occurs, it is Nothing.
    ''' </summary>
    Private Function getAcctBalRecord() As Long()
        Dim AcctBalRecord(0) As Long
        Dim DRData() As DataRow

        Try
            AcctBalRecord(0) = 0
            If tAtBal Is Nothing Then Return AcctBalRecord
            If AcctCounts = 0 Then Return AcctBalRecord
            If mPeriodCount = 0 Then Return AcctBalRecord
            ' The array is sized from mPeriodCount, so it must be read after RefreshLedger has
            ' reduced dtBalPeriod to year and period rows.
            ReDim AcctBalRecord(mPeriodCount - 1)
            For i As Integer = 0 To mPeriodCount - 1
                DRData = tAtBal.Select("Fyear='" & dtBalPeriod.Rows(i).Item("Fyear") & "' and Period='" & dtBalPeriod.Rows(i).Item("Period") & "'")

                ' A period whose rows were all dropped as zero ends the loop early, and later
                ' periods keep a count of 0.
                If DRData Is Nothing Then Return AcctBalRecord
                If DRData.Length = 0 Then Return AcctBalRecord
                AcctBalRecord(i) = DRData.Length
            Next
            Return AcctBalRecord
        Catch err As Exception
            WriteErrorLogs(err.ToString())
            AcctBalRecord = Nothing
            Return AcctBalRecord
        End Try
    End Function

    ''' <summary>
    ''' Filters window messages so the window cannot be closed from the system menu, resized by a
    ''' title-bar double-click or dragged with SC_DRAGMOVE; every other message goes to the base
    ''' WndProc.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        '屏蔽系统菜单的关闭命令
        Const WM_SYSCOMMAND As Integer = &H112
        Const SC_CLOSE As Integer = &HF060
        ' Only the system menu's close command is dropped; the Exit button still closes the form
        ' through Close.
        If msg.Msg = WM_SYSCOMMAND AndAlso CInt(msg.WParam) = SC_CLOSE Then
            Exit Sub
        End If
        '屏蔽双击标题栏
        Const WM_NCLBUTTONDBLCLK As Integer = &HA3
        If msg.Msg = WM_NCLBUTTONDBLCLK Then
            Exit Sub
        End If
        '屏蔽拖动标题栏移动窗体
        Const SC_DRAGMOVE As Integer = &HF012
        If msg.Msg = WM_SYSCOMMAND AndAlso CInt(msg.WParam) = SC_DRAGMOVE Then
            Exit Sub
        End If
        MyBase.WndProc(msg)
    End Sub
   
End Class
