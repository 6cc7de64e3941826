' Shows a general ledger in a grid control and feeds the same data to a template printer. A filter
' dialog supplies the period range, account range, currency and levels. RefreshLedger copies the
' matching balance rows into the temporary table balancetemp and duplicates them, so each account
' group ends up with an opening row plus a period-total row and a year-to-date row for every
' period. It then reads them back into tGen and builds the group table dtsn and the position table
' tFind. The grid asks for rows through FillRow, and the printer asks through QueryRecordCounts,
' QueryDate and QueryData; each of these loads its row into the shared g_DataV and picks the row
' kind from the row's position in its group. The currency mode chooses the column layout, and the
' widths, merges, header text and formats must agree for each mode.
Imports System.Threading

''' <summary>
''' Form that hosts the ledger grid GenLdg and the print toolbar NotePrint1; it is built around the
''' filter dialog whose settings drive every load, print and drill-down.
''' </summary>
Public Class frmLdgGen
    Inherits UnPrint.frmCommon
#Region "Windows 窗体设计器生成的代码 "
    ''' <summary>
    ''' Position of the current row inside its account group: 0 is the opening balance, odd values
    ''' are period totals and even values above 0 are year-to-date rows. (lCurrRow - 1) Mod 2 turns
    ''' this into -1, 0 or 1, because VB Mod keeps the sign of the dividend: 0 gives -1, 3 gives 0,
    ''' 4 gives 1.
    ''' </summary>
    Private lCurrRow As Long
    ''' <summary>
    ''' Period label built by RefreshLedger, shown as the printer's MSG1 and printed for the
    ''' PeriodRange key.
    ''' </summary>
    Private strYearPeriod As String
    ''' <summary>
    ''' Currency label (币别： plus the filter's currency text), set by RefreshLedger, shown as MSG2
    ''' and printed for the CyName key.
    ''' </summary>
    Private strCy As String
    ''' <summary>
    ''' Rows of balancetemp after duplication; grid row n shows tGen row n - 3, because rows 1 and 2
    ''' of the grid are headers.
    ''' </summary>
    Private tGen As DataTable
#End Region

#Region "变量定义"
    ''' <summary>
    ''' Currency display mode read from the filter's currency list; compared with glTypeAllCy,
    ''' glTypeBaseCy, glTypeForCy and glTypeAllCyMoreCol to choose the column count, the headers and
    ''' which amounts are shown.
    ''' </summary>
    Private iCyMode As Integer

    '币别数量，固定栏位数、期初、本期、本年多少行
    Private FirstCol As Long = 4, tCyCount As Integer, GenCounts As Integer

    ''' <summary>
    ''' One entry per tGen row, built at the end of RefreshLedger; CurrRow holds the row's position
    ''' inside its group and decides the row kind in the grid and in non-paged printing.
    ''' </summary>
    Private tFind() As Utility.tpFindStruct

    ''' <summary>
    ''' Filter dialog handed to the constructor; its controls and its s-prefixed settings are read
    ''' by loading, printing and drill-down.
    ''' </summary>
    Friend GlFltTemp As UnPrint.FrmGLFilter
    ''' <summary>
    ''' One row per account group (AccountID, DetailNumber, and FRowCount as the number of periods);
    ''' used to count and fetch rows per group in paged printing.
    ''' </summary>
    Private dtsn As DataTable
    ''' <summary>
    ''' mBegDays is the day printed on opening rows and mEndDays the last day of the row's month,
    ''' set before each row is formatted; mPerEntrys keeps the printer's entries-per-page value for
    ''' non-paged printing.
    ''' </summary>
    Private mBegDays As Integer = 1, mEndDays As Integer, mPerEntrys As Integer
    ''' <summary>
    ''' Detail text and detail ID of the row being filled; mDetailID is emptied for the dummy
    ''' detail, so voucher numbers are then requested without a detail.
    ''' </summary>
    Private mStrDetail As String = String.Empty, mDetailID As String = String.Empty
#End Region

#Region "过滤"
    ''' <summary>
    ''' Only stores the filter dialog; nothing is loaded until LdgGenFilter shows it and the user
    ''' confirms.
    ''' </summary>
    Public Sub New(ByVal frmGlFlt As Form)
        MyBase.New()
        InitializeComponent()
        GlFltTemp = frmGlFlt
    End Sub

    ''' <summary>
    ''' Shows the filter dialog and reloads the ledger when the user confirms with OK.
    ''' </summary>
    Private Sub LdgGenFilter()
        ' Loading pumps messages with DoEvents, so a second filter request can arrive while the
        ' worker thread is still running; such a request is ignored until the load ends.
        If thGenLdg IsNot Nothing AndAlso thGenLdg.IsAlive Then Exit Sub
        If GlFltTemp.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        LoadRefreshGenLdg()
        ' Row 3 is the first data row, below the two header rows.
        GenLdg.Sel.Row = 3
    End Sub

    ''' <summary>
    ''' Routes toolbar buttons; the tree and navigation buttons have no action on this form.
    ''' </summary>
    Private Sub NotePrint1_BottonClick(ByVal btn As ButtonValue) Handles NotePrint1.BottonClick
        Try
            Select Case btn
                Case ButtonValue.Filter
                    LdgGenFilter()
                Case ButtonValue.Refresh
                    ' Redraws the grid only; RefreshLedger is not run again, so the data stays as
                    ' last loaded.
                    GenLdg.Face.ForceRefresh()
                Case ButtonValue.Exit
                    Me.Close()
                Case ButtonValue.ShowTree
                Case ButtonValue.First
                Case ButtonValue.Pre
                Case ButtonValue.Next
                Case ButtonValue.Last
            End Select
        Catch ex As Exception
            ' Errors are logged and then reported with a message box; the button press has no
            ' further effect.
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "19001", "工具箱加载错误。", "信息提示")
        End Try
    End Sub

#End Region

