''' <summary>
''' Shows a quantity-and-amount detail ledger for one account, with an optional item detail number,
''' at a time, both in a grid and through a template print control. A filter dialog supplies the
''' years, periods and account or item limits. LoadQtySAcct turns them into the list of matching
''' accounts and the tree. RefreshLedgerData then rebuilds QtyBalTemp for the account at
''' ActiveAcctRow and reloads it into tQGl. Grid row filling and print data requests both walk tQGl
''' from its opening-balance row and carry the running balance in FEndQty and FEndBal, while the
''' toolbar, menu and tree all change ActiveAcctRow before calling RefreshLedgerData.
''' </summary>
Public Class frmQtySLdg
    Inherits UnPrint.frmCommon
#Region "公共变量及其函数定义加载"
    ''' <summary>
    ''' True when the next ShowTree toggle should show the tree; Load sets it True and
    ''' CallChekedShowTree flips it on each toggle.
    ''' </summary>
    Dim CheckedShowTree As Boolean
    ''' <summary>
    ''' Rows read back from QtyBalTemp in uid order for the active account. Row 0 is the opening
    ''' balance, and each period with vouchers adds its detail rows followed by a period-total row
    ''' and a year-total row. Grid rows from 3 onward and print entries index into it.
    ''' </summary>
    Dim tQGl As DataTable
    ''' <summary>
    ''' Filter bounds copied from the dialog as strings by LoadQtySAcct. RefreshLedgerData and
    ''' LoadQSldgFillRow left-pad iStartPeriod to two digits, so after the first load it can read
    ''' "03" instead of "3".
    ''' </summary>
    Private iStartPeriod As String
    Private iEndPeriod As String
    Private iStartYear As String
    Private iEndYear As String
    ''' <summary>
    ''' Filter dialog passed to the constructor. Its controls are re-read on every load, and its
    ''' flags schkDisplayMoney and schkShowBal0 decide how balances are output in the grid and in
    ''' print.
    ''' </summary>
    Friend QSlFilterTemp As dlgQSLFilter
    ''' <summary>
    ''' Row count of tQGl. Zero means there is no ledger data, and several handlers check this
    ''' before touching rows.
    ''' </summary>
    Dim QtyCounts As Integer
    ''' <summary>
    ''' Period label built in LoadQtySAcct, used for the print header and for the PeriodRange print
    ''' field.
    ''' </summary>
    Dim strYearPeriod As String
    ''' <summary>
    ''' Running balance quantity and amount. They are reset to the opening balance at the first
    ''' ledger row and moved by each voucher row as rows are filled or printed, so their values
    ''' depend on rows being visited in order.
    ''' </summary>
    Private FEndQty As Double
    Private FEndBal As Double
    ''' <summary>
    ''' Distinct account, detail-number and name rows matching the filter; ActiveAcctRow and the
    ''' tree node tags are row indexes into this table.
    ''' </summary>
    Dim dtQtyAcct As DataTable
    ''' <summary>
    ''' Entries per printed page, as given by the print control in QueryRecordCounts; it stays 0
    ''' until that event has run.
    ''' </summary>
    Dim mPerEntrys As Integer
    Dim QAcctCount As Integer
    ''' <summary>
    ''' Index into dtQtyAcct of the account being shown. RefreshLedgerData reads this field, not its
    ''' own argument, to choose the account, so callers set it first.
    ''' </summary>
    Dim ActiveAcctRow As Integer = 0
    ''' <summary>
    ''' Index shown before the last RefreshLedger call; it is compared with the new index to decide
    ''' which navigation buttons to enable.
    ''' </summary>
    Dim ActiveAcctRow2 As Integer = 0
    ''' <summary>
    ''' False when only one account matched. RefreshLedgerData then leaves the navigation buttons
    ''' alone, because LoadQtySAcct has already disabled all of them.
    ''' </summary>
    Dim Acctblnl As Boolean = True
    Public Sub New(ByVal frmQSlFlt As System.Windows.Forms.Form)
        InitializeComponent()
        ' CType throws InvalidCastException if the form passed in is not a dlgQSLFilter.
        QSlFilterTemp = CType(frmQSlFlt, dlgQSLFilter)
    End Sub
    Private Sub QSLdgFilter()
        ' Modal dialog; any result other than OK leaves the current ledger untouched.
        Dim bln As DialogResult = QSlFilterTemp.ShowDialog()
        If bln <> Windows.Forms.DialogResult.OK Then Return
        LoadRefreshQtySLdg()
        ' Puts the grid selection on row 2, the second of the two fixed header rows.
        QSldg.Sel.Row = 2
    End Sub
    Public Sub LoadRefreshQtySLdg()
        ' RefreshLedgerData walks the FYear and Period rows of dtVchDate to group vouchers, so the
        ' table is fetched here once if it is not yet present.
        If dtVchDate Is Nothing Then dtVchDate = getdtVchDate()
        InitLdgColWidth()
        SetLdgColMerged()
        ' False when no account matches, in which case InitRefreshLedger has already cleared the
        ' ledger. It is also False when the query returns no table, or when building the query
        ' throws, for example on a period outside 1–12.
        If LoadQtySAcct() = False Then
            Exit Sub
        End If
        ' Loads the first account. With exactly one account, LoadQtySAcct has already loaded it,
        ' so it is loaded a second time here.
        RefreshLedgerData(0)
        SetLdgFormat()
        ' The saved ledger font is applied only when there are rows to show.
        If QtyCounts > 0 Then
            QSldg.Font = getLedgerFont("QSLdg")
        End If
    End Sub
    Private Sub CallChekedShowTree()
        ' Showing the tree also docks the grid to fill the form; hiding only hides the tree and
        ' leaves the grid's docking as it was.
        If CheckedShowTree Then
            Me.TreeView.Visible = True
            Me.QSldg.Dock = DockStyle.Fill
            CheckedShowTree = False
        Else
            Me.TreeView.Visible = False
            CheckedShowTree = True
        End If
    End Sub
#End Region
#Region "工具栏处理"
    Private Sub QtyNotePrint_BottonClick(ByVal btn As UnPrint.ButtonValue) Handles QtyNotePrint.BottonClick
        Try
            Select Case btn
                Case ButtonValue.Filter
                    Call QSLdgFilter()
                Case ButtonValue.ShowTree
                    CallChekedShowTree()
                ' Navigation has no bounds check. The index stays within dtQtyAcct because
                ' RefreshLedger disables First/Pre at row 0 and Next/Last at the last row. Any
                ' exception from the reload is caught below and logged.
                Case ButtonValue.Refresh, ButtonValue.First
                    ActiveAcctRow = 0
                    RefreshLedgerData(ActiveAcctRow)
                Case ButtonValue.Last
                    ActiveAcctRow = QAcctCount - 1
                    RefreshLedgerData(ActiveAcctRow)
                Case ButtonValue.Pre
                    ActiveAcctRow = ActiveAcctRow - 1
                    RefreshLedgerData(ActiveAcctRow)
                Case ButtonValue.Next
                    ActiveAcctRow = ActiveAcctRow + 1
                    RefreshLedgerData(ActiveAcctRow)
                Case ButtonValue.Exit
                    Me.Close()
            End Select
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "14001", "工具箱加载错误。", "")
        End Try
    End Sub
#End Region
#Region "套打事件"
    ''' <summary>
    ''' Fills a carried-forward or brought-forward print line. The debit, credit and balance fields
    ''' repeat the last record read into g_DataV and the running FEndQty and FEndBal. When that
    ''' record is a period-total or year-total row, the period or year-to-date totals replace the
    ''' debit and credit figures. mszText is left unchanged for keys not handled here.
    ''' </summary>
    Private Sub getPrevNextQueryData(ByRef mszKey As String, ByRef mszText As String)
        If g_DataV.mDebit <> 0 Then
            If mszKey = "DebitNum" Then mszText = g_DataV.mQuantity
            If mszKey = "DebitPrice" Then mszText = VDoubleZeros(g_DataV.mDebit, g_DataV.mQuantity)
            If mszKey = "DebitAmt" Then mszText = g_DataV.mDebit
            If mszKey = "DebitUnit" Then mszText = g_DataV.mUnit
        Else
            If mszKey = "DebitNum" Or mszKey = "DebitPrice" Or mszKey = "DebitAmt" Then mszText = 0
            If mszKey = "DebitUnit" Then mszText = ""
        End If

        If g_DataV.mCredit <> 0 Then
            If mszKey = "CreditNum" Then mszText = g_DataV.mQuantity
            If mszKey = "CreditPrice" Then mszText = VDoubleZeros(g_DataV.mCredit, g_DataV.mQuantity)
            If mszKey = "CreditAmt" Then mszText = g_DataV.mCredit
            If mszKey = "CreditUnit" Then mszText = g_DataV.mUnit
        Else
            If mszKey = "CreditNum" Or mszKey = "CreditPrice" Or mszKey = "CreditAmt" Then mszText = 0
            If mszKey = "CreditUnit" Then mszText = ""
        End If
        ' With balances switched off in the filter, the balance fields print as zero and the unit
        ' prints blank.
        If QSlFilterTemp.schkDisplayMoney Then
            If mszKey = "BalNum" Then mszText = Nes(FEndQty)
            If mszKey = "BalPrice" Then mszText = VDoubleZeros(FEndBal, FEndQty)
            If mszKey = "BalAmt" Or mszKey = "BalanceFor" Then mszText = Nes(FEndBal)
            If mszKey = "BalUnit" Then mszText = g_DataV.mUnit
            If mszKey = "BalanceDc" Then mszText = getstrBalanceFDC(FEndBal)
        Else
            If mszKey = "BalNum" Or mszKey = "BalPrice" Or mszKey = "BalAmt" Then mszText = 0
            If mszKey = "BalUnit" Then mszText = ""
        End If
        ' Matched against the exact explanation text, including its three leading spaces, that
        ' RefreshLedgerData writes into its total rows.
        If g_DataV.mExp = "   本 期 合 计" Then
            Select Case mszKey
                Case "DebitNum" : mszText = mDeQty
                Case "DebitAmt", "DebitFor" : mszText = g_DeBal
                Case "CreditNum" : mszText = mCrQty
                Case "CreditAmt", "CreditFor" : mszText = g_CrBal
            End Select
            If mszKey = "BalNum" Then mszText = Nes(FEndQty)
            If mszKey = "BalPrice" Then mszText = VDoubleZeros(FEndBal, FEndQty)
            If mszKey = "BalAmt" Or mszKey = "BalanceFor" Then mszText = Nes(FEndBal)
            If mszKey = "BalUnit" Then mszText = g_DataV.mUnit
            If mszKey = "BalanceDc" Then mszText = getstrBalanceFDC(FEndBal) : Exit Sub
        ElseIf g_DataV.mExp = "   本 年 累 计" Then
            Select Case mszKey
                Case "DebitNum" : mszText = mYtdDeQty
                Case "DebitAmt", "DebitFor" : mszText = g_YtdDeBal
                Case "CreditNum" : mszText = mYtdCrQty
                Case "CreditAmt", "CreditFor" : mszText = g_YtdCrBal
            End Select
            If mszKey = "BalNum" Then mszText = Nes(FEndQty)
            If mszKey = "BalPrice" Then mszText = VDoubleZeros(FEndBal, FEndQty)
            If mszKey = "BalAmt" Or mszKey = "BalanceFor" Then mszText = Nes(FEndBal)
            If mszKey = "BalUnit" Then mszText = g_DataV.mUnit
            If mszKey = "BalanceDc" Then mszText = getstrBalanceFDC(FEndBal) : Exit Sub
        End If
    End Sub
    '套打请求数据
    Private Sub QtyNotePrint_QueryData(ByVal szKey As String, ByVal nRecordNo As Long, ByVal nEntryNo As Long, ByRef szText As String, ByVal nRcdNo As Integer) Handles QtyNotePrint.QueryData
        ' Answers one field of one printed entry. nEntryNo is 1-based, so mIndex = nEntryNo - 1 is
        ' the tQGl row. Header keys such as PeriodRange and AcctName are filled first, and the
        ' code still goes on to read the entry's record. When carried-forward lines are on, the
        ' entry numbering includes those extra lines and is mapped back to a data row.
        Try
            Dim mCounts As Integer, strDetailID As String = String.Empty, mIndex As Long, mIntNo As Integer
            Dim valueDr() As String
            Select Case szKey
                Case "PeriodRange" : szText = LabelValue(strYearPeriod)
                Case "AcctName"
                    ' AcctName and SubAcctName use g_DataV as left by the last record read. The
                    ' detail number is appended in parentheses when there is one.
                    strDetailID = getmDetailNumber("")
                    If strDetailID <> "" Then strDetailID = " (" & Trim(strDetailID) & ")"
                    szText = g_DataV.mFullName & strDetailID
                Case "AcctNumber" : szText = g_DataV.mAcctID
                ' For accounts above level 1, the general account name is the text before the
                ' first underscore of the full name; for example, "A_B" gives "A".
                Case "GenAcctName" : szText = g_DataV.mFullName : If getAcctLevenl(g_DataV.mAcctID) > 1 Then valueDr = g_DataV.mFullName.Split("_") : szText = valueDr(0).ToString
                Case "Year" : szText = g_DataV.mYear
                Case "SubAcctName"
                    strDetailID = getmDetailNumber("")
                    If strDetailID <> "" Then strDetailID = " (" & Trim(strDetailID) & ")"
                    szText = g_DataV.mAcctName & strDetailID
            End Select
            mIndex = nEntryNo - 1
            ' Carried-forward handling applies only once the entry number reaches the page size
            ' and the ledger has more rows than one page. With mPerEntrys = 10 and nRcdNo = 3,
            ' page boundaries 1 and 2 make mIndex 9 and 19 into "过次页" lines and 10 and 20 into
            ' "承前页" lines. Any other entry is mapped to its data row by getCounts.
            If CheckedPrevNext And nEntryNo >= mPerEntrys And QtyCounts > mPerEntrys Then     '过次页、承前页处理
                ' When nRcdNo is zero, nothing is produced for entries at or past the page size.
                If nRcdNo = 0 Then Exit Sub
                For mIntNo = 1 To nRcdNo - 1
                    If mIndex = mPerEntrys * mIntNo - 1 Or mIndex = mPerEntrys * mIntNo Then
                        If szKey = "Exp" Then szText = IIf(mIndex = mPerEntrys * mIntNo - 1, "   过次页", "   承前页")
                        getPrevNextQueryData(szKey, szText) : Exit Sub
                    End If
                Next
                mCounts = getCounts(nEntryNo, mPerEntrys, nRcdNo)
                mIndex = mCounts
            End If
            ' An out-of-range or failed read leaves szText as it came in.
            If Not GetDataRecordValue(mIndex) Then Exit Sub
            ' Row 0 is always the opening-balance row that RefreshLedgerData inserts first. Its
            ' output ignores any stored debit or credit and uses the opening quantity and amount.
            If mIndex = 0 Then '累计页
                Select Case szKey
                    Case "Year" : szText = g_DataV.mYear
                    Case "Date" : szText = g_DataV.mdtDate
                    Case "Month" : szText = g_DataV.mPeriod
                    Case "Day" : szText = g_DataV.mdtDate.Day
                    Case "DebitNum", "DebitPrice", "DebitAmt", "CreditNum", "CreditPrice", "CreditAmt"
                        szText = 0
                    Case "VchNo", "DebitUnit", "CreditUnit"
                        szText = ""
                    Case "Exp" : szText = "   期 初 余 额"
                    Case "CyName" : szText = GetCyIDFromList("", g_DataV.mCyID)
                    Case "CyRate" : szText = 0 : If g_DataV.mExchangeRate > 0 Then szText = g_DataV.mExchangeRate
                    Case "BalNum" : szText = mBegQty
                    Case "BalPrice" : szText = VDoubleZeros(g_BegBal, mBegQty)
                    Case "BalAmt", "BalanceFor" : szText = g_BegBal
                    Case "BalUnit" : szText = g_DataV.mUnit
                    Case "BalanceDc" : szText = getstrBalanceFDC(g_BegBal)
                End Select
                ' Restarts the running balance here, so each print pass builds its balances from
                ' the opening row onward.
                FEndQty = mBegQty
                FEndBal = g_BegBal
            Else
                Select Case szKey
                    Case "Year" : szText = g_DataV.mYear
                    Case "Date" : szText = g_DataV.mdtDate
                    Case "Month" : szText = g_DataV.mPeriod
                    Case "Day" : szText = g_DataV.mdtDate.Day
                    Case "VchNo" : szText = GetGroupNameNumber()
                    Case "Exp" : szText = g_DataV.mExp
                    Case "CyName" : szText = GetCyIDFromList("", g_DataV.mCyID)
                    Case "CyRate" : szText = 0 : If g_DataV.mExchangeRate <> 0 Then szText = g_DataV.mExchangeRate
                    ' The foreign-currency amount goes to whichever side carries the base amount;
                    ' for the other side, szText is left unchanged.
                    Case "DebitFor" : If g_DataV.mDebit <> 0 Then szText = g_DataV.mAmountFor
                    Case "CreditFor" : If g_DataV.mCredit <> 0 Then szText = g_DataV.mAmountFor
                End Select
                If g_DataV.mDebit <> 0 Then
                    If szKey = "DebitNum" Then szText = g_DataV.mQuantity
                    If szKey = "DebitPrice" Then szText = VDoubleZeros(g_DataV.mDebit, g_DataV.mQuantity)
                    If szKey = "DebitAmt" Then szText = g_DataV.mDebit
                    If szKey = "DebitUnit" Then szText = g_DataV.mUnit
                Else
                    If szKey = "DebitNum" Or szKey = "DebitPrice" Or szKey = "DebitAmt" Then szText = 0
                    If szKey = "DebitUnit" Then szText = ""
                End If

                If g_DataV.mCredit <> 0 Then
                    If szKey = "CreditNum" Then szText = g_DataV.mQuantity
                    If szKey = "CreditPrice" Then szText = VDoubleZeros(g_DataV.mCredit, g_DataV.mQuantity)
                    If szKey = "CreditAmt" Then szText = g_DataV.mCredit
                    If szKey = "CreditUnit" Then szText = g_DataV.mUnit
                Else
                    If szKey = "CreditNum" Or szKey = "CreditPrice" Or szKey = "CreditAmt" Then szText = 0
                    If szKey = "CreditUnit" Then szText = ""
                End If
                If QSlFilterTemp.schkDisplayMoney Then
                    ' The running balance moves only when BalNum is requested: debit rows add
                    ' their quantity and amount, and credit rows subtract them. BalPrice, BalAmt
                    ' and BalanceDc show the moved balance only if the template asks for BalNum
                    ' first. Asking for BalNum twice for one entry moves the balance twice.
                    If szKey = "BalNum" Then
                        If g_DataV.mDebit <> 0 Then FEndQty = FEndQty + g_DataV.mQuantity : FEndBal = FEndBal + g_DataV.mDebit
                        If g_DataV.mCredit <> 0 Then FEndQty = FEndQty - g_DataV.mQuantity : FEndBal = FEndBal - g_DataV.mCredit
                        szText = Nes(FEndQty)
                    End If
                    If szKey = "BalPrice" Then szText = VDoubleZeros(FEndBal, FEndQty)
                    If szKey = "BalAmt" Or szKey = "BalanceFor" Then szText = Nes(FEndBal)
                    If szKey = "BalUnit" Then szText = g_DataV.mUnit
                    If szKey = "BalanceDc" Then szText = getstrBalanceFDC(FEndBal)
                Else
                    ' The balance is still accumulated when balance display is off; only the
                    ' printed values are zeroed.
                    If szKey = "BalNum" Then
                        If g_DataV.mDebit <> 0 Then FEndQty = FEndQty + g_DataV.mQuantity : FEndBal = FEndBal + g_DataV.mDebit
                        If g_DataV.mCredit <> 0 Then FEndQty = FEndQty - g_DataV.mQuantity : FEndBal = FEndBal - g_DataV.mCredit
                        szText = 0
                    End If
                    If szKey = "BalPrice" Or szKey = "BalAmt" Then szText = 0
                    If szKey = "BalUnit" Then szText = ""
                End If

                ' The second-to-last row is always the final period total, and earlier period
                ' totals are recognised by their explanation text. These rows are stored with zero
                ' debit, credit and quantity, so the BalNum step above leaves the balance
                ' unchanged and it prints as the closing balance.
                If mIndex = QtyCounts - 2 Or g_DataV.mExp = "   本 期 合 计" Then
                    Select Case szKey
                        Case "Year" : szText = g_DataV.mYear
                        Case "Date" : szText = g_DataV.mdtDate
                        Case "Month" : szText = g_DataV.mPeriod
                        Case "Day" : szText = g_DataV.mdtDate.Day
                        Case "VchNo" : szText = ""
                        Case "DebitPrice", "CreditPrice" : szText = 0
                        Case "Exp" : szText = "   本 期 合 计"
                        Case "DebitNum" : szText = mDeQty
                        Case "DebitAmt", "DebitFor" : szText = g_DeBal
                        Case "CreditNum" : szText = mCrQty
                        Case "CreditAmt", "CreditFor" : szText = g_CrBal
                        Case "CyName" : szText = ""
                        Case "CyRate" : szText = 0
                    End Select
                    If szKey = "BalNum" Then szText = FEndQty
                    If szKey = "BalPrice" Then szText = VDoubleZeros(FEndBal, FEndQty)
                    If szKey = "BalAmt" Or szKey = "BalanceFor" Then szText = FEndBal
                    If szKey = "BalUnit" Then szText = g_DataV.mUnit
                    If szKey = "BalanceDc" Then szText = getstrBalanceFDC(FEndBal)
                    Exit Sub
                End If

                ' The last row is always the final year-to-date row, and earlier ones are matched
                ' by their text. Debit and credit come from the year-to-date totals.
                If mIndex = QtyCounts - 1 Or g_DataV.mExp = "   本 年 累 计" Then
                    Select Case szKey
                        Case "Year" : szText = g_DataV.mYear
                        Case "Date" : szText = g_DataV.mdtDate
                        Case "Month" : szText = g_DataV.mPeriod
                        Case "Day" : szText = g_DataV.mdtDate.Day
                        Case "VchNo" : szText = ""
                        Case "DebitPrice", "CreditPrice" : szText = 0
                        Case "Exp" : szText = "   本 年 累 计"
                        Case "DebitNum" : szText = mYtdDeQty
                        Case "DebitAmt", "DebitFor" : szText = g_YtdDeBal
                        Case "CreditNum" : szText = mYtdCrQty
                        Case "CreditAmt", "CreditFor" : szText = g_YtdCrBal
                        Case "CyName" : szText = ""
                        Case "CyRate" : szText = 0
                    End Select
                    If szKey = "BalNum" Then szText = FEndQty
                    If szKey = "BalPrice" Then szText = VDoubleZeros(FEndBal, FEndQty)
                    If szKey = "BalAmt" Or szKey = "BalanceFor" Then szText = FEndBal
                    If szKey = "BalUnit" Then szText = g_DataV.mUnit
                    If szKey = "BalanceDc" Then szText = getstrBalanceFDC(FEndBal)
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "14011", "套打请求数据出错。", "")
        End Try
    End Sub
    ''' <summary>
    ''' Date range for the print header. It runs from the first row's date, the first day of its
    ''' period, to the last row's date, the last day of the final period that has data.
    ''' </summary>
    Private Sub QtyNotePrint_QueryDate(ByRef BeginDate As System.DateTime, ByRef EndDate As System.DateTime) Handles QtyNotePrint.QueryDate
        If QtyCounts = 0 Then Exit Sub
        If tQGl IsNot Nothing Then BeginDate = tQGl.Rows(0)("dtdate") : EndDate = tQGl.Rows(QtyCounts - 1)("dtdate")
    End Sub
    ''' <summary>
    ''' Reports a single record count: the entry total from getPrevNextEntrys for QtyCounts rows at
    ''' PerEntrys per page. It also keeps PerEntrys for the carried-forward mapping in QueryData.
    ''' </summary>
    Private Sub QtyNotePrint_QueryRecordCounts(ByRef rCounts() As Long, ByVal PerEntrys As Integer) Handles QtyNotePrint.QueryRecordCounts
        ReDim rCounts(0)
        rCounts(0) = getPrevNextEntrys(QtyCounts, PerEntrys)
        mPerEntrys = PerEntrys
    End Sub
#End Region
    ''' <summary>
    ''' Builds the two-row header. Columns 1–3 (date, voucher number, explanation) span both rows,
    ''' and row 1 groups debit (4–6), credit (7–9) and balance (10–13). These spans must agree with
    ''' the header text in QSldg_FillRow and with the 13 columns set in InitLdgColWidth.
    ''' </summary>
    Private Sub SetLdgColMerged()
        Try
            QSldg.Face.FixedRows = 2
            ' Clears earlier spans first, so merges from a previous load are not left behind.
            QSldg.Merge.UnMergeAll()
            Dim mIntNo As Integer
            mIntNo = 3
            For n As Integer = 1 To mIntNo '日期，凭证字号，摘要
                QSldg.Merge.MergeCell(1, n, 2, n)
            Next
            QSldg.Merge.MergeCell(1, mIntNo + 1, 1, mIntNo + 3)    '借方
            QSldg.Merge.MergeCell(1, mIntNo + 4, 1, mIntNo + 6)    '贷方
            QSldg.Merge.MergeCell(1, mIntNo + 7, 1, mIntNo + 10)    '余额

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "14011", "数量金额明细账表头融合出错。", "")
        End Try
    End Sub
    Private Sub frmQtySLdg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' The tree starts flagged, so the first ShowTree toggle shows it.
            CheckedToolBar = False : CheckedShowTree = True
            Me.TreeView.Sorted = False
            With QtyNotePrint
                .NoteType = eNoteType.QtySubLdg
                .NoteName = "数量金额明细账"
                .TreeBtnTip = "科目树"
            End With
            ' The main form's menu is shared. This handler stays attached until Closed removes it,
            ' and MenuItem_Click ignores clicks while another child window is active.
            AddHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "14002", "读取数据失败。", "")
        End Try
    End Sub
#Region "菜单"
    Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not gMainform.ISActiveChild(Me) Then Exit Sub
        Dim muitem As UMenuItem
        muitem = sender
        Try
            Select Case muitem.Name
                Case "NotePrintSet"
                    Me.QtyNotePrint.ButtonClick(NotePrint.MenuValue.PrintSet)
                Case "Design" '设计
                    Me.QtyNotePrint.ButtonClick(NotePrint.MenuValue.Design)
                Case "NotePrintSetup"
                    Me.QtyNotePrint.ButtonClick(NotePrint.MenuValue.Print)
                Case "NotePrintView"
                    Me.QtyNotePrint.ButtonClick(NotePrint.MenuValue.PrintView)
                Case "Filter" '过滤
                    QSLdgFilter()
                Case "ShowTree"
                    CallChekedShowTree()
                Case "LedgerFont"
                    ' A font change is refused while the ledger is empty.
                    If QtyCounts = 0 Then Exit Sub
                    QSldg.Font = SetLedgerFont("QSLdg")
                Case "ResetColWidth" : InitLdgColWidth()
                Case "First", "Refresh"
                    ActiveAcctRow = 0
                    RefreshLedgerData(ActiveAcctRow)
                Case "Pre"
                    ActiveAcctRow = ActiveAcctRow - 1
                    RefreshLedgerData(ActiveAcctRow)
                Case "Next"
                    ActiveAcctRow = ActiveAcctRow + 1
                    RefreshLedgerData(ActiveAcctRow)
                Case "Last"
                    ActiveAcctRow = QAcctCount - 1
                    RefreshLedgerData(ActiveAcctRow)
                Case "ToolBars" : ShowToolBars(Me.QtyNotePrint)
                Case "ExportExcel"
                    ' Exports tQGl, which holds only the temp rows of the account currently shown.
                    SaveToExcel(tQGl, FTypes.QtySLdg, Nothing, 0, "", "")
            End Select
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "14003", "菜单处理出错。", "")
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Copies tQGl row j into the shared g_DataV record, then fetches the account's amount and
    ''' quantity balances for that row's year and period. It returns False, the function's default,
    ''' for a negative index, an empty ledger, no account list, an index past the end, or an
    ''' exception, which is logged.
    ''' </summary>
    Private Function GetDataRecordValue(ByRef j As Integer) As Boolean
        Try
            If j < 0 Then Exit Function
            If QtyCounts = 0 Then Exit Function
            If dtQtyAcct Is Nothing Then Exit Function
            If j >= QtyCounts Then GetDataRecordValue = False : Exit Function
            If tQGl IsNot Nothing Then
                Dim mdr As DataRow = tQGl.Rows(j)
                With g_DataV
                    .mPeriod = VIsDBNulls(mdr("Period"), 1)
                    .mAcctID = Trim(VIsDBNulls(mdr("AccountID"), 0))
                    .mAcctName = getAcctIDName(.mAcctID, "")
                    .mFullName = GetAccountFullName(.mAcctID)
                    .mdtDate = VIsDBNulls(mdr("dtdate"), 0)
                    .mGroupName = VIsDBNulls(mdr("groupname"), 0)
                    .mGroupNum = VIsDBNulls(mdr("groupnumber"), 0)
                    .mDebit = VIsDBNulls(mdr("DebitTotal"), 1)
                    .mCredit = VIsDBNulls(mdr("CreditTotal"), 1)
                    .mQuantity = VIsDBNulls(mdr("Quantity"), 1)
                    .mExp = VIsDBNulls(mdr("Explanation"), 0)
                    .mUnit = VIsDBNulls(mdr("unit"), 0)
                    .mExchangeRate = VIsDBNulls(mdr("CyRate"), 1)
                    .mAmountFor = VIsDBNulls(mdr("Amountfor"), 1)
                    .mDetailID = VIsDBNulls(mdr("DetailNumber"), 0)
                    ' The year is taken from the row's date rather than from a stored column.
                    .mYear = .mdtDate.Year
                End With
                mdr = Nothing
                GetAcctBalance(g_DataV.mYear, g_DataV.mPeriod, g_DataV.mAcctID, glGetSysParam(SysParam.glCy), idsDummy)
                ' Rows without a detail number query the plain account quantity balance. Rows with
                ' one use the active account's detail number from dtQtyAcct rather than the row's
                ' own.
                If g_DataV.mDetailID = "" Then
                    GetAcctQtyBal(g_DataV.mYear, g_DataV.mPeriod, g_DataV.mAcctID, "")
                Else
                    GetAcctQtyBal(g_DataV.mYear, g_DataV.mPeriod, g_DataV.mAcctID, VIsDBNulls(dtQtyAcct.Rows.Item(ActiveAcctRow).Item("DetailNumber"), 0))
                End If
            End If
            GetDataRecordValue = True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Builds the cell text for grid row lRow. Rows 1 and 2 are headers, so row lRow shows tQGl row
    ''' lRow - 3 and the last data row is QtyCounts + 2. Z_ separates the 13 cells. The running
    ''' balance builds up as rows are filled, so values are right only when rows are requested in
    ''' ascending order from row 3.
    ''' </summary>
    Private Sub LoadQSldgFillRow(ByRef lRow As Integer, ByRef strRowData As String, ByRef clrBack As UInt32)
        If lRow > QtyCounts + 2 Then Exit Sub
        Try
            clrBack = SepLdgRowColor(lRow)
            If Not GetDataRecordValue(lRow - 3) Then Exit Sub
            ' Row 3 is tQGl row 0, the opening balance. Only cells 1, 3 and 10–13 are filled, and
            ' the running balance restarts from the opening quantity and amount.
            If lRow = 3 Then '期初余额存放在第一行
                If iStartPeriod.Length < 2 Then iStartPeriod = "0" & iStartPeriod
                strRowData = FormatFDate() & Z_ & Z_
                strRowData = strRowData & "   期 初 余 额" & Z_ & Z_ & Z_ & Z_ & Z_ & Z_ & Z_
                strRowData = strRowData & getstrBalanceFDC(g_BegBal) & Z_  '余额方向
                strRowData = strRowData & Nes(mBegQty) & Z_                        '余额数量
                strRowData = strRowData & Nes(VDoubleZeros(g_BegBal, mBegQty)) & Z_       '数量单价
                ' schkShowBal0 chooses between gFormat and VIsZero for the balance amount cell.
                If QSlFilterTemp.schkShowBal0 Then    '正常
                    strRowData = strRowData & gFormat(Nes(g_BegBal)) & Z_         '余额金额
                Else
                    strRowData = strRowData & VIsZero(Nes(g_BegBal), 0)
                End If
                FEndQty = mBegQty
                FEndBal = g_BegBal
                clrBack = SetDCLdgColor
            Else
                ' Detail row. Example: an opening balance of 10 units worth 100 plus a debit of 5
                ' units worth 60 gives 15 units worth 160, at a unit price of 160 / 15 ≈ 10.67. A
                ' following credit of 3 units worth 30 leaves 12 units worth 130.
                strRowData = FormatFDate() & Z_ & GetGroupNameNumber() & Z_ & g_DataV.mExp & Z_
                If g_DataV.mDebit <> 0 Then
                    strRowData = strRowData & g_DataV.mQuantity & Z_                          '借方数量
                    strRowData = strRowData & VDoubleZeros(g_DataV.mDebit, g_DataV.mQuantity) & Z_   '借方数量单价
                    strRowData = strRowData & g_DataV.mDebit & Z_                             '借方金额
                    FEndQty = FEndQty + g_DataV.mQuantity
                    FEndBal = FEndBal + g_DataV.mDebit
                Else
                    strRowData = strRowData & Z_ & Z_ & Z_
                End If
                If g_DataV.mCredit <> 0 Then
                    strRowData = strRowData & g_DataV.mQuantity & Z_                          '贷方数量
                    strRowData = strRowData & VDoubleZeros(g_DataV.mCredit, g_DataV.mQuantity) & Z_   '贷方数量单价
                    strRowData = strRowData & g_DataV.mCredit & Z_                             '贷方金额
                    FEndQty = FEndQty - g_DataV.mQuantity
                    FEndBal = FEndBal - g_DataV.mCredit
                Else
                    strRowData = strRowData & Z_ & Z_ & Z_
                End If
                ' With balances switched off, the four balance cells are blank, but the running
                ' balance above has still moved.
                If QSlFilterTemp.schkDisplayMoney Then
                    strRowData = strRowData & getstrBalanceFDC(FEndBal) & Z_     '余额方向
                    strRowData = strRowData & FEndQty & Z_                        '余额数量
                    strRowData = strRowData & VDoubleZeros(FEndBal, FEndQty) & Z_       '数量单价
                    If QSlFilterTemp.schkShowBal0 Then    '正常
                        strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_         '余额金额
                    Else
                        strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                    End If
                Else    '关闭金额
                    strRowData = strRowData & Z_ & Z_ & Z_ & Z_
                End If

                ' Grid row QtyCounts + 1 is the second-to-last tQGl row, always the final period
                ' total; earlier totals are matched by text. The row string built above is
                ' replaced entirely. Debit and credit show quantity and amount totals, the price
                ' cells are blank, and a zero amount shows as an empty cell.
                If lRow = QtyCounts + 1 Or g_DataV.mExp = "   本 期 合 计" Then
                    strRowData = FormatFDate() & Z_ & Z_ & "   本 期 合 计" & Z_
                    strRowData = strRowData & mDeQty & Z_ & Z_            '合计期
                    If g_DeBal = 0 Then                                   '合计期
                        strRowData = strRowData & Z_
                    Else
                        strRowData = strRowData & g_DeBal & Z_            '合计期
                    End If
                    strRowData = strRowData & mCrQty & Z_ & Z_            '合计期
                    If g_CrBal = 0 Then
                        strRowData = strRowData & Z_
                    Else
                        strRowData = strRowData & g_CrBal & Z_            '合计期
                    End If
                    strRowData = strRowData & getstrBalanceFDC(FEndBal) & Z_     '余额方向
                    strRowData = strRowData & FEndQty & Z_                        '余额数量
                    strRowData = strRowData & VDoubleZeros(FEndBal, FEndQty) & Z_       '数量单价
                    If QSlFilterTemp.schkShowBal0 Then    '正常
                        strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_         '余额金额
                    Else
                        strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                    End If
                    clrBack = SetDCLdgColor
                End If
                ' Grid row QtyCounts + 2 is the last tQGl row, the final year-to-date row, which
                ' gets its own background color.
                If lRow = QtyCounts + 2 Or g_DataV.mExp = "   本 年 累 计" Then
                    strRowData = FormatFDate() & Z_ & Z_ & "   本 年 累 计" & Z_
                    strRowData = strRowData & mYtdDeQty & Z_ & Z_            '合计期
                    If g_YtdDeBal = 0 Then                                   '合计期
                        strRowData = strRowData & Z_
                    Else
                        strRowData = strRowData & g_YtdDeBal & Z_            '合计期
                    End If
                    strRowData = strRowData & mYtdCrQty & Z_ & Z_            '合计期
                    If g_YtdCrBal = 0 Then                                   '合计期
                        strRowData = strRowData & Z_
                    Else
                        strRowData = strRowData & g_YtdCrBal & Z_            '合计期
                    End If
                    strRowData = strRowData & getstrBalanceFDC(FEndBal) & Z_     '余额方向
                    strRowData = strRowData & FEndQty & Z_                        '余额数量
                    strRowData = strRowData & VDoubleZeros(FEndBal, FEndQty) & Z_       '数量单价
                    If QSlFilterTemp.schkShowBal0 Then    '正常
                        strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_         '余额金额
                    Else
                        strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                    End If
                    clrBack = SetYTDBalLdgColor
                End If
            End If
        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "14010", "读取数量明细账数据失败。", "")
        End Try
    End Sub
    ''' <summary>
    ''' Opens the voucher ledger for the double-clicked row. Column 2 holds the group name and
    ''' number joined by a hyphen; for example, "记-12" gives group name "记" and number 12. Opening
    ''' and total rows have this cell empty and do nothing. Errors are suppressed by On Error Resume
    ''' Next.
    ''' </summary>
    Private Sub QSldg_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles QSldg.DblClick
        On Error Resume Next
        If QtyCounts = 0 Then Exit Sub          '如果行数为空
        Dim strGroupData As String = Trim(QSldg.Cell(QSldg.Sel.Row, 2).Text)    '日期，组名+编号
        If strGroupData = "" Then Exit Sub
        Dim frmV As frmldgVoucher = getLdgForm(eNoteType.Voucher, "")
        If frmV.Visible Then frmV.Activate() Else frmV.Show()
        Dim strDate As String = Trim(QSldg.Cell(QSldg.Sel.Row, 1).Text)         '日期
        Dim valueDr() As String = strGroupData.Split("-")
        Dim groupNum As Long
        ' strSqlWhere is set only when the part after the hyphen parses as a whole number. The
        ' date cell text is compared with the voucher date formatted as year-month-day, so column
        ' 1 has to show dates in that form.
        If valueDr.Length > 1 AndAlso Long.TryParse(Trim(valueDr(1)), groupNum) Then
            strSqlWhere = " where Format(Voucher.dtDate,'YYYY-mm-dd')='" & CheckSQL(strDate) & "' and Voucher.groupname='" & CheckSQL(valueDr(0).ToString) & "' and Voucher.groupnumber=" & groupNum & ""
        End If
        frmV.LoadVoucherLedger(idsFilter)
    End Sub
    Private Sub QSldg_FillRow(ByVal sender As Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FillRowEvent) Handles QSldg.FillRow
        Try
            ' Header text for the two fixed rows. The empty cells between '|' separators line up
            ' with the merged spans set in SetLdgColMerged.
            If e.lRow = 1 Then
                e.strRowData = "日期|凭证字号|摘要|借方|||贷方|||余额||||" : Exit Sub
            ElseIf e.lRow = 2 Then
                e.strRowData = "|||数量|单价|金额|数量|单价|金额|方向|数量|单价|金额|" : Exit Sub
            End If
            LoadQSldgFillRow(e.lRow, e.strRowData, e.clrBack)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "14004", "读取数量明细账数据失败。", "")
        End Try
    End Sub
    ''' <summary>
    ''' Unit price as amount divided by quantity. If either is zero it returns 0 instead of the
    ''' Infinity or NaN a Double division would give. Example: 160 / 15 ≈ 10.67.
    ''' </summary>
    Private Function VDoubleZeros(ByRef Bal As Double, ByRef Qty As Double) As Double
        If Bal = 0 Or Qty = 0 Then Return 0
        Return Bal / Qty
    End Function
    ''' <summary>
    ''' Reads the filter dialog, builds the period label and a query for distinct account and
    ''' detail-number pairs in QtyBal, then fills dtQtyAcct and the tree. It returns True when at
    ''' least one pair matches.
    ''' </summary>
    Private Function LoadQtySAcct() As Boolean
        Try
            Dim strSqlSelect As String = String.Empty, strSQLAcctCls As String = String.Empty, mDetailNum As String = String.Empty
            Dim mAcctID As String = String.Empty, mAcctName As String = String.Empty, mAcctFullName As String = String.Empty
            Dim strPerYear As String
            Dim d As dlgQSLFilter
            Dim strClsID As String
            Dim beginItemDetailID As String, endItemDetailID As String
            ActiveAcctRow = 0 : Acctblnl = True
            iStartPeriod = "" : iEndPeriod = "" : iStartYear = "" : iEndYear = ""
            d = QSlFilterTemp
            ' Periods are used as calendar months below, through day 1 and DaysInMonth. A period
            ' outside 1–12 therefore throws, which is logged and makes the function return False.
            iStartYear = d.NumUpDoYear1.Value : iEndYear = d.NumUpDoYear2.Value
            iStartPeriod = d.NumUpDoPeriod1.Value : iEndPeriod = d.NumUpDoPeriod2.Value
            strPerYear = "会计期间：" & iStartYear & "年第" & iStartPeriod & "期"
            ' The label names a single period when year and period both match, a period range
            ' within one year when only the year matches, and repeats the end year otherwise. For
            ' example, year Y with periods 1 to 3 gives "会计期间：Y年第1期-3期".
            If iStartYear = iEndYear And iStartPeriod = iEndPeriod Then
                strYearPeriod = strPerYear
            ElseIf iStartYear = iEndYear And iStartPeriod <> iEndPeriod Then
                strYearPeriod = strPerYear & "-" & iEndPeriod & "期"
            Else
                strYearPeriod = strPerYear & "-" & iEndYear & "年第" & iEndPeriod & "期"
            End If
            strSqlSelect = "SELECT distinct QtyBal.AccountID,QtyBal.DetailNumber,Account.Name FROM (QtyBal " & _
                                      " LEFT JOIN Account ON Account.NumberID=QtyBal.AccountID)" & _
                                      " LEFT JOIN V_Vchdate ON (V_Vchdate.fyear=QtyBal.fYear) AND" & _
                                      " (V_Vchdate.period=QtyBal.period)"
            ' Keeps balance periods whose StartDate is on or after the first day of the start
            ' period and whose EndDate is on or before the last day of the end period. For end
            ' period 2, that last day is 28 or 29 depending on the year.
            strSQLAcctCls = " where format(StartDate,'YYYY-MM-dd')>='" & Format(CDate(iStartYear & "-" & iStartPeriod & "-01"), "yyyy-MM-dd") & _
                                "' and  format(EndDate,'YYYY-MM-dd')<='" & Format(CDate(iEndYear & "-" & iEndPeriod & "-" & DateTime.DaysInMonth(CInt(iEndYear), CInt(iEndPeriod))), "yyyy-MM-dd") & "'"
            With d
                If .chkOnlyShowDC.Checked Then strSQLAcctCls = strSQLAcctCls & " and (QtyBal.DebitQty<>0 OR QtyBal.CreditQty<>0 )"
                ' Account bounds are compared as text, and both ends are included.
                If IsEmptyStr(.cbStartAcct.Text) Then Else strSQLAcctCls = strSQLAcctCls & " AND QtyBal.AccountID>= '" & CheckSQL(d.cbStartAcct.Text.Trim) & "'"
                If IsEmptyStr(.cbEndAcct.Text) Then Else strSQLAcctCls = strSQLAcctCls & " AND QtyBal.AccountID<= '" & CheckSQL(d.cbEndAcct.Text.Trim) & "'"
                ' Item filtering applies only when the item option is on. Otherwise, only rows
                ' whose detail number and class are both idsDummy are kept.
                If .chkShowItem.Checked Then
                    strClsID = getStrItemClass(.cbItemClass.Text, "")
                    If strClsID <> idsDummy And strClsID <> idsEmpty Then
                        ' Uses a pattern with a trailing comma when chkBalance_ClsID is True, and
                        ' a plain substring match otherwise.
                        If chkBalance_ClsID() = True Then
                            strSQLAcctCls = strSQLAcctCls & " AND QtyBal.ClsID like '%" & CheckSQL(strClsID) & ",%'"
                        Else
                            strSQLAcctCls = strSQLAcctCls & " AND QtyBal.ClsID like '%" & CheckSQL(strClsID) & "%'"
                        End If
                    End If
                    ' In the ENT_CAS edition, the start and end items select detail-number lists
                    ' through GetItemDetailID, and two different items mean either list matches,
                    ' not a range. Other editions require the detail number to contain the start
                    ' text and also the end text.
                    Select Case g_SoftTag
                        Case SoftEdition.ENT_CAS         '特殊软件
                            beginItemDetailID = GetItemDetailID(strClsID, .cbItemStartID.Text)
                            endItemDetailID = GetItemDetailID(strClsID, .cbItemEndID.Text)
                            If beginItemDetailID <> "" And endItemDetailID <> "" Then
                                If IsEmptyStr(d.cbItemStartID.Text) = False And IsEmptyStr(d.cbItemEndID.Text) = False Then
                                    If d.cbItemStartID.Text = d.cbItemEndID.Text Then
                                        strSQLAcctCls = strSQLAcctCls & " AND QtyBal.DetailNumber in (" & beginItemDetailID & ")"
                                    Else
                                        strSQLAcctCls = strSQLAcctCls & " AND (QtyBal.DetailNumber in (" & beginItemDetailID & ")"
                                        strSQLAcctCls = strSQLAcctCls & " OR QtyBal.DetailNumber in (" & endItemDetailID & "))"
                                    End If
                                ElseIf IsEmptyStr(d.cbItemStartID.Text) = False Then
                                    strSQLAcctCls = strSQLAcctCls & " AND QtyBal.DetailNumber in (" & beginItemDetailID & ")"
                                ElseIf IsEmptyStr(d.cbItemEndID.Text) = False Then
                                    strSQLAcctCls = strSQLAcctCls & " AND QtyBal.DetailNumber in (" & endItemDetailID & ")"
                                End If
                            End If
                        Case Else
                            If IsEmptyStr(d.cbItemStartID.Text) = False Then
                                strSQLAcctCls = strSQLAcctCls & " AND QtyBal.DetailNumber like '%" & CheckSQL(d.cbItemStartID.Text.Trim) & "%'"
                            End If
                            If IsEmptyStr(d.cbItemEndID.Text) = False Then
                                strSQLAcctCls = strSQLAcctCls & " AND QtyBal.DetailNumber like '%" & CheckSQL(d.cbItemEndID.Text.Trim) & "%'"
                            End If
                    End Select
                Else
                    strSQLAcctCls = strSQLAcctCls & " AND QtyBal.DetailNumber= '" & idsDummy & "' and QtyBal.ClsID='" & idsDummy & "'"
                End If
            End With
            strSqlSelect = strSqlSelect & strSQLAcctCls
            dtQtyAcct = SelectRecord(strSqlSelect).Tables(0)
            If dtQtyAcct Is Nothing Then Exit Function
            QAcctCount = dtQtyAcct.Rows.Count
            ' There are three outcomes. No match clears the ledger and returns False. Exactly one
            ' disables all navigation, loads that account here and sets Acctblnl False. Several
            ' fill the tree with one node per row, each tagged with its row index, and leave
            ' loading to the caller.
            If QAcctCount = 0 Then
                InitRefreshLedger() : Return False
            ElseIf QAcctCount = 1 Then
                gMainform.MenuItems.Item("First").Enabled = False
                gMainform.MenuItems.Item("Pre").Enabled = False
                gMainform.MenuItems.Item("Next").Enabled = False
                gMainform.MenuItems.Item("Last").Enabled = False
                QtyNotePrint.ShowFirst = False
                QtyNotePrint.ShowPre = False
                QtyNotePrint.ShowNext = False
                QtyNotePrint.ShowLast = False
                Me.TreeView.Nodes.Clear()
                mAcctID = Trim(VIsDBNulls(dtQtyAcct.Rows(0).Item("AccountID"), 0))
                mAcctName = Trim(VIsDBNulls(dtQtyAcct.Rows(0).Item("Name"), 0))
                mDetailNum = getmDetailNumber(Trim(VIsDBNulls(dtQtyAcct.Rows(0).Item("DetailNumber"), 0)))
                ' Node text is "[account]name", plus " -detail" when the detail number is not
                ' idsEmpty.
                mAcctFullName = "[" & mAcctID & "]" & mAcctName
                If mDetailNum <> idsEmpty Then mAcctFullName = mAcctFullName & " -" & mDetailNum
                Dim childNode As TreeNode = New TreeNode(mAcctFullName)
                Me.TreeView.Nodes.Add(childNode)
                childNode.Tag = 0
                Acctblnl = False
                RefreshLedgerData(childNode.Tag)
                SetLdgFormat()
                Return True
            ElseIf QAcctCount > 1 Then
                Me.TreeView.BeginUpdate()
                Me.TreeView.Nodes.Clear()
                For n As Integer = 0 To QAcctCount - 1
                    mAcctID = Trim(dtQtyAcct.Rows(n).Item("AccountID"))
                    mAcctName = Trim(VIsDBNulls(dtQtyAcct.Rows(n).Item("Name"), 0))
                    mDetailNum = getmDetailNumber(Trim(VIsDBNulls(dtQtyAcct.Rows(n).Item("DetailNumber"), 0)))
                    mAcctFullName = "[" & mAcctID & "]" & mAcctName
                    If mDetailNum <> idsEmpty Then mAcctFullName = mAcctFullName & " -" & mDetailNum
                    Dim childNode As TreeNode = New TreeNode(mAcctFullName)
                    Me.TreeView.Nodes.Add(childNode)
                    childNode.Tag = n
                Next n
                Me.TreeView.EndUpdate()
            End If
            LoadQtySAcct = True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Sets First/Pre/Next/Last on both the main menu and the print toolbar, from the new index and
    ''' the previous one kept in ActiveAcctRow2. With 3 accounts, moving from 1 to 2 enables
    ''' First/Pre and, since 2 is the last, disables Next/Last; moving back to 1 enables Next/Last.
    ''' Row 0 always disables First/Pre and enables Next/Last, and an unchanged index that is not
    ''' the last changes nothing.
    ''' </summary>
    Private Sub RefreshLedger(ByVal mActiveAcctRow As Integer)
        Try
            If mActiveAcctRow < 0 Then Exit Sub
            If QAcctCount = 0 Then Exit Sub
            If mActiveAcctRow = 0 Then
                gMainform.MenuItems.Item("First").Enabled = False
                gMainform.MenuItems.Item("Pre").Enabled = False
                gMainform.MenuItems.Item("Next").Enabled = True
                gMainform.MenuItems.Item("Last").Enabled = True
                QtyNotePrint.ShowFirst = False
                QtyNotePrint.ShowPre = False
                QtyNotePrint.ShowNext = True
                QtyNotePrint.ShowLast = True
            ElseIf mActiveAcctRow < ActiveAcctRow2 Then
                gMainform.MenuItems.Item("Next").Enabled = True
                gMainform.MenuItems.Item("Last").Enabled = True
                QtyNotePrint.ShowNext = True
                QtyNotePrint.ShowLast = True
                If mActiveAcctRow = 0 Then
                    gMainform.MenuItems.Item("First").Enabled = False
                    gMainform.MenuItems.Item("Pre").Enabled = False
                    QtyNotePrint.ShowFirst = False
                    QtyNotePrint.ShowPre = False
                End If
            ElseIf mActiveAcctRow > ActiveAcctRow2 Then
                gMainform.MenuItems.Item("First").Enabled = True
                gMainform.MenuItems.Item("Pre").Enabled = True
                QtyNotePrint.ShowFirst = True
                QtyNotePrint.ShowPre = True
                If mActiveAcctRow = QAcctCount - 1 Then
                    gMainform.MenuItems.Item("Next").Enabled = False
                    gMainform.MenuItems.Item("Last").Enabled = False
                    QtyNotePrint.ShowNext = False
                    QtyNotePrint.ShowLast = False
                End If
            ElseIf mActiveAcctRow = QAcctCount - 1 Then
                gMainform.MenuItems.Item("First").Enabled = True
                gMainform.MenuItems.Item("Pre").Enabled = True
                gMainform.MenuItems.Item("Next").Enabled = False
                gMainform.MenuItems.Item("Last").Enabled = False
                QtyNotePrint.ShowFirst = True
                QtyNotePrint.ShowPre = True
                QtyNotePrint.ShowNext = False
                QtyNotePrint.ShowLast = False
            End If
            ActiveAcctRow2 = mActiveAcctRow
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "14005", "读取数据失败。", "")
        End Try
    End Sub
    ''' <summary>
    ''' Empty state: no account text, all navigation off, an empty tree, and only the two header
    ''' rows in the grid.
    ''' </summary>
    Private Sub InitRefreshLedger()
        QtyNotePrint.AcctMSG = ""
        gMainform.MenuItems.Item("First").Enabled = False
        gMainform.MenuItems.Item("Pre").Enabled = False
        gMainform.MenuItems.Item("Next").Enabled = False
        gMainform.MenuItems.Item("Last").Enabled = False
        QtyNotePrint.ShowFirst = False
        QtyNotePrint.ShowPre = False
        QtyNotePrint.ShowNext = False
        QtyNotePrint.ShowLast = False
        Me.TreeView.Nodes.Clear()
        QtyCounts = 0
        QSldg.Face.Rows = 2
    End Sub
    ''' <summary>
    ''' Rebuilds QtyBalTemp for the account at ActiveAcctRow and reloads it into tQGl; the argument
    ''' only drives the button states. The grid and print code rely on the uid order: opening
    ''' balance first, then for each period with vouchers its rows, a period total and a year total,
    ''' so the last two rows are always totals.
    ''' </summary>
    Private Sub RefreshLedgerData(ByVal mActiveAcctRow As Integer)
        If Acctblnl Then RefreshLedger(mActiveAcctRow)
        If QAcctCount = 0 Then Exit Sub
        ' These lines run before the Try, so an index outside dtQtyAcct raises to the caller's
        ' handler.
        Dim mAcctId As String = Trim(dtQtyAcct.Rows(ActiveAcctRow).Item("AccountID"))
        Dim mDetailNum As String = Trim(VIsDBNulls(dtQtyAcct.Rows(ActiveAcctRow).Item("DetailNumber"), 0))
        Dim strSqlSelect As String, AcctCode As String, iStartDate As Date, strVchSql As String
        Dim iCnt As Integer = 1, lYear As Integer, Periods As Integer = 0, AcctName As String, lCyID As String, lAcctID As String
        Dim dtTmp As DataTable, iStartDays As Integer, AcctExplain As String
        Dim strUnit As String = String.Empty
        Dim queryExpectToExcel As String, Y As Integer, intPeriod As Integer
        Dim strPeriodDays As Date
        Dim mdr() As Data.DataRow
        Dim f As Integer, dtYear As Integer
        Try
            strVchSql = strSqlVch
            Dim where As String

            ' Date window from the first day of the start period to the last day of the end
            ' period, the same bounds as the account query.
            where = " where format(dtdate,'YYYY-MM-dd')>='" & Format(CDate(iStartYear & "-" & iStartPeriod & "-01"), "yyyy-MM-dd") & _
                "' and  format(dtdate,'YYYY-MM-dd')<='" & Format(CDate(iEndYear & "-" & iEndPeriod & "-" & DateTime.DaysInMonth(CInt(iEndYear), CInt(iEndPeriod))), "yyyy-MM-dd") & "'"
            ' Special editions match the detail number exactly. Others keep the part before the
            ' first comma and match it followed by a comma; for example, "A01,B02" becomes like
            ' '%A01,%'.
            If mDetailNum <> idsDummy And mDetailNum <> idsEmpty Then
                Select Case g_SoftTag
                    Case SoftEdition.OBTARIA, SoftEdition.ENT_CAS, SoftEdition.eSCM, SoftEdition.ZALNELIN, SoftEdition.DALVORIA  '特殊软件
                        where = where & " And DetailNumber='" & CheckSQL(mDetailNum) & "'"
                    Case Else
                        If InStr(mDetailNum, ",") > 0 Then
                            mDetailNum = mDetailNum.Split(",".ToCharArray)(0)
                        End If
                        where = where & " And DetailNumber like '%" & CheckSQL(mDetailNum) & ",%'"
                End Select
            End If
            where = where & " AND AccountID='" & CheckSQL(mAcctId) & "' Order By Dtdate,groupname,groupnumber  "
            strSqlSelect = strVchSql & where
            QtyCounts = 0 : QSldg.Face.Rows = 2
            ' QtyBalTemp holds one account at a time. It is emptied on every load and again when
            ' the form closes.
            If Not ExecuteAccess("delete from QtyBalTemp", True) Then Exit Sub
            dtTmp = SelectRecord(strSqlSelect).Tables(0)
            ' Pads the start period to two digits, for example "3" to "03", before it is built
            ' into the date strings below.
            If iStartPeriod.Length < 2 Then iStartPeriod = "0" & iStartPeriod
            If dtTmp Is Nothing Then Exit Sub
            ' No vouchers in range. Three placeholder rows (opening, period total, year total)
            ' with zero amounts and uids 2, 3 and 4 are inserted, dated the first and last day of
            ' the start period. They still give the grid and print code the first and last rows
            ' they expect.
            If dtTmp.Rows.Count = 0 Then     '如果当期返回值为零时,取期初数
                iStartDate = CDate(iStartYear & "-" & iStartPeriod & "-01")
                iStartDays = DateTime.DaysInMonth(CInt(iStartYear), CInt(iStartPeriod))
                strPeriodDays = CDate(iStartYear & "-" & iStartPeriod & "-" & iStartDays)
                iCnt = iCnt + 1
                ' Values are positional in QtyBalTemp's column order: uid, period, date, group
                ' name, group number, currency, explanation, account, debit, credit, quantity,
                ' unit, rate, foreign amount, detail number.
                If Not ExecuteAccess("insert into qtybaltemp values(" & iCnt & "," & iStartPeriod & ",'" & iStartDate & "','',0,'','   期 初 余 额','" & CheckSQL(mAcctId) & "',0,0,0,'',0,0,'" & CheckSQL(mDetailNum) & "')", True) Then Exit Sub
                iCnt = iCnt + 1
                If Not ExecuteAccess("insert into qtybaltemp values(" & iCnt & "," & iStartPeriod & ",'" & strPeriodDays & "','',0,'','   本 期 合 计','" & CheckSQL(mAcctId) & "',0,0,0,'',0,0,'" & CheckSQL(mDetailNum) & "')", True) Then Exit Sub
                iCnt = iCnt + 1
                If Not ExecuteAccess("insert into qtybaltemp values(" & iCnt & "," & iStartPeriod & ",'" & strPeriodDays & "','',0,'','   本 年 累 计','" & CheckSQL(mAcctId) & "',0,0,0,'',0,0,'" & CheckSQL(mDetailNum) & "')", True) Then Exit Sub
            Else
                '期初余额
                intPeriod = dtTmp.Rows.Item(0).Item("Period")
                ' The opening row (uid 1) takes its year, period and currency from the first
                ' voucher row and is dated the first day of that period.
                lYear = dtTmp.Rows.Item(0).Item("Fyear")
                lCyID = dtTmp.Rows.Item(0).Item("CurrencyID")
                iStartDate = CDate(lYear & "-" & intPeriod & "-01")
                If Not ExecuteAccess("insert into qtybaltemp values(" & iCnt & "," & intPeriod & ",'" & iStartDate & "','',0,'" & CheckSQL(lCyID) & "','   期 初 余 额','" & CheckSQL(mAcctId) & "',0,0,0,'',0,0,'" & CheckSQL(mDetailNum) & "')", True) Then Exit Sub
                '本期期间
                If dtVchDate Is Nothing Then Exit Sub
                If dtVchDate.Rows.Count = 0 Then Exit Sub
                queryExpectToExcel = String.Empty
                ' Vouchers are grouped by walking the year and period rows of dtVchDate in table
                ' order. Periods with no vouchers get no total rows, and voucher rows whose period
                ' is not in dtVchDate are not copied.
                For f = 0 To dtVchDate.Rows.Count - 1
                    dtYear = dtVchDate.Rows.Item(f).Item("FYear") : Periods = dtVchDate.Rows.Item(f).Item("Period")
                    mdr = dtTmp.Select("FYear='" & dtYear & "' and Period='" & Periods & "'")
                    If mdr IsNot Nothing Then
                        If mdr.Length > 0 Then
                            For Y = 0 To mdr.Length - 1
                                iCnt = iCnt + 1 : intPeriod = mdr(Y).Item("period") : lYear = mdr(Y).Item("Fyear")
                                AcctName = VIsDBNulls(mdr(Y).Item("Explanation"), 0) : lAcctID = VIsDBNulls(mdr(Y).Item("AccountID"), 0)
                                strUnit = VIsDBNulls(mdr(Y).Item("Unit"), 0)
                                ' An empty explanation is replaced by getExplanation for the
                                ' voucher and account.
                                If AcctName = "" Then
                                    AcctExplain = getExplanation(VIsDBNulls(mdr(Y).Item("VoucherID"), 0), lAcctID)        '如果未找到使用
                                Else
                                    AcctExplain = AcctName
                                End If
                                ' queryExpectToExcel keeps the detail number of the latest voucher
                                ' row and is also written into the total rows that follow. It is
                                ' only set when mDetailNum is not idsDummy.
                                If mDetailNum <> idsDummy Then
                                    queryExpectToExcel = VIsDBNulls(mdr(Y).Item("DetailNumber"), 0)          '保存数量明细账编号
                                End If
                                ' A failed insert stops this period's rows, but the total rows
                                ' below are still attempted.
                                If Not ExecuteAccess("insert into  QtyBalTemp values (" & iCnt & "," & intPeriod & ",'" & mdr(Y).Item("dtdate") & "','" & _
                                    CheckSQL(VIsDBNulls(mdr(Y).Item("groupname"), 0)) & "'," & mdr(Y).Item("groupnumber") & "," & "'" & CheckSQL(VIsDBNulls(mdr(Y).Item("CurrencyID"), 0)) & "','" & _
                                    CheckSQL(AcctExplain) & "','" & CheckSQL(lAcctID) & "'," & VIsDBNulls(mdr(Y).Item("DebitTotal"), 1) & "," & _
                                    VIsDBNulls(mdr(Y).Item("CreditTotal"), 1) & "," & "" & VIsDBNulls(mdr(Y).Item("Quantity"), 1) & _
                                    ",'" & CheckSQL(strUnit) & "'," & VIsDBNulls(mdr(Y).Item("ExchangeRate"), 1) & "," & _
                                    VIsDBNulls(mdr(Y).Item("Amountfor"), 1) & ",'" & CheckSQL(queryExpectToExcel) & "')", True) Then Exit For
                                ' After the loop, strPeriodDays is the last day of the period, and
                                ' it dates both total rows.
                                iStartDays = DateTime.DaysInMonth(lYear, intPeriod)                  '获取天数
                                strPeriodDays = CDate(lYear & "-" & intPeriod & "-" & iStartDays)
                            Next
                            ' The period-total and year-total rows come right after the period's
                            ' vouchers, so uid order places them correctly. Their amounts are zero
                            ' here and are filled from the running totals when displayed or
                            ' printed.
                            iCnt = iCnt + 1
                            If Not ExecuteAccess("insert into qtybaltemp values(" & iCnt & "," & intPeriod & ",'" & strPeriodDays & "','',0,'" & _
                                CheckSQL(lCyID) & "','   本 期 合 计','" & CheckSQL(mAcctId) & "',0,0,0,'',0,0,'" & CheckSQL(queryExpectToExcel) & "')", True) Then Exit Sub

                            iCnt = iCnt + 1
                            If Not ExecuteAccess("insert into qtybaltemp values(" & iCnt & "," & intPeriod & ",'" & strPeriodDays & "','',0,'" & _
                                        CheckSQL(lCyID) & "','   本 年 累 计','" & CheckSQL(mAcctId) & "',0,0,0,'',0,0,'" & CheckSQL(queryExpectToExcel) & "')", True) Then Exit Sub
                        End If
                        mdr = Nothing
                    End If
                Next
            End If
            AcctCode = String.Empty
            ' uid order restores the insertion order.
            tQGl = SelectRecord("select  *  from QtyBalTemp order by uid").Tables(0)
            If tQGl IsNot Nothing Then
                QtyCounts = tQGl.Rows.Count
                If QtyCounts = 0 Then Exit Sub
                ' Two header rows plus one grid row per temp row.
                QSldg.Face.Rows = QtyCounts + 2
                g_DataV.mDetailID = Trim(VIsDBNulls(dtQtyAcct.Rows(ActiveAcctRow).Item("DetailNumber"), 0))
                AcctCode = "科目代码：[" & VIsDBNulls(tQGl.Rows(0).Item("AccountID"), 0) & "]" & GetAccountFullName(VIsDBNulls(tQGl.Rows(0).Item("AccountID"), 0))
                If g_DataV.mDetailID <> idsEmpty And g_DataV.mDetailID <> idsDummy Then
                    AcctCode = AcctCode & " -" & getmDetailNumber("")
                End If
            End If
            ' strUnit is the unit of the last voucher row copied. With no vouchers it is empty,
            ' and only the period label is shown.
            If strUnit = "" Then QtyNotePrint.MSG1 = strYearPeriod Else QtyNotePrint.MSG1 = strYearPeriod & vbCrLf & "计量单位：" & strUnit
            QtyNotePrint.AcctMSG = AcctCode
            Me.Text = "数量金额明细账 - " & AcctCode
            If dtTmp IsNot Nothing Then dtTmp = Nothing
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "14007", "加载数据出错。", "")
        End Try
    End Sub
    ''' <summary>
    ''' Sets 13 columns with widths in multiples of the current font size, so a larger ledger font
    ''' gives wider columns on reset. The first three columns are kept fixed.
    ''' </summary>
    Private Sub InitLdgColWidth() '预设列宽
        Try
            With QSldg
                Dim sldgSize As Single = .Font.Size
                .Face.Cols = 13
                .Col(1).Width = 8 * sldgSize
                .Col(2).Width = 10 * sldgSize
                .Col(3).Width = 15 * sldgSize
                .Col(4).Width = 8 * sldgSize
                .Col(5).Width = 8 * sldgSize
                .Col(6).Width = 8 * sldgSize
                .Col(7).Width = 8 * sldgSize
                .Col(8).Width = 8 * sldgSize
                .Col(9).Width = 8 * sldgSize
                .Col(10).Width = 4 * sldgSize
                .Col(11).Width = 8 * sldgSize
                .Col(12).Width = 8 * sldgSize
                .Col(13).Width = 8 * sldgSize
                .Face.FixedCols = 3
                .Face.ForceRefresh()
            End With
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "14008", "预设列宽出错。", "")
        End Try
    End Sub
    Private Sub SetLdgFormat()
        Try
            With QSldg
                .Face.PrefixHeight = 0.0#
                .Face.Switch(LEDGER50Lib.E_LDG_LdgFlag.LDG_FLAG_FS_LINK_BACKSOLID) = True
                .Face.Switch(LEDGER50Lib.E_LDG_LdgFlag.LDG_FLAG_FS_EXPLORER) = False
                .Face.Switch(LEDGER50Lib.E_LDG_LdgFlag.LDG_FLAG_FS_CELL_UNSEL) = True
                Dim strQty As String = String.Empty, strAmt As String = String.Empty
                ' Decimal places for quantity columns (0–8) and price columns (0–10) come from the
                ' filter. Each format has positive, negative and zero sections, and the zero
                ' section is a space, so zeros show blank. For example, 2 gives "0.00;-0.00; ",
                ' showing 1.5 as 1.50 and 0 as blank; a value outside the listed range leaves the
                ' format empty.
                Select Case QSlFilterTemp.NumUpDoQty.Value
                    Case 0 : strQty = "0;-0; "
                    Case 1 : strQty = "0.0;-0.0; "
                    Case 2 : strQty = "0.00;-0.00; "
                    Case 3 : strQty = "0.000;-0.000; "
                    Case 4 : strQty = "0.0000;-0.0000; "
                    Case 5 : strQty = "0.00000;-0.00000; "
                    Case 6 : strQty = "0.000000;-0.000000; "
                    Case 7 : strQty = "0.0000000;-0.0000000; "
                    Case 8 : strQty = "0.00000000;-0.00000000; "
                End Select
                Select Case QSlFilterTemp.NumUpDoPrice.Value
                    Case 0 : strAmt = "#,##0;-#,##0; "
                    Case 1 : strAmt = "#,##0.0;-#,##0.0; "
                    Case 2 : strAmt = "#,##0.00;-#,##0.00; "
                    Case 3 : strAmt = "#,##0.000;-#,##0.000; "
                    Case 4 : strAmt = "#,##0.0000;-#,##0.0000; "
                    Case 5 : strAmt = "#,##0.00000;-#,##0.00000; "
                    Case 6 : strAmt = "#,##0.000000;-#,##0.000000; "
                    Case 7 : strAmt = "#,##0.0000000;-#,##0.0000000; "
                    Case 8 : strAmt = "#,##0.00000000;-#,##0.00000000; "
                    Case 9 : strAmt = "#,##0.000000000;-#,##0.000000000; "
                    Case 10 : strAmt = "#,##0.0000000000;-#,##0.0000000000; "
                End Select
                ' Column roles: 4, 7 and 11 are quantities; 5, 8 and 12 are prices; 6, 9 and 13
                ' are amounts using idsCurFmt; 10 is the centered balance direction.
                .Col(4).Format = strQty : .Col(4).Align = LEDGER50Lib.E_LDG_Align.LDG_ALIGN_RIGHT
                .Col(5).Format = strAmt : .Col(5).Align = LEDGER50Lib.E_LDG_Align.LDG_ALIGN_RIGHT
                .Col(6).Format = idsCurFmt : .Col(6).Align = LEDGER50Lib.E_LDG_Align.LDG_ALIGN_RIGHT
                .Col(7).Format = strQty : .Col(7).Align = LEDGER50Lib.E_LDG_Align.LDG_ALIGN_RIGHT
                .Col(8).Format = strAmt : .Col(8).Align = LEDGER50Lib.E_LDG_Align.LDG_ALIGN_RIGHT
                .Col(9).Format = idsCurFmt : .Col(9).Align = LEDGER50Lib.E_LDG_Align.LDG_ALIGN_RIGHT
                .Col(10).Align = LEDGER50Lib.E_LDG_Align.LDG_ALIGN_CENTER
                .Col(11).Format = strQty : .Col(11).Align = LEDGER50Lib.E_LDG_Align.LDG_ALIGN_RIGHT
                .Col(12).Format = strAmt : .Col(12).Align = LEDGER50Lib.E_LDG_Align.LDG_ALIGN_RIGHT
                .Col(13).Format = idsCurFmt : .Col(13).Align = LEDGER50Lib.E_LDG_Align.LDG_ALIGN_RIGHT
                .Face.ForceRefresh()
            End With
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "14009", "设置格式出错。", "")
        End Try
    End Sub
    ''' <summary>
    ''' Formats each cell value with VB's Format and the column format string set in SetLdgFormat.
    ''' </summary>
    Private Sub QSldg_FormatValue(ByVal sender As Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FormatValueEvent) Handles QSldg.FormatValue
        e.strResult = Format(e.varValue, e.strFormat)
    End Sub
    ''' <summary>
    ''' Node tags are dtQtyAcct row indexes set in LoadQtySAcct. Errors are suppressed by On Error
    ''' Resume Next.
    ''' </summary>
    Private Sub TreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView.AfterSelect
        On Error Resume Next
        ActiveAcctRow = e.Node.Tag
        RefreshLedgerData(ActiveAcctRow)
    End Sub

    ''' <summary>
    ''' Switches the shared main menu to this ledger's menu set whenever the form gets focus.
    ''' </summary>
    Private Sub frmQtySLdg_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        gMainform.ChangeMenuState(MenuState.QtySubLdg)
    End Sub

    ''' <summary>
    ''' Restores the main menu, detaches the menu handler added in Load and empties QtyBalTemp.
    ''' </summary>
    Private Sub frmQtySLdg_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        gMainform.ChangeMenuState(MenuState.MainFormActive)
        RemoveHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
        ExecuteAccess("delete from QtyBalTemp", True)
    End Sub

End Class