#Region "套打"
#Region "套打查询记录数"
    ''' <summary>
    ''' Gives paged printing the number of tGen rows in each dtsn group, matched on the account and
    ''' also on the detail when detail objects are shown. Two groups holding 3 and 5 rows give {3,
    ''' 5}. With no data the result is a single 0. If a group matches no rows, the array is returned
    ''' as filled so far. On an exception the result is Nothing.
    ''' </summary>
    Private Function getGlAcctRecord() As Long()

        Dim mcount(0) As Long, dtrows() As DataRow, i As Integer
        mcount(0) = 0
        Try
            If tGen Is Nothing OrElse dtsn Is Nothing OrElse dtsn.Rows.Count = 0 Then Return mcount

            ' One slot per group, in dtsn order; GetBalanceRecord indexes dtsn the same way.
            ReDim mcount(dtsn.Rows.Count - 1)
            For i = 0 To dtsn.Rows.Count - 1
                If GlFltTemp.schkObj Then
                    dtrows = tGen.Select("AccountID='" & dtsn.Rows(i)("AccountID") & "' and DetailNumber='" & dtsn.Rows(i)("DetailNumber") & "'")
                Else
                    dtrows = tGen.Select("AccountID='" & dtsn.Rows(i)("AccountID") & "'")
                End If
                If dtrows Is Nothing OrElse dtrows.Length = 0 Then Return mcount
                mcount(i) = dtrows.Length
            Next
            Return mcount
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Gives the printer the span of the ledger: from the first day of the first tGen row's period
    ''' to the last day of the last tGen row's period. Period 2 of a leap year ends on day 29
    ''' through DaysInMonth.
    ''' </summary>
    Private Sub NotePrint1_QueryDate(ByRef BeginDate As Date, ByRef EndDate As Date) Handles NotePrint1.QueryDate
        ' With no rows, the dates passed in are left unchanged.
        If GenCounts = 0 Then Exit Sub
        If Not tGen Is Nothing Then
            Dim y As Integer, p As Integer
            ' The year-period-day string is converted to Date implicitly.
            BeginDate = tGen.Rows(0)("FYear") & "-" & tGen.Rows(0)("Period") & "-01"
            y = tGen.Rows(GenCounts - 1)("FYear")
            p = tGen.Rows(GenCounts - 1)("Period")
            EndDate = y & "-" & p & "-" & Date.DaysInMonth(y, p)
        End If
    End Sub

    ''' <summary>
    ''' Paged printing gets one count per account group. Otherwise it gets a single count worked out
    ''' from the row total and the entries per page, and PerEntrys is kept for the carry-line logic
    ''' in QueryData.
    ''' </summary>
    Private Sub NotePrint1_QueryRecordCounts(ByRef rCounts() As Long, ByVal PerEntrys As Integer) Handles NotePrint1.QueryRecordCounts
        If GlFltTemp.schkPrintByPage Then
            rCounts = getGlAcctRecord()
        Else
            ReDim rCounts(0)
            rCounts(0) = PubModel.getPrevNextEntrys(GenCounts, PerEntrys)
            mPerEntrys = PerEntrys
        End If
    End Sub

    ''' <summary>
    ''' Loads g_DataV from the EntryNo-th row (zero-based) of the RecordNo-th dtsn group; used by
    ''' paged printing, where QueryData passes nRecordNo - 1. The group's account and detail are
    ''' written to g_DataV first because the Select filter is built from them. An EntryNo past the
    ''' group's last row raises an exception that is only logged, and g_DataV keeps what had already
    ''' been written.
    ''' </summary>
    Private Sub GetBalanceRecord(ByRef EntryNo As Integer, ByRef RecordNo As Integer)
        Dim dtrows() As DataRow, dtrow As DataRow
        Try
            If EntryNo < 0 Then Exit Sub
            If tGen Is Nothing OrElse dtsn Is Nothing OrElse tGen.Rows.Count = 0 Then Exit Sub
            g_DataV.mAcctID = VIsDBNulls(dtsn.Rows(RecordNo)("AccountID"), 0)
            g_DataV.mDetailID = VIsDBNulls(dtsn.Rows(RecordNo)("DetailNumber"), 0)
            If GlFltTemp.schkObj Then
                dtrows = tGen.Select("AccountID='" & g_DataV.mAcctID & "' and DetailNumber='" & g_DataV.mDetailID & "'")
            Else
                dtrows = tGen.Select("AccountID='" & g_DataV.mAcctID & "'")
            End If
            If dtrows Is Nothing OrElse dtrows.Length = 0 Then Exit Sub
            dtrow = dtrows(EntryNo)
            g_DataV.mYear = VIsDBNulls(dtrow("FYear"), 1)
            g_DataV.mPeriod = VIsDBNulls(dtrow("Period"), 1)
            ' The account name comes from a lookup on the account ID; the full name comes from the
            ' row itself.
            g_DataV.mAcctName = getAcctIDName(g_DataV.mAcctID, "")
            g_DataV.mFullName = VIsDBNulls(dtrow("FullName"), 0)
            g_DataV.mDetailID = VIsDBNulls(dtrow("DetailNumber"), 0)

            g_DataV.mBegBal = VIsDBNulls(dtrow("BeginBalance"), 1)
            g_DataV.mEndBal = VIsDBNulls(dtrow("EndBalance"), 1)
            g_DataV.mCyID = VIsDBNulls(dtrow("CurrencyID"), 0)

            g_DataV.mDebit = VIsDBNulls(dtrow("Debit"), 1)
            g_DataV.mCredit = VIsDBNulls(dtrow("Credit"), 1)

            g_DataV.mYTDDebitBal = VIsDBNulls(dtrow("YTDDebit"), 1)
            g_DataV.mYTDCreditBal = VIsDBNulls(dtrow("YTDCredit"), 1)

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the amount fields of a page carry line (过次页 or 承前页) from the row already held in
    ''' g_DataV. It uses the lCurrRow of that earlier row to choose opening, period-total or
    ''' year-to-date values.
    ''' </summary>
    Private Sub getPrevNextQueryData(ByRef mszKey As String, ByRef mszText As String)
        ' Account fields are blanked on carry lines.
        If mszKey = "Acct" Or mszKey = "AcctName" Or mszKey = "AcctNumber" Then mszText = ""

        Select Case (lCurrRow - 1) Mod 2

            Case -1  '期初余额
                Select Case mszKey
                    Case Is = "Balance"
                        mszText = Nes(g_DataV.mBegBal)
                        ' In foreign-currency mode, Balance, Debit and Credit show the
                        ' base-currency globals, while the keys ending in For show the row's own
                        ' amounts.
                        If iCyMode = glTypeForCy Then mszText = Nes(g_BegBalB)
                    Case "BalanceFor"
                        mszText = Nes(g_DataV.mBegBal)
                    Case "DC"
                        mszText = getstrBalanceFDC(g_DataV.mBegBal)
                    Case "Debit", "Credit", "DebitFor", "CreditFor"
                        ' An opening line has no movement, so every debit and credit key prints 0.
                        mszText = 0
                End Select

            Case 0 '本期合计
                Select Case mszKey
                    Case Is = "Balance"
                        mszText = Nes(g_DataV.mEndBal)
                        If iCyMode = glTypeForCy Then mszText = Nes(g_EndBalB)
                    Case "BalanceFor"
                        mszText = Nes(g_DataV.mEndBal)
                    Case "DC"
                        mszText = getstrBalanceFDC(g_DataV.mEndBal)
                    Case "Debit"
                        mszText = Nes(g_DataV.mDebit)
                        If iCyMode = glTypeForCy Then mszText = g_DeBalB
                    Case "DebitFor"
                        mszText = Nes(g_DataV.mDebit)
                    Case "Credit"
                        mszText = Nes(g_DataV.mCredit)
                        If iCyMode = glTypeForCy Then mszText = g_CrBalB
                    Case "CreditFor"
                        mszText = Nes(g_DataV.mCredit)
                End Select

            Case 1  '本年累计
                Select Case mszKey
                    Case Is = "Balance"
                        mszText = Nes(g_DataV.mEndBal)
                        If iCyMode = glTypeForCy Then mszText = Nes(g_EndBalB)

                    Case "BalanceFor"
                        mszText = Nes(g_DataV.mEndBal)

                    Case "DC"
                        mszText = getstrBalanceFDC(g_DataV.mEndBal)

                    Case "Debit"
                        mszText = Nes(g_DataV.mYTDDebitBal)
                        If iCyMode = glTypeForCy Then mszText = g_YtdDeBalB

                    Case "DebitFor"
                        mszText = Nes(g_DataV.mYTDDebitBal)

                    Case "Credit"
                        mszText = Nes(g_DataV.mYTDCreditBal)
                        If iCyMode = glTypeForCy Then mszText = g_YtdCrBalB

                    Case "CreditFor"
                        mszText = Nes(g_DataV.mYTDCreditBal)
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Print callback, called once per field key for each entry. Header keys are answered first
    ''' from whatever g_DataV already holds. The entry is then located, either inside an account
    ''' group (paged) or in the whole tGen list (non-paged), loaded into g_DataV, and the key is
    ''' answered according to the row kind. nEntryNo is 1-based, so mnCount is the zero-based index.
    ''' </summary>
    Private Sub NotePrint1_QueryData(ByVal szKey As String, ByVal nRecordNo As Long, ByVal nEntryNo As Long, ByRef szText As String, ByVal nRcdNo As Integer) Handles NotePrint1.QueryData
        Dim mnCount As Long, PageNo As Integer
        Dim d As String, aryS() As String

        Try

            Select Case szKey
                Case "Year"
                    szText = g_DataV.mYear
                Case "CyName"
                    szText = LabelValue(strCy)
                Case "CyCode"
                    szText = g_DataV.mCyID
                Case "PeriodRange"
                    szText = LabelValue(strYearPeriod)
                Case "AcctNumber"
                    If GlFltTemp.schkObj Then
                        ' Rows with a real detail print account and detail joined by a hyphen;
                        ' rows with an empty or dummy detail print the account alone.
                        If g_DataV.mDetailID <> idsEmpty And g_DataV.mDetailID <> idsDummy Then
                            szText = g_DataV.mAcctID & "-" & g_DataV.mDetailID
                        Else
                            szText = g_DataV.mAcctID
                        End If
                    Else
                        szText = g_DataV.mAcctID
                    End If
                Case "Acct"
                    If GlFltTemp.schkObj Then
                        If g_DataV.mDetailID <> idsEmpty And g_DataV.mDetailID <> idsDummy Then
                            szText = StrmAcctFullName() & " (" & Trim(getmDetailNumber("")) & ")"
                        Else
                            szText = StrmAcctFullName()
                        End If
                    Else
                        szText = StrmAcctFullName()
                    End If
                Case "AcctName"
                    If GlFltTemp.schkObj Then
                        If g_DataV.mDetailID <> idsEmpty And g_DataV.mDetailID <> idsDummy Then
                            szText = getmDetailNumber("")
                        Else
                            szText = g_DataV.mFullName
                        End If
                    Else
                        szText = g_DataV.mFullName
                    End If
            End Select

            mnCount = nEntryNo - 1

            If mnCount < 0 Then Exit Sub
            ' Paged mode: nRecordNo is the 1-based group number and mnCount the index inside that
            ' group.
            If GlFltTemp.schkPrintByPage Then
                GetBalanceRecord(mnCount, nRecordNo - 1)
            Else
                ' Non-paged mode with carry lines: each page holds mPerEntrys entries, and nRcdNo
                ' is the page count supplied by the printer.
                If CheckedPrevNext AndAlso (nEntryNo >= mPerEntrys And GenCounts > mPerEntrys) Then
                    If nRcdNo = 0 Then Exit Sub

                    For PageNo = 1 To nRcdNo - 1
                        ' With mPerEntrys = 10 and PageNo = 1, mnCount 9 is the last line of page
                        ' 1 (过次页) and mnCount 10 the first line of page 2 (承前页). These lines reuse
                        ' the data row loaded before them and leave before another row is loaded.
                        If mnCount = mPerEntrys * PageNo - 1 Or mnCount = mPerEntrys * PageNo Then
                            If szKey = "Exp" Or szKey = "VchNo" Then
                                szText = IIf(mnCount = mPerEntrys * PageNo - 1, "   过次页", "   承前页")
                            End If
                            getPrevNextQueryData(szKey, szText)
                            Exit Sub
                        End If
                    Next
                    ' Past the carry lines, getCounts maps the printed entry number to a tGen
                    ' index.
                    mnCount = getCounts(nEntryNo, mPerEntrys, nRcdNo)
                End If
                ' An index beyond tGen ends the call, and data keys keep the szText passed in.
                If Not GetDataRecordValue(mnCount) Then Exit Sub
            End If

            If GlFltTemp.schkPrintByPage Then
                ' In paged mode the index inside a group is already the group position, because
                ' each group starts with its opening row.
                lCurrRow = mnCount
            Else
                lCurrRow = tFind(mnCount).CurrRow
            End If
            ' This must follow the load, because the month length depends on the loaded year and
            ' period.
            mEndDays = Date.DaysInMonth(g_DataV.mYear, g_DataV.mPeriod)
            d = String.Empty
            ' -1 is the opening line, 0 the period total, 1 the year-to-date line; see lCurrRow.
            Select Case (lCurrRow - 1) Mod 2
                Case -1  '期初余额
                    Select Case szKey
                        Case Is = "Year"
                            szText = g_DataV.mYear
                        Case "Month", "Period"
                            szText = g_DataV.mPeriod
                        Case "Day"
                            szText = mBegDays
                        Case "Exp"
                            szText = "   期 初 余 额"
                        Case "VchNo"
                            szText = ""
                        Case "Balance"
                            szText = Nes(g_DataV.mBegBal)
                            If iCyMode = glTypeForCy Then szText = Nes(g_BegBalB)
                        Case "BalanceFor"
                            szText = Nes(g_DataV.mBegBal)
                        Case "DC"
                            szText = getstrBalanceFDC(g_DataV.mBegBal)
                        Case "Debit", "Credit", "DebitFor", "CreditFor"
                            szText = 0
                        Case "GenAcctName"
                            szText = g_DataV.mFullName
                            ' For accounts below level 1, the general account name is the part of
                            ' the full name before the first underscore; A_B gives A.
                            If getAcctLevenl(g_DataV.mAcctID) > 1 Then
                                aryS = g_DataV.mFullName.Split("_"c)
                                szText = aryS(0).ToString()
                            End If
                        Case "SubAcctName"
                            ' The detail text is added in brackets after the account name only
                            ' when it is not empty.
                            d = getmDetailNumber("")
                            If d <> "" Then
                                d = " (" & Trim(d) & ")"
                            End If
                            szText = g_DataV.mAcctName & d
                        Case "AcctNumber"
                            If GlFltTemp.schkObj Then
                                If g_DataV.mDetailID <> idsEmpty And g_DataV.mDetailID <> idsDummy Then
                                    szText = g_DataV.mAcctID & "-" & g_DataV.mDetailID
                                Else
                                    szText = g_DataV.mAcctID
                                End If
                            Else
                                szText = g_DataV.mAcctID
                            End If
                        Case "Acct"
                            If GlFltTemp.schkObj Then
                                If g_DataV.mDetailID <> idsEmpty And g_DataV.mDetailID <> idsDummy Then
                                    szText = StrmAcctFullName() & " (" & Trim(getmDetailNumber("")) & ")"
                                Else
                                    szText = StrmAcctFullName()
                                End If
                            Else
                                szText = StrmAcctFullName()
                            End If
                        Case "AcctName"
                            If GlFltTemp.schkObj Then
                                If g_DataV.mDetailID <> idsEmpty And g_DataV.mDetailID <> idsDummy Then
                                    szText = getmDetailNumber("")
                                Else
                                    szText = g_DataV.mFullName
                                End If
                            Else
                                szText = g_DataV.mFullName
                            End If
                    End Select

                Case 0 '本期合计
                    Select Case szKey
                        Case Is = "Year"
                            szText = g_DataV.mYear
                        Case "Month", "Period"
                            szText = g_DataV.mPeriod
                        Case "Day"
                            szText = mEndDays
                        Case "Exp"
                            szText = "   本 期 合 计"
                        Case "VchNo"
                            ' The voucher cell of a period-total line takes GetVchGroupNum's text
                            ' for this period, account, currency and detail.
                            szText = GetVchGroupNum(g_DataV.mPeriod, g_DataV.mAcctID, g_DataV.mCyID, mDetailID)
                        Case "Balance"
                            szText = Nes(g_DataV.mEndBal)
                            If iCyMode = glTypeForCy Then szText = Nes(g_EndBalB)
                        Case "BalanceFor"
                            szText = Nes(g_DataV.mEndBal)
                        Case "DC"
                            szText = getstrBalanceFDC(g_DataV.mEndBal)
                        Case "Debit"
                            szText = g_DataV.mDebit
                            If iCyMode = glTypeForCy Then szText = g_DeBalB
                        Case "DebitFor"
                            szText = g_DataV.mDebit
                        Case "Credit"
                            szText = g_DataV.mCredit
                            If iCyMode = glTypeForCy Then szText = g_CrBalB
                        Case "CreditFor"
                            szText = g_DataV.mCredit
                        ' Account fields appear only on the opening line of each group.
                        Case "Acct", "AcctName", "AcctNumber"
                            szText = ""
                    End Select

                Case 1 '本年累计
                    Select Case szKey
                        Case Is = "Year"
                            szText = g_DataV.mYear
                        Case "Month", "Period"
                            szText = g_DataV.mPeriod
                        Case "Day"
                            szText = mEndDays
                        Case "Exp"
                            szText = "   本 年 累 计"
                        Case "VchNo"
                            szText = ""
                        Case "Balance"
                            szText = Nes(g_DataV.mEndBal)
                            If iCyMode = glTypeForCy Then szText = Nes(g_EndBalB)
                        Case "BalanceFor"
                            szText = Nes(g_DataV.mEndBal)
                        Case "DC"
                            szText = getstrBalanceFDC(g_DataV.mEndBal)
                        Case "Debit"
                            szText = g_DataV.mYTDDebitBal
                            If iCyMode = glTypeForCy Then szText = g_YtdDeBalB
                        Case "DebitFor"
                            szText = g_DataV.mYTDDebitBal
                        Case "Credit"
                            szText = g_DataV.mYTDCreditBal
                            If iCyMode = glTypeForCy Then szText = g_YtdCrBalB
                        Case "CreditFor"
                            szText = g_DataV.mYTDCreditBal
                        Case "Acct", "AcctName", "AcctNumber"
                            szText = ""
                    End Select
            End Select

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "19009", "套打请求数据出错。", "")
        End Try
    End Sub

#End Region
#End Region

#Region " 界面、表格示加载 "
    ''' <summary>
    ''' Full reload in a fixed order. The mode comes first because widths, merges and formats depend
    ''' on it. Widths and merges are set before the data is loaded, and formats after it. The font
    ''' is applied only when rows exist.
    ''' </summary>
    Public Sub LoadRefreshGenLdg()
        iCyMode = GetCyTypeFromList(GlFltTemp.cbCury)
        GenCounts = 0
        ' Only the two header rows remain until the load sets the final row count.
        GenLdg.Face.Rows = 2
        InitLdgColWidth()
        SetLdgColMerged() '设置列的融合。
        TheadRefreshLedger()       '刷新总账内容
        SetLdgFormat()
        If GenCounts = 0 Then Exit Sub
        ' An empty ledger keeps its current font.
        GenLdg.Font = getLedgerFont("GenLDg")
    End Sub

    ''' <summary>
    ''' Runs RefreshLedger on a worker thread while the UI thread keeps pumping messages, showing a
    ''' status text and polling every 50 ms until the thread stops. The toolbar and the grid stay
    ''' disabled until then.
    ''' </summary>
    Private Sub TheadRefreshLedger()
        Try

            Me.NotePrint1.Enabled = False
            GenLdg.Enabled = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' RefreshLedger reads filter controls and sets NotePrint1 and grid properties from the
            ' worker thread, which works only with this check turned off.
            System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
            thGenLdg = New Thread(AddressOf Me.RefreshLedger)
            thGenLdg.Start()
            Do While (thGenLdg.ThreadState <> System.Threading.ThreadState.Stopped)
                SetMsgString("正在生成总账,请稍候...")
                Application.DoEvents()
                Thread.Sleep(50)
            Loop
            ' Two header rows plus one row per tGen entry, set once the worker has ended and
            ' GenCounts is final.
            GenLdg.Face.Rows = GenCounts + 2
            Me.Cursor = System.Windows.Forms.Cursors.Default
            SetMsgString("")
            NotePrint1.Enabled = True
            GenLdg.Enabled = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Records the currency count for the multi-column layout, sets up the print toolbar as the
    ''' general ledger, and joins the main form's shared menu click event.
    ''' </summary>
    Private Sub frmldgGen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dt As DataTable
        Try
            dt = getdtCy()
            If Not dt Is Nothing Then
                ' tCyCount sets how many columns each currency run takes in multi-column mode.
                tCyCount = dt.Rows.Count
                dt = Nothing
            End If

            With NotePrint1
                .ShowDirection = False
                .ShowTreeBtn = False
                .NoteType = eNoteType.GenLdg ''定义为总账模块。
                .NoteName = "总分类账"
            End With
            CheckedToolBar = False  '设置工具箱默认为不选中
            ' The handler is removed again in frmldgGen_Closed.
            AddHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "19002", "总分类账加载失败。", "")
        End Try
    End Sub

    Private Sub MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' All open child forms share this menu event, so only the active form reacts.
        If Not gMainform.ISActiveChild(Me) Then Exit Sub
        Dim mnu As UMenuItem = CType(sender, UMenuItem)
        Try
            Select Case mnu.Name
                Case "NotePrintSet" '套打设置
                    NotePrint1.ButtonClick(NotePrint.MenuValue.PrintSet)
                Case "Design" '套打设计
                    NotePrint1.ButtonClick(NotePrint.MenuValue.Design)
                Case "NotePrintSetup" '套打
                    NotePrint1.ButtonClick(NotePrint.MenuValue.Print)
                Case "NotePrintView" '套打预览
                    NotePrint1.ButtonClick(NotePrint.MenuValue.PrintView)

                Case "Filter" '过滤
                    LdgGenFilter()
                Case "Refresh" '刷新
                    GenLdg.Face.ForceRefresh()
                Case "VSubLdg" '查看明细账。
                    ' Drill-down from the menu reuses the double-click handler for the selected
                    ' row.
                    genldg_DblClick(sender, e)
                Case "LedgerFont" '账页格式
                    ' The font dialog is skipped while the ledger is empty.
                    If GenCounts = 0 Then Exit Sub
                    GenLdg.Font = SetLedgerFont("GenLDg")
                Case "ResetColWidth" '恢复列宽
                    InitLdgColWidth()
                Case "ToolBars" '工具箱
                    ShowToolBars(NotePrint1)
                Case "ExportExcel" '导出EXCEL
                    ' Exports tGen together with the tFind positions and the current mode.
                    SaveToExcel(tGen, FTypes.Gen, tFind, iCyMode, "", "")
            End Select
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "19003", "菜单处理出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Copies tGen row j into the shared g_DataV. It returns False for a negative j, an empty
    ''' ledger, an index at or past GenCounts, or an exception. Otherwise it returns True, including
    ''' when tGen is Nothing, in which case g_DataV is left unchanged.
    ''' </summary>
    Private Function GetDataRecordValue(ByRef j As Integer) As Boolean
        Dim dtrow As DataRow
        Try
            If j < 0 Then Exit Function
            If GenCounts = 0 Then Exit Function
            If j >= GenCounts Then Return False
            If Not tGen Is Nothing Then
                dtrow = tGen.Rows.Item(j)
                g_DataV.mYear = VIsDBNulls(dtrow("FYear"), 1)
                g_DataV.mPeriod = VIsDBNulls(dtrow("Period"), 1)
                g_DataV.mAcctID = Trim(VIsDBNulls(dtrow("AccountID"), 0))
                g_DataV.mAcctName = getAcctIDName(g_DataV.mAcctID, "")  '要转换为科目名称。
                g_DataV.mFullName = Trim(VIsDBNulls(dtrow("FullName"), 0))
                g_DataV.mDetailID = Trim(VIsDBNulls(dtrow("DetailNumber"), 0))
                g_DataV.mBegBal = VIsDBNulls(dtrow("BeginBalance"), 1)
                g_DataV.mEndBal = VIsDBNulls(dtrow("EndBalance"), 1)
                g_DataV.mCyID = VIsDBNulls(dtrow("CurrencyID"), 0)
                g_DataV.mDebit = VIsDBNulls(dtrow("Debit"), 1)
                g_DataV.mCredit = VIsDBNulls(dtrow("Credit"), 1)
                g_DataV.mYTDDebitBal = VIsDBNulls(dtrow("YTDDebit"), 1)
                g_DataV.mYTDCreditBal = VIsDBNulls(dtrow("YTDCredit"), 1)
                dtrow = Nothing
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Builds the text of one data row for the grid. lRow is the grid row, so lRow - 3 indexes both
    ''' tFind and tGen. The row kind comes from CurrRow, cells are joined with Z_, and total rows
    ''' get the SetDCLdgColor background. In multi-column mode no text is built.
    ''' </summary>
    Private Sub LoadGenLdgFillRow(ByRef lRow As Integer, ByRef strRowData As String, ByRef clrBack As UInteger)
        If lRow > GenCounts + 2 Then Exit Sub
        ' lCurrRow is taken from tFind before the record is read, so the branch below matches this
        ' row.
        lCurrRow = tFind(lRow - 3).CurrRow
        If Not GetDataRecordValue(lRow - 3) Then Exit Sub
        mEndDays = Date.DaysInMonth(g_DataV.mYear, g_DataV.mPeriod)

        ' The detail text is read after the load, so it belongs to the new g_DataV.
        mStrDetail = getmDetailNumber("")
        If g_DataV.mDetailID = idsDummy Then
            mDetailID = ""
        Else
            mDetailID = g_DataV.mDetailID
        End If

        If iCyMode <> glTypeAllCyMoreCol Then
            If iCyMode = glTypeAllCy Or iCyMode = glTypeBaseCy Then
                Select Case (lCurrRow - 1) Mod 2
                    Case -1      '期初余额
                        ' With detail objects shown, a detail row prints an empty code cell and
                        ' the detail text in place of the account code and name.
                        If GlFltTemp.schkObj Then
                            If g_DataV.mDetailID <> idsDummy And g_DataV.mDetailID <> idsEmpty Then
                                strRowData = idsEmpty & Z_ & mStrDetail & Z_
                            Else
                                strRowData = g_DataV.mAcctID & Z_ & g_DataV.mFullName & Z_
                            End If
                        Else
                            strRowData = g_DataV.mAcctID & Z_ & g_DataV.mFullName & Z_
                        End If
                        ' Opening line: year, period, the day mBegDays, and an empty voucher cell.
                        strRowData = strRowData & g_DataV.mYear & Z_ & g_DataV.mPeriod & Z_ & mBegDays & Z_ & Z_
                        strRowData &= "   期 初 余 额" & Z_ & Z_ & Z_
                        strRowData &= getstrBalanceFDC(g_DataV.mBegBal) & Z_
                        ' With schkShowBal0 set, a zero balance is printed formatted; otherwise
                        ' VIsZero decides the cell text.
                        If GlFltTemp.schkShowBal0 Then
                            strRowData &= gFormat(Nes(g_DataV.mBegBal)) & Z_
                        Else
                            strRowData &= VIsZero(Nes(g_DataV.mBegBal), 0)
                        End If

                    Case 0 '本期合计
                        strRowData = Z_ & Z_

                        strRowData = strRowData & g_DataV.mYear & Z_ & g_DataV.mPeriod & Z_ & mEndDays & Z_
                        strRowData &= GetVchGroupNum(g_DataV.mPeriod, g_DataV.mAcctID, g_DataV.mCyID, mDetailID) & Z_
                        strRowData &= "   本 期 合 计" & Z_
                        strRowData &= VIsZero(g_DataV.mDebit, 0)
                        strRowData &= VIsZero(g_DataV.mCredit, 0)
                        strRowData &= getstrBalanceFDC(g_DataV.mEndBal) & Z_
                        If GlFltTemp.schkShowBal0 Then
                            strRowData &= gFormat(Nes(g_DataV.mEndBal)) & Z_
                        Else
                            strRowData &= VIsZero(Nes(g_DataV.mEndBal), 0)
                        End If
                        clrBack = SetDCLdgColor

                    Case 1 '本年累计
                        strRowData = Z_ & Z_

                        strRowData = strRowData & g_DataV.mYear & Z_ & g_DataV.mPeriod & Z_ & mEndDays & Z_ & Z_
                        strRowData &= "   本 年 累 计" & Z_
                        strRowData &= VIsZero(g_DataV.mYTDDebitBal, 0)
                        strRowData &= VIsZero(g_DataV.mYTDCreditBal, 0)
                        strRowData &= getstrBalanceFDC(g_DataV.mEndBal) & Z_
                        If GlFltTemp.schkShowBal0 Then
                            strRowData &= gFormat(Nes(g_DataV.mEndBal)) & Z_
                        Else
                            strRowData &= VIsZero(Nes(g_DataV.mEndBal), 0)
                        End If
                        clrBack = SetDCLdgColor
                        ' The year-to-date line closes a period, so its base line is drawn;
                        ' FillRow hides the base line on every other data row.
                        GenLdg.Row(lRow).HideBaseLine = False
                End Select

            ElseIf iCyMode = glTypeForCy Then
                ' Called before the base-currency values g_BegBalB, g_DeBalB, g_CrBalB,
                ' g_YtdDeBalB, g_YtdCrBalB and g_EndBalB are read for this row.
                Call GetAcctBalance(g_DataV.mYear, g_DataV.mPeriod, g_DataV.mAcctID, g_DataV.mCyID, "")
                Select Case (lCurrRow - 1) Mod 2
                    Case -1  '期初余额
                        If GlFltTemp.schkObj Then
                            If g_DataV.mDetailID <> idsDummy And g_DataV.mDetailID <> idsEmpty Then
                                strRowData = idsEmpty & Z_ & mStrDetail & Z_
                            Else
                                strRowData = g_DataV.mAcctID & Z_ & g_DataV.mFullName & Z_
                            End If
                        Else
                            strRowData = g_DataV.mAcctID & Z_ & g_DataV.mFullName & Z_
                        End If
                        strRowData = strRowData & g_DataV.mYear & Z_ & g_DataV.mPeriod & Z_ & mBegDays & Z_ & Z_
                        ' Foreign mode has two cells per amount (original, then base), hence the
                        ' extra empty cells on the opening line.
                        strRowData &= "   期 初 余 额" & Z_ & Z_ & Z_ & Z_ & Z_
                        strRowData &= getstrBalanceFDC(g_DataV.mBegBal) & Z_
                        If GlFltTemp.schkShowBal0 Then
                            strRowData &= gFormat(Nes(g_DataV.mBegBal)) & Z_
                            strRowData &= gFormat(Nes(g_BegBalB)) & Z_
                        Else
                            strRowData &= VIsZero(Nes(g_DataV.mBegBal), 0)
                            strRowData &= VIsZero(Nes(g_BegBalB), 0)
                        End If

                    Case 1 '本年累计
                        strRowData = Z_ & Z_

                        strRowData = strRowData & g_DataV.mYear & Z_ & g_DataV.mPeriod & Z_ & mEndDays & Z_ & Z_
                        strRowData &= "   本 年 累 计" & Z_
                        strRowData &= VIsZero(g_DataV.mYTDDebitBal, 0)
                        strRowData &= VIsZero(g_YtdDeBalB, 0)
                        strRowData &= VIsZero(g_DataV.mYTDCreditBal, 0)
                        strRowData &= VIsZero(g_YtdCrBalB, 0)
                        strRowData &= getstrBalanceFDC(g_DataV.mEndBal) & Z_
                        If GlFltTemp.schkShowBal0 Then
                            strRowData &= gFormat(Nes(g_DataV.mEndBal)) & Z_
                            strRowData &= gFormat(Nes(g_EndBalB)) & Z_
                        Else
                            strRowData &= VIsZero(Nes(g_DataV.mEndBal), 0)
                            strRowData &= VIsZero(Nes(g_EndBalB), 0)
                        End If
                        clrBack = SetDCLdgColor
                        GenLdg.Row(lRow).HideBaseLine = False

                    Case 0 '本期合计
                        strRowData = Z_ & Z_

                        strRowData = strRowData & g_DataV.mYear & Z_ & g_DataV.mPeriod & Z_ & mEndDays & Z_
                        strRowData &= GetVchGroupNum(g_DataV.mPeriod, g_DataV.mAcctID, g_DataV.mCyID, mDetailID) & Z_
                        strRowData &= "   本 期 合 计" & Z_
                        strRowData &= VIsZero(g_DataV.mDebit, 0)
                        strRowData &= VIsZero(g_DeBalB, 0)
                        strRowData &= VIsZero(g_DataV.mCredit, 0)
                        strRowData &= VIsZero(g_CrBalB, 0)
                        strRowData &= getstrBalanceFDC(g_DataV.mEndBal) & Z_
                        If GlFltTemp.schkShowBal0 Then
                            strRowData &= gFormat(Nes(g_DataV.mEndBal)) & Z_
                            strRowData &= gFormat(Nes(g_EndBalB)) & Z_
                        Else
                            strRowData &= VIsZero(Nes(g_DataV.mEndBal), 0)
                            strRowData &= VIsZero(Nes(g_EndBalB), 0)
                        End If
                        clrBack = SetDCLdgColor
                End Select
            End If  'iCyMode = glTypeForCy
        End If 'iCyMode <> glTypeAllCyMoreCol
    End Sub

    ''' <summary>
    ''' Merges the two header rows. Single-level columns are merged vertically: code to credit in
    ''' the base modes, code to summary in foreign mode. Group headers on row 1 span their
    ''' sub-columns. With iCols = 9, balance covers columns 10-11 (direction and amount). With 7,
    ''' debit covers 8-9, credit 10-11 and balance 12-14. Multi-column mode leaves iCols at 0, so
    ''' nothing is merged.
    ''' </summary>
    Private Sub SetLdgColMerged()
        Dim iCols As Integer, i As Integer
        Try
            GenLdg.Face.FixedRows = 2
            ' Earlier merges are cleared because the mode may have changed since the last load.
            GenLdg.Merge.UnMergeAll()
            If iCyMode = glTypeAllCy Or iCyMode = glTypeBaseCy Then
                iCols = 9
            ElseIf iCyMode = glTypeForCy Then
                iCols = 7
            End If
            '融合第一行
            For i = 1 To iCols
                GenLdg.Merge.MergeCell(1, i, 2, i)
            Next

            If iCyMode = glTypeAllCy Or iCyMode = glTypeBaseCy Then
                GenLdg.Merge.MergeCell(1, iCols + 1, 1, iCols + 2)
            ElseIf iCyMode = glTypeForCy Then
                GenLdg.Merge.MergeCell(1, iCols + 1, 1, iCols + 2)
                GenLdg.Merge.MergeCell(1, iCols + 3, 1, iCols + 4)
                GenLdg.Merge.MergeCell(1, iCols + 5, 1, iCols + 7)
            End If

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "19011", "总分类账表头融合出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Grid row request: row 1 gets the group headers, row 2 the sub-headers, and every later row
    ''' is a data row filled by LoadGenLdgFillRow. Header cells are separated by | and must line up
    ''' with the columns set in InitLdgColWidth and merged in SetLdgColMerged.
    ''' </summary>
    Private Sub genldg_FilelRow(ByVal sender As System.Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FillRowEvent) Handles GenLdg.FillRow
        Dim n As Long, strCyHead As String
        Try
            If e.lRow = 1 Then
                ' Multi-column mode has no group header text.
                If iCyMode = glTypeAllCyMoreCol Then Exit Sub
                If iCyMode = glTypeAllCy Or iCyMode = glTypeBaseCy Then
                    e.strRowData = "科目代码|科目名称|年|月|日|凭证字号|摘要|借方|贷方|余额||"
                ElseIf iCyMode = glTypeForCy Then
                    e.strRowData = "科目代码|科目名称|年|月|日|凭证字号|摘要|借方||贷方||余额|||"
                End If
            ElseIf e.lRow = 2 Then
                strCyHead = String.Empty
                If iCyMode = glTypeAllCyMoreCol Then
                    e.strRowData = "||||"
                    ' The loop stops at tCyCount - 2, skipping the last list item; the base
                    ' currency is appended in its place.
                    For n = 0 To tCyCount - 2
                        strCyHead = strCyHead & GlFltTemp.cbCury.Items(n) & "|"
                    Next n
                    strCyHead = strCyHead & "本位币|"
                    ' Row 2 in multi-column mode has four blank fixed cells, then a run of
                    ' currency names: every list item but the last, followed by the base currency.
                    ' The run is repeated three times, with two blank cells before the third run.
                    ' It must line up with the column offsets used in InitLdgColWidth and
                    ' SetLdgFormat.
                    e.strRowData = e.strRowData & strCyHead & strCyHead & "||" & strCyHead
                ElseIf iCyMode = glTypeAllCy Or iCyMode = glTypeBaseCy Then
                    e.strRowData = "|||||||||方向|"
                ElseIf iCyMode = glTypeForCy Then
                    e.strRowData = "|||||||原币|本位币|原币|本位币|方向|原币|本位币|"
                End If

            Else
                '设置表格属性
                GenLdg.Row(e.lRow).HideBaseLine = True
                ' The row's base line has just been hidden; LoadGenLdgFillRow shows it again on
                ' year-to-date rows.
                LoadGenLdgFillRow(e.lRow, e.strRowData, e.clrBack)
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "19004", "读取总账数据出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Sets alignment and number formats. Columns 3-7 are centred, amount columns get idsCurFmt and
    ''' right alignment, and direction columns are centred. In multi-column mode the three currency
    ''' runs start at FirstCol + 1, FirstCol + tCyCount + 1 and FirstCol + 2 * tCyCount + 3, the
    ''' same offsets used in InitLdgColWidth.
    ''' </summary>
    Private Sub SetLdgFormat()
        Dim n As Integer
        Try
            With GenLdg
                .Face.PrefixHeight = 0
                .Face.Switch(LEDGER50Lib.E_LDG_LdgFlag.LDG_Flag_fullMergeVertical) = True '设置打开单元格横向的融合。
                .Face.Switch(LEDGER50Lib.E_LDG_LdgFlag.LDG_Flag_AllowUserSetSize) = False  '设置不能手工修改行、列的大小。
                .Face.Switch(LEDGER50Lib.E_LDG_LdgFlag.LDG_Flag_fullMergeVertical) = True
                .Col(3).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignCenter
                .Col(4).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignCenter
                .Col(5).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignCenter
                .Col(6).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignCenter
                .Col(7).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignCenter

                If iCyMode = glTypeAllCyMoreCol Then
                    For n = 0 To tCyCount - 1
                        .Col(1 + FirstCol + n).Format = idsCurFmt
                        .Col(1 + FirstCol + n).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignRight
                        .Col(1 + FirstCol + tCyCount + n).Format = idsCurFmt
                        .Col(1 + FirstCol + tCyCount + n).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignRight
                        .Col(1 + FirstCol + 2 * tCyCount + 2 + n).Format = idsCurFmt
                        .Col(1 + FirstCol + 2 * tCyCount + 2 + n).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignRight
                    Next n
                ElseIf iCyMode = glTypeAllCy Or iCyMode = glTypeBaseCy Then
                    .Col(8).Format = idsCurFmt
                    .Col(8).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignRight
                    .Col(9).Format = idsCurFmt
                    .Col(9).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignRight
                    .Col(10).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignCenter
                    .Col(11).Format = idsCurFmt
                    .Col(11).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignRight

                ElseIf iCyMode = glTypeForCy Then
                    .Col(8).Format = idsCurFmt
                    .Col(8).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignRight
                    .Col(9).Format = idsCurFmt
                    .Col(9).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignRight
                    .Col(10).Format = idsCurFmt
                    .Col(10).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignRight
                    .Col(11).Format = idsCurFmt
                    .Col(11).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignRight
                    .Col(12).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignCenter
                    .Col(13).Format = idsCurFmt
                    .Col(13).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignRight
                    .Col(14).Format = idsCurFmt
                    .Col(14).Align = LEDGER50Lib.E_LDG_Align.LDG_AlignRight
                End If
                .Face.ForceRefresh()
            End With
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "19005", "设置总账格式出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Sets the column count and the widths for the mode, each width a multiple of the font size so
    ''' the layout scales with the font. Multi-column mode with tCyCount = 3 and FirstCol = 4 gives
    ''' 4 + 9 + 2 = 15 columns: fixed columns 1-4, currency runs in 5-7 and 8-10, columns 11-12
    ''' without a set width, and the third run in 13-15. Also called from the menu to restore the
    ''' widths.
    ''' </summary>
    Private Sub InitLdgColWidth()
        Dim foSize As Single, c As Long
        Try
            With GenLdg
                foSize = .Font.Size
                If iCyMode = glTypeAllCyMoreCol Then
                    .Face.Cols = FirstCol + tCyCount * 3 + 2
                    .Col(1).Width = 10 * foSize
                    .Col(2).Width = 23.5 * foSize
                    .Col(3).Width = 12 * foSize
                    .Col(4).Width = 12 * foSize
                    For c = 0 To tCyCount - 1
                        .Col(1 + FirstCol + c).Width = 8 * foSize
                        .Col(1 + FirstCol + tCyCount + c).Width = 8 * foSize
                        .Col(1 + FirstCol + 2 * tCyCount + 2 + c).Width = 8 * foSize
                    Next c
                ElseIf iCyMode = glTypeAllCy Or iCyMode = glTypeBaseCy Then
                    .Face.Cols = 11
                    .Col(1).Width = 10 * foSize
                    .Col(2).Width = 23.5 * foSize
                    .Col(3).Width = 4 * foSize
                    .Col(4).Width = 2 * foSize
                    .Col(5).Width = 2 * foSize
                    .Col(6).Width = 12 * foSize
                    .Col(7).Width = 12 * foSize
                    .Col(8).Width = 10 * foSize

                    .Col(9).Width = 10 * foSize

                    .Col(10).Width = 4 * foSize
                    .Col(11).Width = 10 * foSize
                ElseIf iCyMode = glTypeForCy Then
                    .Face.Cols = 14
                    .Col(1).Width = 10 * foSize
                    .Col(2).Width = 23.5 * foSize
                    .Col(3).Width = 4 * foSize
                    .Col(4).Width = 2 * foSize
                    .Col(5).Width = 2 * foSize
                    .Col(6).Width = 12 * foSize
                    .Col(7).Width = 12 * foSize
                    .Col(8).Width = 10 * foSize
                    .Col(9).Width = 10 * foSize
                    .Col(10).Width = 10 * foSize
                    .Col(11).Width = 10 * foSize
                    .Col(12).Width = 4 * foSize
                    .Col(13).Width = 10 * foSize
                    .Col(14).Width = 10 * foSize
                End If
                ' The code and name columns stay in view when scrolling sideways.
                .Face.FixedCols = 2

            End With
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "19006", "预设列宽出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Formats each cell value with VB's Format and the column's format string, such as idsCurFmt
    ''' on amount columns.
    ''' </summary>
    Private Sub genldg_FormatValue(ByVal sender As System.Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FormatValueEvent) Handles GenLdg.FormatValue
        e.strResult = Format(e.varValue, e.strFormat)
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. It builds a WHERE clause from the filter, fills balancetemp with
    ''' the matching V_Balance rows, and inserts extra copies so each account group holds one
    ''' opening row plus a period-total and a year-to-date row per period. It then reads the result
    ''' into tGen, counts the periods per group into dtsn, and builds tFind. A failed database step
    ''' or an empty result leaves GenCounts at 0.
    ''' </summary>
    Private Sub RefreshLedger()
        Dim gsSql As String = String.Empty, gsWhereSql As String = String.Empty
        Dim strYear1 As String = String.Empty, strYear2 As String = String.Empty, strPeriod1 As String = String.Empty, strPeriod2 As String = String.Empty
        Dim dtt As DataTable
        Dim r As Integer, j As Integer, k As Integer, strFR As Integer, y As Integer, iRowCount As Integer, n As Integer, i As Integer, strAcctID As String, strDetailID As String
        Try
            With GlFltTemp
                ' Year and period values are kept as strings and used both in the labels and in
                ' the date literals.
                strYear1 = .NumUpDoYear1.Value
                strYear2 = .NumUpDoYear2.Value
                strPeriod1 = .NumUpDoPeriod1.Value
                strPeriod2 = .NumUpDoPeriod2.Value

                strCy = "币别：" & Trim(.cbCury.Text)
                NotePrint1.MSG2 = strCy

                Dim strPeioid As String = String.Concat("会计期间：", strYear1, "年第", strPeriod1, "期")
                ' Example: the same year with periods 3 and 5 gives 会计期间：Y年第3期-5期. A different end
                ' year repeats 年第 with the end year.
                If strYear1 = strYear2 And strPeriod1 = strPeriod2 Then
                    strYearPeriod = strPeioid
                ElseIf strYear1 = strYear2 And strPeriod1 <> strPeriod2 Then
                    strYearPeriod = strPeioid & "-" & strPeriod2 & "期"
                Else
                    strYearPeriod = String.Concat(strPeioid, "-", strYear2, "年第", strPeriod2, "期")
                End If
                NotePrint1.MSG1 = strYearPeriod
                gsSql = "Select * from V_Balance"
                ' Rows must start on or after the first day of the start period and end on or
                ' before the last day of the end period, found with DaysInMonth.
                gsWhereSql = " where format(FStartDate,'YYYY-MM-dd')>='" & Format(CDate(strYear1 & "-" & strPeriod1 & "-01"), "yyyy-MM-dd") & "' and  format(FEndDate,'YYYY-MM-dd')<='" & Format(CDate(strYear2 & "-" & strPeriod2 & "-" & Date.DaysInMonth(strYear2, strPeriod2)), "yyyy-MM-dd") & "'"

                If Not IsEmptyStr(.cbStartAcct.Text) Then gsWhereSql = gsWhereSql & " AND AccountID>= '" & CheckSQL(.cbStartAcct.Text.Trim) & "'"
                If Not IsEmptyStr(.cbEndAcct.Text) Then gsWhereSql = gsWhereSql & " AND AccountID<= '" & CheckSQL(.cbEndAcct.Text.Trim) & "'"

                gsWhereSql = gsWhereSql & " AND CurrencyID = '" & GetCyIDFromList(.cbCury.Text, "") & "'"

                If .NumUpDoLevenl1.Value = .NumUpDoLevenl2.Value Then
                    gsWhereSql = gsWhereSql & " AND Levenl= " & .NumUpDoLevenl1.Value
                Else
                    gsWhereSql = gsWhereSql & " AND Levenl>= " & .NumUpDoLevenl1.Value
                    gsWhereSql = gsWhereSql & " AND Levenl<= " & .NumUpDoLevenl2.Value
                End If

                ' Without detail objects, only rows carrying the idsDummy detail are read.
                If .schkObj = False Then
                    gsWhereSql = gsWhereSql & " AND DetailNumber = '" & idsDummy & "'"
                End If
                ' schkAmount keeps only rows with a debit or credit in the period.
                If .schkAmount = True Then
                    gsWhereSql = gsWhereSql & " And (Debit <> 0 Or Credit <> 0) "
                End If
            End With
            ' Foreign-currency mode reads only rows with Base=0.
            If iCyMode = glTypeForCy Then
                gsWhereSql = gsWhereSql & "  AND Base=0 "
            End If
            gsWhereSql = gsWhereSql & " AND (ClsID='*' OR DetailNumber<>'*')"

            gsSql = String.Concat(gsSql, gsWhereSql)
            ' State is reset before any insert, so a failed load leaves an empty ledger.
            GenCounts = 0
            tGen = Nothing
            dtsn = Nothing
            GenLdg.Face.Rows = 2
            ' balancetemp is emptied first, so each load starts from an empty table.
            If Not ExecuteAccess("delete from balancetemp", True) Then Exit Sub
            If Not ExecuteAccess("insert into balancetemp  " & gsSql, True) Then Exit Sub

            ' Read back in account, year, period and detail order, so rows of one group sit
            ' together for the comparison with the previous row.
            dtt = SelectRecord("select * from balancetemp order by accountid,Fyear,Period,DetailNumber").Tables(0)

            If dtt Is Nothing OrElse dtt.Rows.Count = 0 Then Exit Sub
            For i = 0 To dtt.Rows.Count - 1
                strAcctID = VIsDBNulls(dtt.Rows(i)("AccountID"), 0)
                strDetailID = VIsDBNulls(dtt.Rows(i)("DetailNumber"), 0)
                n = dtt.Rows(i)("Period")
                y = dtt.Rows(i)("Fyear")
                ' Example: an account with periods 3 and 4 has one row for each after the first
                ' insert. Period 3 starts the group and gets two more copies (3 rows: opening,
                ' period total, year-to-date). Period 4 gets one more copy (2 rows). That gives 5
                ' = 2 × 2 + 1, the count the tFind loop expects for the group.
                If i > 0 Then
                    If strAcctID = VIsDBNulls(dtt.Rows(i - 1)("AccountID"), 0) And strDetailID = VIsDBNulls(dtt.Rows(i - 1)("DetailNumber"), 0) Then
                        ' Quotes inside the IDs are doubled for the SQL literals.
                        If Not ExecuteAccess("insert into balancetemp  " & gsSql & " and AccountID ='" & Replace(strAcctID, "'", "''") & "' and DetailNumber='" & Replace(strDetailID, "'", "''") & "' and Fyear=" & y & " and Period=" & n, True) Then Exit Sub
                    Else
                        For j = 0 To 1
                            If Not ExecuteAccess("insert into balancetemp  " & gsSql & " and AccountID ='" & Replace(strAcctID, "'", "''") & "' and DetailNumber='" & Replace(strDetailID, "'", "''") & "' and Fyear=" & y & " and Period=" & n, True) Then Exit Sub
                        Next
                    End If
                Else
                    For j = 0 To 1
                        If Not ExecuteAccess("insert into balancetemp  " & gsSql & " and AccountID ='" & Replace(strAcctID, "'", "''") & "' and DetailNumber='" & Replace(strDetailID, "'", "''") & "'  and Fyear=" & y & " and Period=" & n, True) Then Exit Sub
                    Next
                End If

            Next
            ' The final sort also orders by currency, level and full name; rows of one group stay
            ' together.
            tGen = SelectRecord("select * from balancetemp order by accountID,FYear,Period,CurrencyID,DetailNumber,Levenl,FullName").Tables(0)
            If tGen Is Nothing Then Exit Sub

            GenCounts = tGen.Rows.Count
            If GenCounts = 0 Then Exit Sub
            ' Upper bound GenCounts + 1, which leaves two entries beyond the rows.
            ReDim tFind(GenCounts + 1)

            Dim strsql As String = String.Empty
            ' FRowCount is the number of periods per group under the same WHERE clause. With
            ' detail objects, accounts that have details are grouped by detail, and accounts
            ' without any detail are taken once with detail '*'.
            If GlFltTemp.schkObj = False Then
                strsql = "Select AccountID,DetailNumber,Count(Period) as FRowCount from V_Balance" & gsWhereSql & " group by accountid,DetailNumber order by accountid"
            Else
                strsql = "Select AccountID,DetailNumber,Count(Period) as FRowCount from V_Balance" & gsWhereSql & " and AccountID in(select Distinct AccountID from V_Balance  where DetailNumber<>'*') group by accountid,DetailNumber"
                strsql &= " Union Select AccountID,Detailnumber,Count(Period) as FRowCount from V_Balance" & gsWhereSql & " and DetailNumber='*' and AccountID not in(select Distinct AccountID from V_Balance  where DetailNumber<>'*') group by AccountID,Detailnumber order by accountid,DetailNumber"
            End If

            dtsn = SelectRecord(strsql).Tables(0)
            If dtsn Is Nothing OrElse dtsn.Rows.Count = 0 Then Exit Sub
            ' Each group gets r = 2 × periods + 1 entries, with CurrRow running from 0 to r - 1. k
            ' and strFR start at 0 and carry across groups. strFR rises after each even i above 0,
            ' and a group's last entry gets SetRow = strFR - 1. For a first group with 2 periods,
            ' SetRow runs 0, 0, 0, 1, 0 and strFR ends at 2.
            For n = 0 To dtsn.Rows.Count - 1
                iRowCount = dtsn.Rows(n)("FRowCount")
                r = 2 * iRowCount + 1
                For i = 0 To r - 1
                    ' Writing stops once k passes GenCounts, keeping inside tFind's bounds.
                    If k <= GenCounts Then
                        If i = r - 1 Then
                            tFind(k).SetRow = strFR - 1
                        Else
                            tFind(k).SetRow = strFR
                        End If
                        If (i - 1) Mod 2 = 1 Then strFR += 1
                        tFind(k).CurrRow = i
                        k += 1
                    End If
                Next
            Next
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "19008", "获取总账数据失败。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Switches the main menu to the general-ledger set while this form is active; the Closed
    ''' handler switches it back.
    ''' </summary>
    Private Sub frmldgGen_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        gMainform.ChangeMenuState(MenuState.GenLdg)
    End Sub

    ''' <summary>
    ''' Unhooks the shared menu handler and empties balancetemp.
    ''' </summary>
    Private Sub frmldgGen_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed
        gMainform.ChangeMenuState(MenuState.MainFormActive)
        RemoveHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
        ExecuteAccess("delete from balancetemp", True)
    End Sub

    ''' <summary>
    ''' Opens the sub-ledger for the selected row. The grid's year and period cells (columns 3 and
    ''' 4) must exist in the voucher-date table, otherwise an alert is shown. The filter settings
    ''' are copied across, and the account and item ranges are narrowed to the row's own account and
    ''' detail before the sub-ledger is shown and refreshed.
    ''' </summary>
    Private Sub genldg_DblClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenLdg.DblClick
        Dim subobj() As DataRow, frmSub As frmSubLdg, SubSLFilter As dlgSLFilter, strClsID As String, strDetailID As String
        Try

            If GenCounts = 0 Then Exit Sub
            ' The voucher-date table is loaded on first use and then kept.
            If dtVchDate Is Nothing Then dtVchDate = getdtVchDate()
            subobj = dtVchDate.Select("Fyear='" & GenLdg.Cell(GenLdg.Sel.Row, 3).Text & "' and Period='" & GenLdg.Cell(GenLdg.Sel.Row, 4).Text & "'")
            If Not subobj Is Nothing Then
                If subobj.Length = 0 Then Alert("明细账不能反映启用期间之前的数据。") : Exit Sub
                subobj = Nothing
            End If

            If tGen Is Nothing Then Exit Sub
            frmSub = getLdgForm(eNoteType.SubLdg, "")
            SubSLFilter = frmSub.SlFilterTemp
            FillCyList(SubSLFilter.cbCury, True, True)

            With SubSLFilter
                .NumUpDoYear1.Value = GlFltTemp.sYear1
                .NumUpDoYear2.Value = GlFltTemp.sYear2
                .NumUpDoPeriod1.Value = GlFltTemp.sPeriod1

                .NumUpDoPeriod2.Value = GlFltTemp.sPeriod2
                .NumUpDoLevenl1.Value = GlFltTemp.sLevenl1
                .NumUpDoLevenl2.Value = GlFltTemp.sLevenl2
                .rbtLevenl.Checked = True
                .rbtShowSubAcct.Checked = False
                .FirstLoadSlFilter = False
                .cbCury.Text = GlFltTemp.sCury
                .chkOnlyShowDC.Checked = GlFltTemp.schkAmount
                .schkDisplayMoney = True

                FillItemClassList(.cbItemClass, 0)
                ' Sel.Row - 3 maps the grid row to its tGen row, as in LoadGenLdgFillRow.
                strClsID = Trim(VIsDBNulls(tGen.Rows(GenLdg.Sel.Row - 3)("ClsID"), 0))
                .cbItemClass.Text = getStrItemClass("", strClsID)
                strDetailID = Trim(VIsDBNulls(tGen.Rows(GenLdg.Sel.Row - 3)("DetailNumber"), 0))
                ' The dummy detail marks an account-level row, so no item filter is used.
                If strDetailID = idsDummy Then
                    strDetailID = ""
                    .chkShowItem.Checked = False
                Else
                    .chkShowItem.Checked = True
                End If

                ' A detail containing a comma is used as given; any other detail is turned into an
                ' item number through its class.
                If InStr(strDetailID, ",") > 0 Then
                    .cbItemStartID.Text = strDetailID
                Else
                    .cbItemStartID.Text = GetItemNumberID(strDetailID, strClsID)
                End If

                ' Start and end are equal, so only this item and this account are shown.
                .cbItemEndID.Text = .cbItemStartID.Text
                .cbStartAcct.Text = Trim(VIsDBNulls(tGen.Rows(GenLdg.Sel.Row - 3)("AccountID"), 0))
                .cbEndAcct.Text = .cbStartAcct.Text

            End With
            If frmSub.Visible = True Then
                frmSub.Activate()
            Else
                frmSub.Show()
            End If
            ' Refreshes after showing, passing the detail ID, which is empty for account-level
            ' rows.
            frmSub.LoadRefreshSubLdg(strDetailID)

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "19033", "获取明细账数据失败。", "")
        End Try
    End Sub
#End Region
#Region "禁止窗体移动"
    ''' <summary>
    ''' Drops three specific window message and parameter combinations before they reach the base
    ''' handler, in line with the region title about stopping the form from being moved; every other
    ''' message is passed on.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        If msg.Msg = &H112 AndAlso CInt(msg.WParam) = &HF060 Then Exit Sub
        If msg.Msg = &HA3 Then Exit Sub
        If msg.Msg = &H112 AndAlso CInt(msg.WParam) = &HF012 Then Exit Sub
        MyBase.WndProc(msg)
    End Sub
#End Region
End Class
