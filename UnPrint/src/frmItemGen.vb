Option Explicit On
Imports LEDGER50Lib.E_LDG_LdgFlag
Imports LEDGER50Lib.E_LDG_Align
Imports System.Windows.Forms

Public Class frmItemGen
    Inherits frmCommon

    ''' <summary>
    ''' Currency layout taken from the filter's currency list. glTypeAllCy and glTypeBaseCy give the
    ''' 10-column single-amount layout, glTypeForCy gives the 13-column original-plus-base layout,
    ''' and glTypeAllCyMoreCol gives the per-currency layout. Column count, merges, formats, header
    ''' text and row text all branch on this value.
    ''' </summary>
    Private iCyMode As Integer                         '币别模式
    ''' <summary>
    ''' Offset of the amount blocks in the per-currency layout. Block columns start at 1 + FirstCol,
    ''' so with FirstCol 4 the first amount column is 5.
    ''' </summary>
    Private FirstCol As Long = 4 '前三列固定为凭证号、摘要常量

    ''' <summary>
    ''' Row count of GLApp.getdtCy at load time. It sets how many amount columns each block gets in
    ''' the per-currency layout.
    ''' </summary>
    Private tCyCount As Integer                        ' 所有币别数
    ''' <summary>
    ''' Row count of tItemGen once the worker finishes. The grid shows IGenCounts + 2 rows, the
    ''' extra two being the fixed header rows, and 0 means there is nothing to show, click or print.
    ''' </summary>
    Private IGenCounts As Integer                      '总账行数
    ''' <summary>
    ''' One element per grid data row, at index ledger row − 3. CurrRow is the row's position inside
    ''' its account/item group, which decides whether it is the opening, period-total or year-total
    ''' line.
    ''' </summary>
    Private tFind() As tpFindStruct                    '定位记录数组
    ''' <summary>
    ''' Position within its group of the row being filled or printed, copied from tFind. (lCurrRow −
    ''' 1) Mod 2 gives −1 for position 0, then 0 and 1 alternating.
    ''' </summary>
    Private lCurrRow As Long                           '当前行数
    ''' <summary>
    ''' Built by RefreshLedger, pushed to the print toolbar, and returned again for the
    ''' "PeriodRange" print key; strCy plays the same part for "CyName".
    ''' </summary>
    Private strYearPeriod As String                    '设置导航条年期间
    Private strCy As String                            '设置导航条币别
    ''' <summary>
    ''' Sorted by DetailNumber, AccountID, FYear, Period. A group covering n periods holds 2n + 1
    ''' rows, because RefreshLedger inserts extra copies of each period row.
    ''' </summary>
    Private tItemGen As DataTable                   '项目总账数据集
    Friend ItemGlFltTemp As dlgItemGenFilter             '筛选条件窗口
    ''' <summary>
    ''' One row per account/item group with FRowCount, the number of distinct periods in the group,
    ''' in the same order as tItemGen. Print-by-account indexes it with the record number.
    ''' </summary>
    Private dtsn As DataTable     '查找所需的对应列数(multi-col)
    ''' <summary>
    ''' Distinct detail numbers of the ledger data. Print-by-item indexes it with the record number.
    ''' </summary>
    Private dtsnTemp As DataTable
    Private mBegDays As Integer = 1                    '期初日
    Private mEndDays As Integer                        '期末日
    ''' <summary>
    ''' Kept from the last item-mode QueryRecordCounts call. QueryData uses it to place carry lines
    ''' at page breaks with the same page size.
    ''' </summary>
    Private mPerEntrys As Integer                      '每页分录数
    ''' <summary>
    ''' Text " - [detail] name" appended to the account name on opening lines.
    ''' </summary>
    Private mStrDetail As String = String.Empty                    '明细帐名
    Private mItemClsName As String = String.Empty  '项目类型名称

    Public Sub New(ByVal frmItemGenFlt As Form)
        MyBase.New()
        InitializeComponent()
        ' DirectCast throws InvalidCastException unless the passed form is a dlgItemGenFilter. The
        ' same dialog instance lives as long as this form, and its control values are read again
        ' on every rebuild.
        ItemGlFltTemp = DirectCast(frmItemGenFlt, dlgItemGenFilter)
    End Sub

    '工具栏设置
    Private Sub LdgGenFilter()
        ' Cancelling keeps the ledger and data already loaded.
        If Not ItemGlFltTemp.ShowDialog() = DialogResult.OK Then Return
        LoadRefreshItemGenLdg()
        ' Row 3 is the first data row, below the two fixed header rows.
        ItemGenLdg.Sel.Row = 3
    End Sub

    '工具栏按钮
    Private Sub NotePrint1_BottonClick(ByVal btn As UnPrint.ButtonValue) Handles IGenNotePrint.BottonClick
        Try
            ' Refresh only repaints from data already in memory; only Filter runs the database
            ' queries again.
            Select Case btn
                Case ButtonValue.Filter '设置总账筛选条件
                    LdgGenFilter()
                Case ButtonValue.Refresh '刷新
                    ItemGenLdg.Face.ForceRefresh()
                Case ButtonValue.Exit '退出
                    Me.Close()
            End Select
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "30001", "工具箱加载错误。", "信息提示")
        End Try
    End Sub

    '设置每页分录数,总页数
    Private Function getGlItemRecord(ByRef iPerEntrys As Integer) As Long()
        Dim lngGlRecord As Long() '返回的总页数
        Dim C1 As Integer  ' tempDataView 行数
        Dim rows() As DataRow
        Try

            ' A one-element array holding 0 is returned for every "nothing loaded" case, so the
            ' print control always receives an array.
            ReDim lngGlRecord(0)
            lngGlRecord(0) = 0
            If IGenCounts = 0 Then Return lngGlRecord '没有被选科目
            If tItemGen Is Nothing Then Return lngGlRecord '没有被选科目
            If dtsn Is Nothing Then Return lngGlRecord
            If dtsn.Rows.Count = 0 Then Return lngGlRecord
            If dtsnTemp Is Nothing Then Return lngGlRecord
            If dtsnTemp.Rows.Count = 0 Then Return lngGlRecord
            ' One value per distinct detail number. Each value is what getPrevNextEntrys derives
            ' from that item's tItemGen row count and the entries per page.
            ReDim lngGlRecord(dtsnTemp.Rows.Count - 1)
            For C1 = 0 To dtsnTemp.Rows.Count - 1
                rows = tItemGen.Select("DetailNumber='" & dtsnTemp.Rows(C1)("DetailNumber") & "'")
                If rows Is Nothing Then Return lngGlRecord
                ' A detail with no matching rows returns the array as filled so far, and the
                ' remaining slots stay 0.
                If rows.Length = 0 Then Return lngGlRecord
                lngGlRecord(C1) = getPrevNextEntrys(rows.Length, iPerEntrys)
            Next
            Return lngGlRecord
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            ' Any exception from Select or getPrevNextEntrys is logged and yields Nothing instead
            ' of an array.
            Return Nothing
        End Try
    End Function
    '获取每个科目的总页数
    Private Function getGlAcctRecord() As Long()
        Dim lngGlRecord As Long() '返回的总页数
        Dim C1 As Integer  ' tempDataView 行数
        Dim rows() As DataRow
        Try

            ReDim lngGlRecord(0)
            lngGlRecord(0) = 0
            If IGenCounts = 0 Then Return lngGlRecord '没有被选科目
            If tItemGen Is Nothing Then Return lngGlRecord '没有被选科目
            If dtsn Is Nothing Then Return lngGlRecord
            If dtsn.Rows.Count = 0 Then Return lngGlRecord
            If dtsnTemp Is Nothing Then Return lngGlRecord
            If dtsnTemp.Rows.Count = 0 Then Return lngGlRecord
            ' One value per account/item group in dtsn: the raw tItemGen row count. For example, a
            ' group covering two periods gives 2·2 + 1 = 5 rows: opening, then a period line and a
            ' year line for each period.
            ReDim lngGlRecord(dtsn.Rows.Count - 1)
            For C1 = 0 To dtsn.Rows.Count - 1
                rows = tItemGen.Select("AccountID='" & dtsn.Rows(C1)("AccountID") & "' And DetailNumber='" & dtsn.Rows(C1)("DetailNumber") & "'")
                If rows Is Nothing Then Return lngGlRecord
                If rows.Length = 0 Then Return lngGlRecord
                lngGlRecord(C1) = rows.Length
            Next
            Return lngGlRecord
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            Return Nothing
        End Try
    End Function
    'NotePrint 日期导航条
    Private Sub NotePrint1_QueryDate(ByRef BeginDate As Date, ByRef EndDate As Date) Handles IGenNotePrint.QueryDate
        ' With no data the dates passed in stay as the caller set them.
        If IGenCounts = 0 Then Return
        If tItemGen IsNot Nothing Then
            Dim minYP As Integer = Integer.MaxValue
            Dim maxYP As Integer = Integer.MinValue
            For Each dr As DataRow In tItemGen.Rows
                ' Year and period are packed as year·100 + period so a single integer comparison
                ' orders them. Year Y period 11 becomes Y·100 + 11, and \ 100 and Mod 100 split it
                ' back.
                Dim yp As Integer = CInt(dr("FYear")) * 100 + CInt(dr("Period"))
                If yp < minYP Then minYP = yp
                If yp > maxYP Then maxYP = yp
            Next
            ' The range runs from day 1 of the earliest period to the last day of the latest,
            ' treating each period as a calendar month. DateTime.DaysInMonth throws for a period
            ' outside 1 to 12, and CDate parses the built text with the current culture.
            BeginDate = CDate((minYP \ 100) & "-" & (minYP Mod 100) & "-" & "01")
            Dim lyear As Integer = maxYP \ 100
            Dim lPeriod As Integer = maxYP Mod 100
            EndDate = CDate(lyear & "-" & lPeriod & "-" & DateTime.DaysInMonth(lyear, lPeriod))
        End If
    End Sub
    '返回记录数
    Private Sub NotePrint1_QueryRecordCounts(ByRef rCounts() As Long, ByVal PerEntrys As Integer) Handles IGenNotePrint.QueryRecordCounts
        ' By-account printing gives one record per account/item group (dtsn rows), otherwise one
        ' record per detail number (dtsnTemp rows). GetBalanceRecord indexes the matching table
        ' with the same record number, so both methods must agree on the mode.
        If ItemGlFltTemp.schkPrintByPage Then ' 按科目打印
            rCounts = getGlAcctRecord() '取得总页数
            If Not dtsn Is Nothing Then
                If dtsn.Rows.Count = 0 Then Return
                Dim j, i As Integer
                Dim n As Integer = 0
                For i = 0 To dtsn.Rows.Count - 1
                    ' Each group takes 2·FRowCount + 1 slots because the inner loop runs 0 To k
                    ' inclusive. CurrRow therefore restarts at 0 for each group, the same layout
                    ' RefreshLedger built.
                    Dim k As Integer = 2 * Convert.ToInt32(GLApp.VIsDBNulls(dtsn.Rows(i)("FRowCount"), 1))
                    For j = 0 To k
                        ' Keeps n inside tFind, which RefreshLedger sized to IGenCounts + 2
                        ' elements.
                        If n <= IGenCounts Then tFind(n).CurrRow = j
                        n = n + 1
                    Next
                Next
            End If
        Else
            rCounts = getGlItemRecord(PerEntrys) '取得总页数
            ' Stored so QueryData locates page breaks with the page size the record counts were
            ' computed for.
            mPerEntrys = PerEntrys
        End If
    End Sub

    ' 获取某一笔分录的数据源记录
    Private Sub GetBalanceRecord(ByRef EntryNo As Integer, ByRef RecordNo As Integer)
        Dim vRs() As DataRow
        Dim drsn As DataRow
        Try
            ' EntryNo is a 0-based index into the rows of one record, and RecordNo selects the
            ' record. On the early returns g_DataV is not touched, so fields printed next still
            ' hold the previous record's values.
            If EntryNo < 0 Then Return
            If tItemGen Is Nothing Then Return
            If dtsn Is Nothing Then Return
            If tItemGen.Rows.Count = 0 Then Return
            ' AccountID comes from dtsn in both modes; in item mode only the detail number selects
            ' the rows.
            g_DataV.mAcctID = CStr(GLApp.VIsDBNulls(dtsn.Rows(RecordNo)("AccountID"), 0))
            If ItemGlFltTemp.schkPrintByPage Then
                g_DataV.mDetailID = CStr(GLApp.VIsDBNulls(dtsn.Rows(RecordNo)("DetailNumber"), 0))
                vRs = tItemGen.Select("AccountID='" & g_DataV.mAcctID & "' and DetailNumber='" & g_DataV.mDetailID & "'")
            Else
                g_DataV.mDetailID = CStr(GLApp.VIsDBNulls(dtsnTemp.Rows(RecordNo)("DetailNumber"), 0))
                vRs = tItemGen.Select("DetailNumber='" & g_DataV.mDetailID & "'")
            End If
            If vRs IsNot Nothing Then
                If vRs.Length = 0 Then Return
                ' An EntryNo past the last row of the record raises IndexOutOfRangeException,
                ' which the Catch only logs.
                drsn = vRs(EntryNo)
                g_DataV.mYear = CInt(GLApp.VIsDBNulls(drsn("FYear"), 1))
                g_DataV.mPeriod = CInt(GLApp.VIsDBNulls(drsn("Period"), 1))
                g_DataV.mAcctName = GLApp.getAcctIDName(g_DataV.mAcctID, "")
                g_DataV.mFullName = CStr(GLApp.VIsDBNulls(drsn("FullName"), 0))
                ' Overwrites the detail number with the row's own value, which equals the filter
                ' key used above.
                g_DataV.mDetailID = CStr(GLApp.VIsDBNulls(drsn("DetailNumber"), 0))
                g_DataV.mBegBal = CDbl(GLApp.VIsDBNulls(drsn("BeginBalance"), 1))
                g_DataV.mEndBal = CDbl(GLApp.VIsDBNulls(drsn("EndBalance"), 1))
                g_DataV.mCyID = CStr(GLApp.VIsDBNulls(drsn("CurrencyID"), 0))
                g_DataV.mDebit = CDbl(GLApp.VIsDBNulls(drsn("Debit"), 1))
                g_DataV.mCredit = CDbl(GLApp.VIsDBNulls(drsn("Credit"), 1))
                g_DataV.mYTDDebitBal = CDbl(GLApp.VIsDBNulls(drsn("YTDDebit"), 1))
                g_DataV.mYTDCreditBal = CDbl(GLApp.VIsDBNulls(drsn("YTDCredit"), 1))
            End If
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
        End Try
    End Sub
    '设置上页,下页取数条件
    Private Sub getPrevNextQueryData(ByRef mszKey As String, ByRef mszText As String)
        '其他数据置空
        If mszKey = "Acct" Or mszKey = "AcctName" Or mszKey = "AcctNumber" Then mszText = ""
        ' Fills the amount fields of a carry line at a page break. The row role comes from
        ' lCurrRow as left by the previous QueryData call, so the carried figures are those of the
        ' last entry printed. Keys not listed leave mszText as it was, except the account keys
        ' blanked just above.
        Select Case (lCurrRow - 1) Mod 2 '每笔分录三行，第一行为期初，第二行为本期累计，第三行为本年累计
            Case -1          '第一行 期初
                Select Case mszKey
                    Case "Balance"
                        mszText = GLApp.Nes(g_DataV.mBegBal)
                        ' In original-currency mode this key prints the base-currency value
                        ' g_BegBalB, the same figure the screen shows in the base column.
                        If iCyMode = glTypeForCy Then mszText = GLApp.Nes(g_BegBalB)
                    Case "BalanceFor"
                        mszText = GLApp.Nes(g_DataV.mBegBal) '明细帐余额只给RUN用，不会在这用到,不在这处理
                    Case "DC"
                        mszText = getstrBalanceFDC(g_DataV.mBegBal)
                    Case "Debit", "Credit", "DebitFor", "CreditFor"
                        ' The opening line has no movement, so every debit and credit field prints
                        ' 0.
                        mszText = CStr(0)
                End Select
            Case 0         '第二行 本期累计
                Select Case mszKey
                    Case "Balance"
                        mszText = GLApp.Nes(g_DataV.mEndBal)
                        If iCyMode = glTypeForCy Then mszText = GLApp.Nes(g_EndBalB)
                    Case "BalanceFor"
                        mszText = GLApp.Nes(g_DataV.mEndBal) '明细帐余额只给RUN用，不会在这用到,不在这处理
                    Case "DC"
                        mszText = getstrBalanceFDC(g_DataV.mEndBal)
                    Case "Debit"
                        mszText = GLApp.Nes(g_DataV.mDebit)
                        ' The base-currency movement globals are assigned as they are, without
                        ' GLApp.Nes.
                        If iCyMode = glTypeForCy Then mszText = g_DeBalB
                    Case "DebitFor"
                        mszText = GLApp.Nes(g_DataV.mDebit) '明细帐余额只给RUN用，不会在这用到,不在这处理
                    Case "Credit"
                        mszText = GLApp.Nes(g_DataV.mCredit)
                        If iCyMode = glTypeForCy Then mszText = g_CrBalB
                    Case "CreditFor"
                        mszText = GLApp.Nes(g_DataV.mCredit) '明细帐余额只给RUN用，不会在这用到,不在这处理
                End Select
            Case 1         '第三行 本年累计
                Select Case mszKey
                    Case "Balance"
                        mszText = GLApp.Nes(g_DataV.mEndBal)
                        If iCyMode = glTypeForCy Then mszText = GLApp.Nes(g_EndBalB)
                    Case "BalanceFor"
                        mszText = GLApp.Nes(g_DataV.mEndBal) '明细帐余额只给RUN用，不会在这用到,不在这处理
                    Case "DC"
                        mszText = getstrBalanceFDC(g_DataV.mEndBal)
                    Case "Debit"
                        mszText = GLApp.Nes(g_DataV.mYTDDebitBal)
                        If iCyMode = glTypeForCy Then mszText = g_YtdDeBalB
                    Case "DebitFor"
                        mszText = GLApp.Nes(g_DataV.mYTDDebitBal) '明细帐余额只给RUN用，不会在这用到,不在这处理
                    Case "Credit"
                        mszText = GLApp.Nes(g_DataV.mYTDCreditBal)
                        If iCyMode = glTypeForCy Then mszText = g_YtdCrBalB
                    Case "CreditFor"
                        mszText = GLApp.Nes(g_DataV.mYTDCreditBal) '明细帐余额只给RUN用，不会在这用到,不在这处理
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' The print control calls this once per field (szKey) of each entry. nRecordNo and nEntryNo
    ''' are 1-based, and nRcdNo bounds the page-break loop.
    ''' </summary>
    Private Sub NotePrint1_QueryData(ByVal szKey As String, ByVal nRecordNo As Long, ByVal nEntryNo As Long, ByRef szText As String, ByVal nRcdNo As Integer) Handles IGenNotePrint.QueryData
        Dim iPageCount As Long '某科目页数
        Dim i As Integer
        Dim iEntryNo As Long '传给GetBalanceRecord函数找某分录
        Dim strName() As String '数组
        Dim strDetailFullName As String '项目明细帐户全称
        Try
            '处理每页相同数据
            Select Case szKey
                ' Header keys are answered before the entry check, from whatever g_DataV currently
                ' holds, so they are filled even for calls with entry number 0.
                Case "Year" '年度
                    szText = CStr(g_DataV.mYear)
                Case "CyName" '币别名称
                    szText = LabelValue(strCy)
                Case "CyCode" '币别代码
                    szText = g_DataV.mCyID
                Case "PeriodRange" '导航条上期间
                    szText = LabelValue(strYearPeriod)
                Case "AcctNumber" '科目代码
                    szText = g_DataV.mAcctID
                Case "Acct" '科目全名
                    szText = StrmAcctFullName()
                Case "AcctName" '科目名称
                    szText = g_DataV.mFullName
                Case "MclItem" '核算项目
                    szText = mItemClsName & " - [" & g_DataV.mDetailID & "] " & Trim(GLApp.GetItemName2(g_DataV.mDetailID))
            End Select
            ' Converts the 1-based entry number to a 0-based row index; entry 0 stops here with
            ' only header keys set.
            iEntryNo = nEntryNo - 1
            If iEntryNo < 0 Then Return
            '设置每页分录数
            If CheckedPrevNext AndAlso nEntryNo >= mPerEntrys And IGenCounts > mPerEntrys Then
                ' With carry lines on, each page break uses two entry slots: mPerEntrys·i − 1 gets
                ' the carry-to-next-page text and mPerEntrys·i the brought-forward text. With 10
                ' entries per page, 0-based entries 9 and 10 are carry lines. A page count of 0
                ' returns with only header keys set.
                If nRcdNo = 0 Then Return
                For i = 1 To nRcdNo - 1 '取得总页数
                    If iEntryNo = (mPerEntrys * i) - 1 Or iEntryNo = (mPerEntrys * i) Then
                        If szKey = "Exp" Then szText = CStr(IIf(iEntryNo = (mPerEntrys * i) - 1, "   过次页", "   承前页"))
                        getPrevNextQueryData(szKey, szText)
                        Return
                    End If
                Next
                ' Any other entry past the first page is mapped back to its data row by
                ' PubModel.getCounts, from the entry number, the page size and the page count.
                iPageCount = PubModel.getCounts(nEntryNo, mPerEntrys, nRcdNo)
                iEntryNo = iPageCount
            End If
            ' Loads the row into g_DataV before the switch below reads it; the record index is
            ' made 0-based here.
            GetBalanceRecord(iEntryNo, CInt(nRecordNo - 1))
            ' The row role is read from tFind at the entry's index. It also stays in lCurrRow for
            ' the next carry line.
            lCurrRow = tFind(CInt(iEntryNo)).CurrRow
            ' The last day of the row's period, printed on the period and year lines. DaysInMonth
            ' throws for a period outside 1 to 12, and the Catch reports it.
            mEndDays = DateTime.DaysInMonth(g_DataV.mYear, g_DataV.mPeriod)
            Select Case (lCurrRow - 1) Mod 2 '每笔分录三行，第一行为期初，第二行为本期累计，第三行为本年累计
                Case -1                    '第一行 期初
                    Select Case szKey
                        Case "Year" '年度
                            szText = CStr(g_DataV.mYear)
                        Case "Month", "Period" '期间
                            szText = CStr(g_DataV.mPeriod)
                        Case "Day" '日
                            szText = CStr(mBegDays)
                        Case "Exp" '摘要
                            szText = "   期 初 余 额"
                        Case "Balance" '期初余额
                            szText = GLApp.Nes(g_DataV.mBegBal)
                            If iCyMode = glTypeForCy Then szText = GLApp.Nes(g_BegBalB)
                        Case "BalanceFor" '期初余额
                            szText = GLApp.Nes(g_DataV.mBegBal) '明细帐余额只给RUN用，不会在这用到,不在这处理
                        Case "DC" '期初方向
                            szText = getstrBalanceFDC(g_DataV.mBegBal)
                        Case "Debit", "Credit", "DebitFor", "CreditFor" '借贷累计
                            szText = CStr(0)
                        Case "GenAcctName" '总帐科目名称
                            szText = g_DataV.mFullName
                            ' For accounts deeper than level 1 the full name is cut at the first
                            ' "_", so "Parent_Child" prints as "Parent".
                            If GLApp.getAcctLevenl(g_DataV.mAcctID) > 1 Then
                                strName = g_DataV.mFullName.Split("_"c)
                                szText = strName(0).ToString
                            End If
                        ' If the item has no name text, only the account name prints; otherwise
                        ' "account - item".
                        Case "SubAcctName" '设置明细帐科目名全称
                            strDetailFullName = Trim(GLApp.GetItemName2(g_DataV.mDetailID))
                            If strDetailFullName = "" Then '项目明细为空
                                szText = g_DataV.mAcctName
                            Else
                                szText = g_DataV.mAcctName & " - " & strDetailFullName
                            End If
                        Case "AcctNumber" '科目代码
                            szText = g_DataV.mAcctID
                        Case "Acct" '科目全名
                            szText = StrmAcctFullName()
                        Case "AcctName" '科目名称
                            szText = g_DataV.mFullName
                    End Select
                Case 0      '第二行 本期累计
                    Select Case szKey
                        Case "Year" '年度
                            szText = CStr(g_DataV.mYear)
                        Case "Month", "Period" '期间
                            szText = CStr(g_DataV.mPeriod)
                        Case "Day" '日
                            szText = CStr(mEndDays)
                        Case "Exp" '摘要
                            szText = "   本 期 合 计"
                        Case "Balance" '期初余额
                            ' Period and year lines print the closing balance mEndBal for this
                            ' key.
                            szText = GLApp.Nes(g_DataV.mEndBal)
                            If iCyMode = glTypeForCy Then szText = GLApp.Nes(g_EndBalB)
                        Case "BalanceFor" '期初余额
                            szText = GLApp.Nes(g_DataV.mEndBal) '明细帐余额只给RUN用，不会在这用到,不在这处理
                        Case "DC" '期初方向
                            szText = getstrBalanceFDC(g_DataV.mEndBal)
                        Case "Debit" '借贷累计
                            szText = CStr(g_DataV.mDebit)
                            If iCyMode = glTypeForCy Then szText = g_DeBalB
                        Case "DebitFor"
                            szText = CStr(g_DataV.mDebit) '明细帐余额只给RUN用，不会在这用到,不在这处理
                        Case "Credit" '借贷累计
                            szText = CStr(g_DataV.mCredit)
                            If iCyMode = glTypeForCy Then szText = g_CrBalB
                        Case "CreditFor"
                            szText = CStr(g_DataV.mCredit) '明细帐余额只给RUN用，不会在这用到,不在这处理
                        ' Account fields are blank on period and year lines, so the account prints
                        ' once per group, on its opening line.
                        Case "Acct", "AcctName", "AcctNumber" '科目
                            szText = ""
                    End Select
                Case 1      '第三行 本年累计
                    Select Case szKey
                        Case "Year" '年度
                            szText = CStr(g_DataV.mYear)
                        Case "Month", "Period" '期间
                            szText = CStr(g_DataV.mPeriod)
                        Case "Day" '日
                            szText = CStr(mEndDays)
                        Case "Exp" '摘要
                            szText = "   本 年 累 计"
                        Case "Balance" '期初余额
                            szText = GLApp.Nes(g_DataV.mEndBal)
                            If iCyMode = glTypeForCy Then szText = GLApp.Nes(g_EndBalB)
                        Case "BalanceFor" '期初余额
                            szText = GLApp.Nes(g_DataV.mEndBal) '明细帐余额只给RUN用，不会在这用到,不在这处理
                        Case "DC" '期初方向
                            szText = getstrBalanceFDC(g_DataV.mEndBal)
                        Case "Debit" '借贷累计
                            szText = CStr(g_DataV.mYTDDebitBal)
                            If iCyMode = glTypeForCy Then szText = g_YtdDeBalB
                        Case "DebitFor"
                            szText = CStr(g_DataV.mYTDDebitBal) '明细帐余额只给RUN用，不会在这用到,不在这处理
                        Case "Credit" '借贷累计
                            szText = CStr(g_DataV.mYTDCreditBal)
                            If iCyMode = glTypeForCy Then szText = g_YtdCrBalB
                        Case "CreditFor"
                            szText = CStr(g_DataV.mYTDCreditBal) '明细帐余额只给RUN用，不会在这用到,不在这处理
                        Case "Acct", "AcctName", "AcctNumber" '科目
                            szText = ""
                    End Select
            End Select
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            ' Each failing call is both logged and shown to the user.
            PubModel.MsgShow(ex, "30009", "套打请求数据出错。", "")
        End Try
    End Sub
    'NotePrint1 初始化及Menu
    Public Sub LoadRefreshItemGenLdg()
        ' The mode must be set first, because the width, merge, filter and format steps below all
        ' branch on it.
        iCyMode = GLApp.GetCyTypeFromList(ItemGlFltTemp.cbCury) '获取当前币别处理项目
        IGenCounts = 0
        ' Cutting back to the two header rows drops the old data rows before the rebuild.
        ItemGenLdg.Face.Rows = 2 ' 初始化ledger
        ' Also sets the column count, which the merge and format steps address by index.
        InitLdgColWidth() '设置ledger列宽
        SetLdgColMerged() '设置列标题合并
        ' Returns only after the worker has stopped, so IGenCounts and tItemGen are final for the
        ' lines below.
        Call TheadRefreshLedger() '启动线程生成总账
        SetLdgFormat() '设置列标题格式
        If IGenCounts = 0 Then Return
        ' The saved ledger font is applied only when rows exist.
        ItemGenLdg.Font = GLApp.getLedgerFont("ItemGenLdg")
    End Sub

    Private Sub TheadRefreshLedger()
        Try
            ' Toolbar and grid are disabled so no print, click or fill request reads the tables
            ' while the worker replaces them.
            IGenNotePrint.Enabled = False
            ItemGenLdg.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            ' Lets the worker read the filter dialog's controls from its own thread without the
            ' cross-thread check throwing.
            Control.CheckForIllegalCrossThreadCalls = False
            thItemGenLdg = New System.Threading.Thread(AddressOf RefreshLedger)
            thItemGenLdg.Start()

            ' Polls rather than calling Join. The worker's Me.Invoke calls can only complete while
            ' this thread handles messages, which Application.DoEvents does every 50 ms; a
            ' blocking Join would leave those Invoke calls waiting.
            Do While thItemGenLdg.ThreadState <> System.Threading.ThreadState.Stopped
                SetMsgString("正在生成项目总账,请稍候...")
                Application.DoEvents()
                System.Threading.Thread.Sleep(50)
            Loop

            Me.Cursor = Cursors.Default
            SetMsgString("")
            IGenNotePrint.Enabled = True
            ItemGenLdg.Enabled = True
            ' Rows asked while the worker ran were left empty; they are asked again now.
            ItemGenLdg.Face.ForceRefresh()

        Catch ex As Exception

        End Try
    End Sub


    Private Sub frmItemGen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            '打印工具条初始化
            Dim tempCy As DataTable = GLApp.getdtCy()
            If tempCy IsNot Nothing Then
                ' Only the row count is kept; it sizes the per-currency layout.
                tCyCount = tempCy.Rows.Count
                tempCy = Nothing
            End If
            With IGenNotePrint
                .ShowDirection = False
                .ShowTreeBtn = False
                .NoteType = eNoteType.ItemGenLdg
                .NoteName = "核算项目分类总账"
            End With
            CheckedToolBar = False
            ' The main menu is shared by all child windows. MenuItem_Click acts only for the
            ' active child, and Closed removes this handler.
            AddHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "30002", "核算项目分类总账加载失败。", "")
        End Try
    End Sub
    '菜单栏
    Private Sub MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Every open ledger of this kind receives the shared menu click, so only the active one
        ' responds.
        If Not gMainform.ISActiveChild(Me) Then Return
        ' Menu commands are ignored while the worker is rebuilding the data.
        If thItemGenLdg IsNot Nothing AndAlso thItemGenLdg.IsAlive Then Return
        Dim m As UMenuItem = DirectCast(sender, UMenuItem)
        Try
            Select Case m.Name
                Case "NotePrintSet"  '设置打印机
                    IGenNotePrint.ButtonClick(NotePrint.MenuValue.PrintSet)
                Case "Design"   '设计
                    IGenNotePrint.ButtonClick(NotePrint.MenuValue.Design)
                Case "NotePrintSetup" '套表打印设置
                    IGenNotePrint.ButtonClick(NotePrint.MenuValue.Print)
                Case "NotePrintView" '套表打印预览
                    IGenNotePrint.ButtonClick(NotePrint.MenuValue.PrintView)
                Case "Filter" '设置总账筛选条件
                    LdgGenFilter()
                Case "Refresh" '刷新
                    ItemGenLdg.Face.ForceRefresh()
                Case "VSubLdg" '查看明细账
                    ' Reuses the double-click path with the menu item as sender; that path works
                    ' from the grid's selected row.
                    ItemGenLdg_DblClick(sender, e)
                Case "LedgerFont" '设置总账字体
                    If IGenCounts = 0 Then Return
                    ItemGenLdg.Font = GLApp.SetLedgerFont("ItemGenLdg")
                Case "ResetColWidth"
                    InitLdgColWidth()
                Case "ToolBars"  '打印工具条
                    PubModel.ShowToolBars(IGenNotePrint)
                Case "ExportExcel" '导出Excel
                    SaveToExcel(tItemGen, mdlExcel.FTypes.Gen, tFind, iCyMode, "", "")
            End Select
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "30003", "菜单处理出错。", "")
        End Try
    End Sub

    '设置取数条件
    Private Function GetDataRecordValue(ByRef j As Integer) As Boolean
        ' Copies data row j (0-based, ledger row − 3) into the shared g_DataV fields that
        ' LoadGenLdgFillRow formats. It returns False for j outside 0 to IGenCounts − 1, and the
        ' row then gets no text.
        Try
            If j < 0 Then Return False
            If IGenCounts = 0 Then Return False
            If j >= IGenCounts Then Return False
            ' With no table loaded it still returns True, leaving g_DataV as the previous row left
            ' it.
            If tItemGen Is Nothing Then Return True
            With tItemGen.Rows(j)
                g_DataV.mYear = CInt(GLApp.VIsDBNulls(.Item("FYear"), 1))
                g_DataV.mPeriod = CInt(GLApp.VIsDBNulls(.Item("Period"), 1))
                g_DataV.mAcctID = Trim(CStr(GLApp.VIsDBNulls(.Item("AccountID"), 0)))
                g_DataV.mAcctName = GLApp.getAcctIDName(g_DataV.mAcctID, "")
                g_DataV.mFullName = Trim(CStr(GLApp.VIsDBNulls(.Item("FullName"), 0)))
                g_DataV.mDetailID = Trim(CStr(GLApp.VIsDBNulls(.Item("DetailNumber"), 0)))
                g_DataV.mBegBal = CDbl(GLApp.VIsDBNulls(.Item("BeginBalance"), 1))
                g_DataV.mEndBal = CDbl(GLApp.VIsDBNulls(.Item("EndBalance"), 1))
                g_DataV.mCyID = CStr(GLApp.VIsDBNulls(.Item("CurrencyID"), 0))
                g_DataV.mDebit = CDbl(GLApp.VIsDBNulls(.Item("Debit"), 1))
                g_DataV.mCredit = CDbl(GLApp.VIsDBNulls(.Item("Credit"), 1))
                g_DataV.mYTDDebitBal = CDbl(GLApp.VIsDBNulls(.Item("YTDDebit"), 1))
                g_DataV.mYTDCreditBal = CDbl(GLApp.VIsDBNulls(.Item("YTDCredit"), 1))
            End With
            Return True
        Catch ex As Exception
            ' After logging, the function falls through and returns the default False, so the row
            ' stays empty.
            PubModel.WriteErrorLogs(ex.ToString)
        End Try
    End Function


    '填充ledger,设置显示数据
    Private Sub LoadGenLdgFillRow(ByRef lRow As Integer, ByRef strRowData As String, ByRef clrBack As UInteger)
        Dim lRowIndex As Long '余额表行标
        ' Called for each data row; lRow is the grid row, so the data index is lRow − 3 and rows
        ' past IGenCounts + 2 have no data.
        If lRow > IGenCounts + 2 Then Return '大于一界面则返回
        ' The row role is read before the row's values. A group with two periods has CurrRow 0 to
        ' 4, which gives opening, period, year, period and year lines.
        lCurrRow = tFind(lRow - 3).CurrRow
        If Not GetDataRecordValue(lRow - 3) Then Return
        mEndDays = DateTime.DaysInMonth(g_DataV.mYear, g_DataV.mPeriod)
        ' When the detail number is empty, mStrDetail keeps the text from the last row that had
        ' one.
        If g_DataV.mDetailID <> "" Then mStrDetail = " - [" & g_DataV.mDetailID & "] " & Trim(GLApp.GetItemName2(g_DataV.mDetailID))
        ' The per-currency layout gets no row text from this method.
        If iCyMode <> glTypeAllCyMoreCol Then
            '非多币别设置ledger
            '期初余额、本期累计、本年累计三行时,只显示除期初方向外的、数据
            If iCyMode = glTypeAllCy Or iCyMode = glTypeBaseCy Then
                ' VB's Mod keeps the sign of the dividend, so CurrRow 0 gives (0 − 1) Mod 2 = −1,
                ' CurrRow 1, 3, … give 0, and CurrRow 2, 4, … give 1.
                lRowIndex = (lCurrRow - 1) Mod 2
                If lRowIndex > 1 OrElse lRowIndex < -1 Then Return

                Select Case lRowIndex
                    Case -1               '第一行 期初
                        ' Only the opening line carries account code and name. The separators
                        ' after the summary leave the debit and credit cells empty before the
                        ' direction.
                        strRowData = (g_DataV.mAcctID & Z_ & g_DataV.mFullName & mStrDetail & Z_) & CStr(g_DataV.mYear) & Z_ & CStr(g_DataV.mPeriod) & Z_ & CStr(mBegDays) & Z_ & "   期 初 余 额" & Z_ & Z_ & Z_
                        strRowData = strRowData + getstrBalanceFDC(g_DataV.mBegBal) + Z_

                        ' schkShowBal0 sends the balance through gFormat even when it is zero;
                        ' otherwise it goes through GLApp.VIsZero like the movement cells.
                        If ItemGlFltTemp.schkShowBal0 Then
                            strRowData = strRowData & gFormat(GLApp.Nes(g_DataV.mBegBal)) & Z_
                        Else
                            strRowData = strRowData & GLApp.VIsZero(GLApp.Nes(g_DataV.mBegBal), 0)
                        End If

                    Case 1                 '第三行 本年累计
                        strRowData = Z_ & Z_ & CStr(g_DataV.mYear) & Z_ & CStr(g_DataV.mPeriod) & Z_ & CStr(mEndDays) & Z_ & "   本 年 累 计" & Z_
                        strRowData = strRowData & GLApp.VIsZero(g_DataV.mYTDDebitBal, 0) & GLApp.VIsZero(g_DataV.mYTDCreditBal, 0) & getstrBalanceFDC(g_DataV.mEndBal) & Z_
                        If ItemGlFltTemp.schkShowBal0 Then
                            strRowData = strRowData & gFormat(GLApp.Nes(g_DataV.mEndBal)) & Z_
                        Else
                            strRowData = strRowData & GLApp.VIsZero(GLApp.Nes(g_DataV.mEndBal), 0)
                        End If
                        ' The year line closes each period. It gets the highlight colour and turns
                        ' the base line back on, after ItemGenLdg_FilelRow hid it for every data
                        ' row, so a rule appears under each period.
                        clrBack = SetDCLdgColor
                        ItemGenLdg.Row(lRow).HideBaseLine = False
                    Case 0                 '第二行 本期累计
                        strRowData = Z_ & Z_ & CStr(g_DataV.mYear) & Z_ & CStr(g_DataV.mPeriod) & Z_ & CStr(mEndDays) & Z_ & "   本 期 合 计" & Z_
                        strRowData = strRowData & GLApp.VIsZero(g_DataV.mDebit, 0) & GLApp.VIsZero(g_DataV.mCredit, 0) & getstrBalanceFDC(g_DataV.mEndBal) & Z_
                        If ItemGlFltTemp.schkShowBal0 Then
                            strRowData = strRowData & gFormat(GLApp.Nes(g_DataV.mEndBal)) & Z_
                        Else
                            strRowData = strRowData & GLApp.VIsZero(GLApp.Nes(g_DataV.mEndBal), 0)
                        End If
                End Select
            ElseIf iCyMode = glTypeForCy Then
                ' Runs before the row text is built. The base-currency globals g_BegBalB,
                ' g_DeBalB, g_CrBalB, g_YtdDeBalB, g_YtdCrBalB and g_EndBalB read below fill the
                ' base columns, each right after its original-currency value.
                GLApp.GetAcctBalance(g_DataV.mYear, g_DataV.mPeriod, g_DataV.mAcctID, g_DataV.mCyID, "")
                lRowIndex = (lCurrRow - 1) Mod 2
                If lRowIndex > 1 OrElse lRowIndex < -1 Then Return '取不同行的数据
                Select Case lRowIndex
                    Case -1 '第一行 期初
                        ' Five separators after the summary leave the four movement cells
                        ' (original and base debit, original and base credit) empty on the opening
                        ' line.
                        strRowData = g_DataV.mAcctID & Z_ & g_DataV.mFullName & mStrDetail & Z_ & CStr(g_DataV.mYear) & Z_ & CStr(g_DataV.mPeriod) & Z_ & CStr(mBegDays) & Z_ & "   期 初 余 额" & Z_ & Z_ & Z_ & Z_ & Z_
                        strRowData = strRowData & getstrBalanceFDC(g_DataV.mBegBal) & Z_
                        If ItemGlFltTemp.schkShowBal0 Then
                            strRowData = strRowData & gFormat(GLApp.Nes(g_DataV.mBegBal)) & Z_ & gFormat(GLApp.Nes(g_BegBalB)) & Z_
                        Else
                            strRowData = strRowData & GLApp.VIsZero(GLApp.Nes(g_DataV.mBegBal), 0) & GLApp.VIsZero(GLApp.Nes(g_BegBalB), 0)
                        End If
                    Case 1 '第三行 本年累计
                        strRowData = Z_ & Z_ & CStr(g_DataV.mYear) & Z_ & CStr(g_DataV.mPeriod) & Z_ & CStr(mEndDays) & Z_ & "   本 年 累 计" & Z_ & _
                                      GLApp.VIsZero(g_DataV.mYTDDebitBal, 0) & GLApp.VIsZero(g_YtdDeBalB, 0) & _
                                      GLApp.VIsZero(g_DataV.mYTDCreditBal, 0) & GLApp.VIsZero(g_YtdCrBalB, 0) & getstrBalanceFDC(g_DataV.mEndBal) & Z_
                        If ItemGlFltTemp.schkShowBal0 Then
                            strRowData = strRowData & gFormat(GLApp.Nes(g_DataV.mEndBal)) & Z_ & gFormat(GLApp.Nes(g_EndBalB)) & Z_
                        Else
                            strRowData = strRowData & GLApp.VIsZero(GLApp.Nes(g_DataV.mEndBal), 0) & GLApp.VIsZero(GLApp.Nes(g_EndBalB), 0)
                        End If
                        clrBack = SetDCLdgColor
                        ItemGenLdg.Row(lRow).HideBaseLine = False
                    Case 0 '第二行 本期合计
                        strRowData = Z_ & Z_ & CStr(g_DataV.mYear) & Z_ & CStr(g_DataV.mPeriod) & Z_ & CStr(mEndDays) & Z_ & "   本 期 合 计" & Z_ & _
                                      GLApp.VIsZero(g_DataV.mDebit, 0) & GLApp.VIsZero(g_DeBalB, 0) & _
                                      GLApp.VIsZero(g_DataV.mCredit, 0) & GLApp.VIsZero(g_CrBalB, 0) & getstrBalanceFDC(g_DataV.mEndBal) & Z_
                        If ItemGlFltTemp.schkShowBal0 Then
                            strRowData = strRowData & gFormat(GLApp.Nes(g_DataV.mEndBal)) & Z_ & gFormat(GLApp.Nes(g_EndBalB)) & Z_
                        Else
                            strRowData = strRowData & GLApp.VIsZero(GLApp.Nes(g_DataV.mEndBal), 0) & GLApp.VIsZero(GLApp.Nes(g_EndBalB), 0)
                        End If
                End Select
            End If
        End If
    End Sub


    '设置总帐合并行
    Private Sub SetLdgColMerged()
        Try
            ' Two fixed header rows, so data starts at grid row 3 everywhere in this form.
            ItemGenLdg.Face.FixedRows = 2 'Ledger前两行固定
            ' Clears merges left from an earlier mode, since the layout can change between
            ' filters.
            ItemGenLdg.Merge.UnMergeAll() 'Ledger取消行合并
            Dim iColCount As Integer
            ' iColCount is the number of leading columns whose heading spans both header rows: 8
            ' in the 10-column layout (code through credit) and 6 in the 13-column layout (code
            ' through summary). In the per-currency mode it stays 0 and nothing is merged.
            If iCyMode = glTypeAllCy Or iCyMode = glTypeBaseCy Then
                iColCount = 8
            ElseIf iCyMode = glTypeForCy Then
                iColCount = 6
            End If
            Dim i As Integer
            For i = 1 To iColCount
                ItemGenLdg.Merge.MergeCell(1, i, 2, i)
            Next
            If iCyMode = glTypeAllCy Or iCyMode = glTypeBaseCy Then
                ' Row 1 columns 9 and 10 form one balance heading over the direction and amount
                ' cells.
                ItemGenLdg.Merge.MergeCell(1, iColCount + 1, 1, iColCount + 2)
            ElseIf iCyMode = glTypeForCy Then
                'Ledger水平合并
                ItemGenLdg.Merge.MergeCell(1, iColCount + 1, 1, iColCount + 2)
                ' The 13-column layout merges row 1 over 7–8 (debit), 9–10 (credit) and 11–13
                ' (balance), matching the original/base captions in row 2.
                ItemGenLdg.Merge.MergeCell(1, iColCount + 3, 1, iColCount + 4)
                ItemGenLdg.Merge.MergeCell(1, iColCount + 5, 1, iColCount + 7)
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "30011", "核算项目分类总账表头融合出错。", "")
        End Try
    End Sub
    '填充ledger,设置显示数据
    Private Sub ItemGenLdg_FilelRow(ByVal sender As Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FillRowEvent) Handles ItemGenLdg.FillRow
        Dim lLoop As Long
        Try
            ' The worker is still filling tItemGen, tFind and IGenCounts.
            If thItemGenLdg IsNot Nothing AndAlso thItemGenLdg.IsAlive Then Return
            ' Rows 1 and 2 are the header rows. Every cell text ends with "|", so "a|b|" is two
            ' cells.
            If e.lRow = 1 Then
                If iCyMode = glTypeAllCyMoreCol Then
                    Return
                ElseIf iCyMode = glTypeAllCy Or iCyMode = glTypeBaseCy Then
                    ' Ten cells; the empty tenth sits under the merged balance heading.
                    e.strRowData = "科目代码|科目名称|年|月|日|摘要|借方|贷方|余额||"
                ElseIf iCyMode = glTypeForCy Then
                    e.strRowData = "科目代码|科目名称|年|月|日|摘要|借方||贷方||余额|||"
                End If
            ElseIf e.lRow = 2 Then
                Dim strHead As String = String.Empty
                If iCyMode = glTypeAllCyMoreCol Then
                    e.strRowData = "||||"
                    ' Row 2 of the per-currency mode lists the first tCyCount − 1 entries of the
                    ' filter's currency list plus 本位币. The list is repeated for the three amount
                    ' blocks, with one empty cell between the second and third.
                    For lLoop = 0 To tCyCount - 2 '设置所有币别列头
                        strHead = strHead & ItemGlFltTemp.cbCury.Items(CInt(lLoop)) & "|"
                    Next
                    strHead = strHead & "本位币|"
                    e.strRowData = e.strRowData & strHead & strHead & "|" & strHead
                ElseIf iCyMode = glTypeAllCy Or iCyMode = glTypeBaseCy Then
                    e.strRowData = "||||||||方向|"
                ElseIf iCyMode = glTypeForCy Then
                    e.strRowData = "||||||原币|本位币|原币|本位币|方向|原币|本位币|"
                End If
            Else
                ' The base line is hidden on every data row; LoadGenLdgFillRow turns it back on
                ' for year lines.
                ItemGenLdg.Row(e.lRow).HideBaseLine = True
                LoadGenLdgFillRow(e.lRow, e.strRowData, e.clrBack)
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "30004", "读取总账数据出错。", "")
        End Try

    End Sub

    '设置总账显示格式
    Private Sub SetLdgFormat()
        Try
            Dim ledgers As AxLEDGER50Lib.AxLedger50 = Me.ItemGenLdg
            ledgers.Face.PrefixHeight = 0
            ledgers.Face.Switch(LDG_MultiSeparatorCol) = True
            ledgers.Face.Switch(LDG_GridCol) = False
            ledgers.Face.Switch(LDG_GridRow) = True

            ' Columns 3 to 6 (year, month, day, summary) are centered in every layout.
            ledgers.Col(3).Align = ALIGN_Center
            ledgers.Col(4).Align = ALIGN_Center
            ledgers.Col(5).Align = ALIGN_Center
            ledgers.Col(6).Align = ALIGN_Center

            Dim i As Integer
            '多币别时设置格式
            If iCyMode = glTypeAllCyMoreCol Then
                ' Three blocks of tCyCount columns: the first starts at 1 + FirstCol, the second
                ' follows it, and the third starts two columns later. With 3 currencies and
                ' FirstCol 4 the blocks are 5–7, 8–10 and 13–15.
                For i = 0 To tCyCount - 1
                    ledgers.Col(1 + FirstCol + i).Format = idsCurFmt
                    ledgers.Col(1 + FirstCol + i).Align = ALIGN_Right

                    ledgers.Col(1 + FirstCol + tCyCount + i).Format = idsCurFmt
                    ledgers.Col(1 + FirstCol + tCyCount + i).Align = ALIGN_Right

                    ledgers.Col(1 + FirstCol + (2 * tCyCount) + 2 + i).Format = idsCurFmt
                    ledgers.Col(1 + FirstCol + (2 * tCyCount) + 2 + i).Align = ALIGN_Right
                Next
            ElseIf iCyMode = glTypeAllCy Or iCyMode = glTypeBaseCy Then
                '其它情况下所有币别及本位币下原币、借贷、余额或余额只有本位币时的设置 
                '设置借方、贷方、余额列格式 
                ledgers.Col(7).Format = idsCurFmt
                ledgers.Col(7).Align = ALIGN_Right
                ledgers.Col(8).Format = idsCurFmt
                ledgers.Col(8).Align = ALIGN_Right
                ' Column 9 holds direction text, so it is centered and gets no number format.
                ledgers.Col(9).Align = ALIGN_Center
                ledgers.Col(10).Format = idsCurFmt
                ledgers.Col(10).Align = ALIGN_Right
            ElseIf iCyMode = glTypeForCy Then
                ledgers.Col(7).Format = idsCurFmt
                ledgers.Col(7).Align = ALIGN_Right
                ledgers.Col(8).Format = idsCurFmt
                ledgers.Col(8).Align = ALIGN_Right

                ledgers.Col(9).Format = idsCurFmt
                ledgers.Col(9).Align = ALIGN_Right
                ledgers.Col(10).Format = idsCurFmt
                ledgers.Col(10).Align = ALIGN_Right

                ledgers.Col(11).Align = ALIGN_Center
                ledgers.Col(12).Format = idsCurFmt
                ledgers.Col(12).Align = ALIGN_Right
                ledgers.Col(13).Format = idsCurFmt
                ledgers.Col(13).Align = ALIGN_Right

            End If
            ' Repaints so the new formats take effect on the rows already shown.
            ledgers.Face.ForceRefresh()
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "30005", "设置总账格式出错。", "")
        End Try
    End Sub
    '设置列宽
    Private Sub InitLdgColWidth()
        Try
            Dim lLoop As Long
            Dim twidth As Single
            With Me.ItemGenLdg
                ' Widths are multiples of the font size, so the grid scales with the chosen ledger
                ' font.
                twidth = .Font.Size
                If iCyMode = glTypeAllCyMoreCol Then
                    ' The per-currency layout has FirstCol + 3·tCyCount + 2 columns, for example 4
                    ' + 9 + 2 = 15 with three currencies, which matches the offsets used in
                    ' SetLdgFormat.
                    .Face.Cols = CInt(FirstCol + tCyCount * 3 + 2)
                    .Col(1).Width = 10 * twidth
                    .Col(2).Width = 23.5 * twidth
                    .Col(3).Width = 12 * twidth
                    .Col(4).Width = 12 * twidth
                    For lLoop = 0 To tCyCount - 1
                        .Col(CInt(1 + FirstCol + lLoop)).Width = 8 * twidth
                        .Col(CInt(1 + FirstCol + tCyCount + lLoop)).Width = 8 * twidth
                        .Col(CInt(1 + FirstCol + (2 * tCyCount) + 2 + lLoop)).Width = 8 * twidth
                    Next
                ElseIf iCyMode = glTypeAllCy Or iCyMode = glTypeBaseCy Then
                    .Face.Cols = 10
                    .Col(1).Width = 10 * twidth
                    .Col(2).Width = 23.5 * twidth
                    .Col(3).Width = 4 * twidth
                    .Col(4).Width = 2 * twidth
                    .Col(5).Width = 2 * twidth
                    .Col(6).Width = 12 * twidth
                    .Col(7).Width = 10 * twidth
                    .Col(8).Width = 10 * twidth
                    .Col(9).Width = 4 * twidth
                    .Col(10).Width = 10 * twidth
                ElseIf iCyMode = glTypeForCy Then
                    .Face.Cols = 13
                    .Col(1).Width = 10 * twidth
                    .Col(2).Width = 23.5 * twidth
                    .Col(3).Width = 4 * twidth
                    .Col(4).Width = 2 * twidth
                    .Col(5).Width = 2 * twidth
                    .Col(6).Width = 12 * twidth
                    .Col(7).Width = 10 * twidth
                    .Col(8).Width = 10 * twidth
                    .Col(9).Width = 10 * twidth
                    .Col(10).Width = 10 * twidth
                    .Col(11).Width = 4 * twidth
                    .Col(12).Width = 10 * twidth
                    .Col(13).Width = 10 * twidth
                End If
                ' Code and name columns stay in place when the grid scrolls sideways.
                .Face.FixedCols = 2
            End With
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "30006", "预设列宽出错。", "")
        End Try
    End Sub
    '设置总帐数字的格式
    Private Sub ItemGenLdg_FormatValue(ByVal sender As System.Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FormatValueEvent) Handles ItemGenLdg.FormatValue
        ' The grid hands each raw value and its column format (idsCurFmt on amount columns) to
        ' this handler, and Strings.Format produces the shown text.
        e.strResult = Strings.Format(e.varValue, e.strFormat)
    End Sub
    '重新生成总账
    Private Sub RefreshLedger()
        Dim BeginYear As String = String.Empty
        Dim EndYear As String = String.Empty
        Dim BeginPeriod As String = String.Empty
        Dim EndPeriod As String = String.Empty
        Dim strSQL As String = String.Empty
        Dim strFilter As String = String.Empty
        Dim strSQLClsID As String '项目类型名称
        Dim dtGenBal As DataTable
        Dim C1, C_Col, C_R_Count, C_No, dtsnCounts As Integer
        Dim strWorkDetailStart As String '查询起始科目组代码
        Dim strWorkDetailEnd As String '查询结束科目组代码
        Dim strYearPeriod1 As String '年期间

        Try
            ' Runs on the worker thread started by TheadRefreshLedger. It reads the filter
            ' dialog's controls directly and changes toolbar text and grid size only through
            ' Me.Invoke.
            With ItemGlFltTemp
                BeginYear = CType(.NumUpDoYear1.Value, String)
                EndYear = CType(.NumUpDoYear2.Value, String)
                BeginPeriod = CType(.NumUpDoPeriod1.Value, String)
                EndPeriod = CType(.NumUpDoPeriod2.Value, String)
                strCy = "币别：" & Trim(.cbCury.Text)
                ' Invoke waits for the UI thread, which is handling messages in
                ' TheadRefreshLedger's polling loop.
                Me.Invoke(New MethodInvoker(Sub() IGenNotePrint.MSG2 = strCy))
                strYearPeriod1 = "会计期间：" & BeginYear & "年第" & BeginPeriod & "期"
                ' Same year and period gives "…年第P期"; same year only gives "…年第P1期-P2期"; otherwise
                ' the end year is written too.
                If BeginYear = EndYear And BeginPeriod = EndPeriod Then
                    strYearPeriod = strYearPeriod1
                ElseIf BeginYear = EndYear And BeginPeriod <> EndPeriod Then
                    strYearPeriod = strYearPeriod1 & "-" & EndPeriod & "期"
                Else
                    strYearPeriod = strYearPeriod1 & "-" & EndYear & "年第" & EndPeriod & "期"
                End If
                Me.Invoke(New MethodInvoker(Sub() IGenNotePrint.MSG1 = strYearPeriod))
                mItemClsName = .cbItemClass.Text ' 项目类型名称
                strSQL = "Select * from V_Balance"
                ' Both sides are compared as yyyy-MM-dd text, which sorts like the dates
                ' themselves. The range starts on day 1 of the begin period and ends on the last
                ' day of the end period.
                strFilter = " where format(FStartDate,'YYYY-MM-dd')>='" & Strings.Format(CDate(BeginYear & "-" & BeginPeriod & "-01"), "yyyy-MM-dd") & "' and " & _
                " format(FEndDate,'YYYY-MM-dd')<='" & Strings.Format(CDate(EndYear & "-" & EndPeriod & "-" & DateTime.DaysInMonth(CInt(EndYear), CInt(EndPeriod))), "yyyy-MM-dd") & "'"
                strSQLClsID = GLApp.getStrItemClass(.cbItemClass.Text, "")
                g_DataV.mClsID = strSQLClsID
                ' Rows are limited to the chosen item class unless GLApp.getStrItemClass returns
                ' idsDummy or idsEmpty. When chkBalance_ClsID is True, the class code must be
                ' followed by a comma inside ClsID.
                If strSQLClsID <> idsDummy And strSQLClsID <> idsEmpty Then
                    If GLApp.chkBalance_ClsID() Then
                        strFilter = strFilter & " AND ClsID like '%" & SqlText(strSQLClsID) & ",%'"
                    Else
                        strFilter = strFilter & " AND ClsID like '%" & SqlText(strSQLClsID) & "%'"
                    End If
                End If
                ' With g_SoftTag 1 the start and end texts become ID lists through
                ' GLApp.GetItemDetailID and are tested with IN. The result is the union of the two
                ' lists, not the items lying between them.
                If g_SoftTag = 1 Then
                    strWorkDetailStart = GLApp.GetItemDetailID(strSQLClsID, .cbItemStartID.Text)
                    strWorkDetailEnd = GLApp.GetItemDetailID(strSQLClsID, .cbItemEndID.Text)
                    ' No item condition is added unless both lists are non-empty.
                    If strWorkDetailStart <> "" And strWorkDetailEnd <> "" Then
                        If Not GLApp.IsEmptyStr(.cbItemStartID.Text) And Not GLApp.IsEmptyStr(.cbItemEndID.Text) Then
                            If .cbItemStartID.Text = .cbItemEndID.Text Then
                                strFilter = strFilter & " AND DetailNumber in (" & strWorkDetailStart & ")"
                            Else
                                strFilter = strFilter & " AND (DetailNumber in (" & strWorkDetailStart & ")"
                                strFilter = strFilter & " OR DetailNumber in (" & strWorkDetailEnd & "))"
                            End If
                        Else
                            If Not GLApp.IsEmptyStr(.cbItemStartID.Text) Then
                                strFilter = strFilter & " AND DetailNumber in (" & strWorkDetailStart & ")"
                            ElseIf Not GLApp.IsEmptyStr(.cbItemEndID.Text) Then
                                strFilter = strFilter & " AND DetailNumber in (" & strWorkDetailEnd & ")"
                            End If
                        End If
                    End If
                Else
                    ' Otherwise each non-empty text is a substring match on DetailNumber, and both
                    ' must hold when both are given.
                    If Not GLApp.IsEmptyStr(.cbItemStartID.Text) Then
                        strFilter = strFilter & " AND DetailNumber like '%" & CheckSQL(.cbItemStartID.Text.Trim) & "%'"
                    End If
                    If Not GLApp.IsEmptyStr(.cbItemEndID.Text) Then
                        strFilter = strFilter & " AND DetailNumber like '%" & CheckSQL(.cbItemEndID.Text.Trim) & "%'"
                    End If
                End If

                ' Account bounds are inclusive text comparisons, so they follow code order
                ' character by character.
                If Not GLApp.IsEmptyStr(.cbStartAcct.Text) Then
                    strFilter = strFilter & " AND AccountID>= '" & CheckSQL(.cbStartAcct.Text.Trim) & "'"
                End If
                If Not GLApp.IsEmptyStr(.cbEndAcct.Text) Then
                    strFilter = strFilter & " AND AccountID<= '" & CheckSQL(.cbEndAcct.Text.Trim) & "'"
                End If
                strFilter = strFilter & " AND CurrencyID = '" & SqlText(GLApp.GetCyIDFromList(.cbCury.Text, "")) & "'"
                ' Equal levels give one equality test; otherwise an inclusive range.
                If .NumUpDoLevenl1.Value = .NumUpDoLevenl2.Value Then
                    strFilter = strFilter & " AND Levenl= " & .NumUpDoLevenl1.Value
                Else
                    strFilter = strFilter & " AND Levenl>= " & .NumUpDoLevenl1.Value
                    strFilter = strFilter & " AND Levenl<= " & .NumUpDoLevenl2.Value
                End If
                If .schkOnlyShowDC Then
                    strFilter = strFilter & " And (Debit <> 0 Or Credit <> 0) "
                End If
            End With
            '过滤掉非本位币余额
            If iCyMode = glTypeForCy Then strFilter = strFilter & "  AND Base=0 "

            '如果不是分页套打，那么判断是否有无辅助项目的数
            strFilter = strFilter & " AND (ClsID='*' OR DetailNumber<>'*')"

            strSQL = strSQL & strFilter

            IGenCounts = 0
            ' Shrinks the grid before the tables change so FillRow cannot reach rows that are
            ' about to go away.
            Me.Invoke(New MethodInvoker(Sub() ItemGenLdg.Face.Rows = 2))
            '清空ItemsLeven1Temp表
            If Not ExecuteAccess("delete from ItemsLeven1Temp", True) Then Return
            '清空ItemGLBalTemp表
            If Not ExecuteAccess("delete from ItemGLBalTemp", True) Then Return
            If Not ExecuteAccess("delete from ItemGLBalTemp2", True) Then Return
            ' Each database step stops the rebuild when ExecuteAccess returns False, leaving
            ' IGenCounts at 0 so screen and print stay empty.
            If Not ExecuteAccess("insert into ItemGLBalTemp2  " & strSQL, True) Then Return
            '查到的余额记录排序

            Dim dt As DataTable = SelectRecord("select * from ItemGLBalTemp2 order by uid").Tables(0)
            If dt Is Nothing Then Return
            If dt.Rows.Count = 0 Then Return
            For C1 = 0 To dt.Rows.Count - 1
                g_DataV.mDetailID = CStr(GLApp.VIsDBNulls(dt.Rows(C1)("DetailNumber"), 0))
                ' Every copied row gets the chosen class ID and a DetailNumber produced by
                ' GLApp.GetStrDetail(1), called just after g_DataV.mDetailID is set to the row's
                ' raw detail number. Rows are addressed by uid.
                If Not ExecuteAccess("Update ItemGLBalTemp2 Set ClsID='" & SqlText(g_DataV.mClsID) & "'," & _
                                     "DetailNumber='" & SqlText(CStr(GLApp.GetStrDetail(1))) & "' where uid=" & GLApp.VIsDBNulls(dt.Rows(C1)("uid"), 1) & "", True) Then Return
            Next
            '插入到ItemGLBalTemp表
            Dim strGBString As String = "insert into ItemGLBalTemp (AccountID,ClsID,Detailnumber,Currencyid,base,fyear,period,beginbalance,debit,credit," & _
            "ytddebit,ytdcredit,endbalance,levenl,fullname,fstartdate,fenddate) select AccountID,ClsID,Detailnumber," & _
            "Currencyid,base,fyear,period,sum(beginbalance) as begBal,sum(debit) as Debitbal,sum(credit) as creditBal," & _
            "sum(ytddebit) as ytddebal,sum(ytdcredit) as ytdcrbal,sum(endbalance) as endBal," & _
            "levenl,fullname,fstartdate,fenddate from itemglbaltemp2"
            ' One summed row per account, class, item, currency, base flag, year, period, level,
            ' name and period dates. strGBString is reused below with a where clause to add copies
            ' of single groups.
            If Not ExecuteAccess(strGBString & " group by AccountID,ClsID,Detailnumber,Currencyid,base,fyear,period," & _
                "levenl,fullname,fstartdate,fenddate", True) Then Return


            '处理明细帐层级
            If ItemGlFltTemp.schkItemShow Then getItemLenve1()

            ' Runs after getItemLenve1, so roll-up rows are included here and receive their own
            ' copies.
            dtGenBal = SelectRecord("select * from ItemGLBalTemp order by DetailNumber,AccountID,Fyear,Period").Tables(0)
            If dtGenBal Is Nothing Then Return
            If dtGenBal.Rows.Count = 0 Then Return
            Dim acDetailID As String
            Dim acAcctID As String
            Dim ipd As Integer
            Dim iYear As Integer
            ' Adds copies so a group of n periods ends with 2n + 1 rows: the first period gets two
            ' more (opening, period and year lines) and each later period one more (period and
            ' year lines). Periods 1 and 2 of one item thus give 3 + 2 = 5 rows.
            For C1 = 0 To dtGenBal.Rows.Count - 1
                acAcctID = CStr(GLApp.VIsDBNulls(dtGenBal.Rows(C1)("AccountID"), 0))
                acDetailID = CStr(GLApp.VIsDBNulls(dtGenBal.Rows(C1)("DetailNumber"), 0))
                ipd = CInt(dtGenBal.Rows(C1)("Period"))
                iYear = CInt(dtGenBal.Rows(C1)("Fyear"))
                If C1 > 0 Then
                    ' A row continues the current group when account and item match the previous
                    ' row; ordering by DetailNumber, AccountID, year and period keeps a group's
                    ' periods adjacent.
                    If acAcctID = GLApp.VIsDBNulls(dtGenBal.Rows(C1 - 1)("AccountID"), 0) And acDetailID = GLApp.VIsDBNulls(dtGenBal.Rows(C1 - 1)("DetailNumber"), 0) Then
                        If Not ExecuteAccess(strGBString & " where AccountID ='" & SqlText(acAcctID) & "' and DetailNumber='" & SqlText(acDetailID) & _
                                             "' and Fyear=" & iYear & " and Period=" & ipd & " group by AccountID,ClsID,Detailnumber,Currencyid,base,fyear," & _
                                             "period,levenl,fullname,fstartdate,fenddate", True) Then Return
                        Continue For
                    End If
                    For C_No = 0 To 1
                        If Not ExecuteAccess(strGBString & " where AccountID ='" & SqlText(acAcctID) & "' and DetailNumber='" & SqlText(acDetailID) & _
                                             "' and Fyear=" & iYear & " and Period=" & ipd & " group by AccountID,ClsID,Detailnumber,Currencyid,base,fyear," & _
                                             "period,levenl,fullname,fstartdate,fenddate", True) Then Return
                    Next
                Else
                    For C_No = 0 To 1
                        If Not ExecuteAccess(strGBString & " where AccountID ='" & SqlText(acAcctID) & "' and DetailNumber='" & SqlText(acDetailID) & _
                                             "' and Fyear=" & iYear & " and Period=" & ipd & " group by AccountID,ClsID,Detailnumber,Currencyid,base,fyear," & _
                                             "period,levenl,fullname,fstartdate,fenddate", True) Then Return
                    Next
                End If
            Next

            ' Read back in dtGenBal's order, extended by currency, level and name, so copies of a
            ' period sit together and the group layout matches tFind.
            tItemGen = SelectRecord("select * from ItemGLBalTemp order by DetailNumber,AccountID,FYear,Period,CurrencyID,Levenl,FullName").Tables(0)
            If tItemGen Is Nothing Then Return
            IGenCounts = tItemGen.Rows.Count
            If IGenCounts = 0 Then Return '没有数据
            ' Two header rows plus one row per data row.
            Me.Invoke(New MethodInvoker(Sub() ItemGenLdg.Face.Rows = IGenCounts + 2))
            ' Elements 0 to IGenCounts + 1.
            ReDim tFind(IGenCounts + 1)
            If Not ExecuteAccess("delete from ItemsLeven1Temp2", True) Then Return
            ' Distinct periods per group are counted from ItemGLBalTemp2, which by now also holds
            ' any roll-up rows from getItemLenve1.
            ExecuteAccess("insert into ItemsLeven1Temp2 (accountid,clsid,detailnumber,currencyid,base,fyear,period) " & _
                          "select distinct accountid,clsid,detailnumber,currencyid,base,fyear,period from itemglbaltemp2", True)
            Dim strField As String = "Select AccountID,DetailNumber,Count(Period) as FRowCount from ItemsLeven1Temp2 Group By DetailNumber,AccountID Order by DetailNumber,AccountID"
            dtsn = SelectRecord(strField).Tables(0)
            If dtsn Is Nothing Then Return
            If dtsn.Rows.Count = 0 Then Return
            Dim C_F As Integer
            Dim count As Integer
            ' Lays out tFind per group, with CurrRow running 0 to 2·FRowCount, the positions
            ' LoadGenLdgFillRow maps to opening, period and year lines. C_R_Count counts finished
            ' periods across all groups and rises after each year line (C_F 2, 4, …). SetRow holds
            ' its value, except the group's last slot, which holds it minus one.
            For C1 = 0 To dtsn.Rows.Count - 1 '科目数
                dtsnCounts = CInt(dtsn.Rows(C1)("FRowCount"))
                count = 2 * dtsnCounts + 1
                For C_F = 0 To count - 1
                    If C_Col <= IGenCounts Then
                        If C_F = count - 1 Then
                            tFind(C_Col).SetRow = C_R_Count - 1
                        Else
                            tFind(C_Col).SetRow = C_R_Count
                        End If
                        If (C_F - 1) Mod 2 = 1 Then
                            C_R_Count = C_R_Count + 1
                        End If
                        tFind(C_Col).CurrRow = C_F
                        C_Col = C_Col + 1
                    End If
                Next
            Next
            ' Detail numbers for item-mode printing, in the same order as tItemGen.
            dtsnTemp = SelectRecord("Select Distinct DetailNumber From ItemGLBalTemp Order By DetailNumber").Tables(0)

        Catch ex As Exception
            ' Errors rethrown by getItemLenve1 are reported here as well.
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "30008", "获取核算项目总账数据失败。", "")
        End Try
    End Sub
    '处理有多层级的明细账科目数据
    Private Sub getItemLenve1()
        Dim dtTemp As DataTable
        Dim AcctID, CyID, tWorkDetail, strClsID As String
        Dim BaseFlag As Integer
        Dim BegDebit, Debit, Credit, YTDDebit, YTDCredit, EndBal As Double
        Dim tYear, tPeriod, itemLevenl2 As Integer
        Dim tFullName As String
        Dim BegDate, EndDate As Date
        Dim strName() As String
        Dim iDetailLen As Integer '明细帐科目代码长度
        Dim i As Integer
        Try
            ' Builds roll-up rows: balances of items below level 1 are summed under their level-1
            ' code, so the level-1 item appears with the totals of its sub-items.
            If Not ExecuteAccess("delete from ItemsLeven1Temp", True) Then Return
            '清空ItemsLeven1Temp表，把所有分发生条数为多条明细数据插入ItemsLeven1Temp临时表
            ExecuteAccess("insert into ItemsLeven1Temp (accountid,clsid,detailnumber,ItemLevenl,currencyid,base,fyear,period,levenl,fullname,fstartdate,fenddate) " & _
                          "select distinct accountid,clsid,detailnumber,(select top 1 Levenl from item where itemid=a.detailnumber and " & _
                          "Itemclassid=a.clsid), currencyid,base,fyear,period,levenl,fullname,fstartdate,fenddate from itemglbaltemp2 a", True)
            ' Only rows whose item sits below level 1 need a roll-up; ItemLevenl was taken from
            ' the item table for that item and class.
            dtTemp = SelectRecord("select * from ItemsLeven1Temp where ItemLevenl>1").Tables(0)
            If dtTemp Is Nothing Then Return
            If dtTemp.Rows.Count = 0 Then Return
            Dim StrDetailRoot As String = String.Empty
            '获取明细帐科目代码长度
            Dim R1 As DataTable = SelectRecord("select len(ItemID) as LenID from item where levenl=1").Tables(0)
            If R1 Is Nothing Then Return
            ' Length of a level-1 item code, read from the first level-1 row of the item table; it
            ' cuts codes when g_SoftTag is not 1. An empty result throws at Rows(0), and the Catch
            ' rethrows.
            iDetailLen = CInt(GLApp.VIsDBNulls(R1.Rows(0)("LenID"), 1))
            For i = 0 To dtTemp.Rows.Count - 1
                tWorkDetail = CStr(GLApp.VIsDBNulls(dtTemp.Rows(i)("Detailnumber"), 0))
                AcctID = CStr(GLApp.VIsDBNulls(dtTemp.Rows(i)("AccountID"), 0))
                CyID = CStr(GLApp.VIsDBNulls(dtTemp.Rows(i)("CurrencyID"), 0))
                BaseFlag = CInt(GLApp.VIsDBNulls(dtTemp.Rows(i)("Base"), 1))
                tYear = CInt(GLApp.VIsDBNulls(dtTemp.Rows(i)("FYear"), 1))
                tPeriod = CInt(GLApp.VIsDBNulls(dtTemp.Rows(i)("Period"), 1))
                strClsID = CStr(GLApp.VIsDBNulls(dtTemp.Rows(i)("ClsID"), 0))
                ' With g_SoftTag 1, "01.02.03" gives root "01"; otherwise, with a level-1 length
                ' of 2, "010203" also gives "01".
                If g_SoftTag = 1 Then
                    strName = tWorkDetail.Split("."c)
                    StrDetailRoot = strName(0).ToString
                Else
                    StrDetailRoot = Strings.Left(tWorkDetail, iDetailLen) '要找的一级明细帐科目代码
                End If
                ' Replaces the row's DetailNumber with its root, so after the loop ItemsLeven1Temp
                ' shows which roots have sub-item data in each period.
                ExecuteAccess("update ItemsLeven1Temp set DetailNumber='" & SqlText(StrDetailRoot) & "' where  AccountID='" & SqlText(AcctID) & "' and CurrencyID='" & SqlText(CyID) & _
                                "' and Base=" & BaseFlag & "  and ClsID='" & SqlText(strClsID) & "' and DetailNumber='" & SqlText(tWorkDetail) & "' and FYear=" & tYear & " and Period=" & tPeriod & "", True)
            Next
            '取出一级明细帐科目并计算，插入到ItemGLBalTemp表
            Dim dtDgl As DataTable = SelectRecord("select distinct * from ItemsLeven1Temp where ItemLevenl>1").Tables(0)
            If dtDgl Is Nothing Then Return
            If dtDgl.Rows.Count = 0 Then Return
            Dim dtDglSum As DataTable
            Dim j As Integer
            For j = 0 To dtDgl.Rows.Count - 1
                tWorkDetail = CStr(GLApp.VIsDBNulls(dtDgl.Rows(j)("Detailnumber"), 0))
                AcctID = CStr(GLApp.VIsDBNulls(dtDgl.Rows(j)("AccountID"), 0))
                CyID = CStr(GLApp.VIsDBNulls(dtDgl.Rows(j)("CurrencyID"), 0))
                BaseFlag = CInt(GLApp.VIsDBNulls(dtDgl.Rows(j)("Base"), 1))
                tYear = CInt(GLApp.VIsDBNulls(dtDgl.Rows(j)("FYear"), 1))
                tPeriod = CInt(GLApp.VIsDBNulls(dtDgl.Rows(j)("Period"), 1))
                strClsID = CStr(GLApp.VIsDBNulls(dtDgl.Rows(j)("ClsID"), 0))
                itemLevenl2 = CInt(GLApp.VIsDBNulls(dtDgl.Rows(j)("levenl"), 1))
                tFullName = CStr(GLApp.VIsDBNulls(dtDgl.Rows(j)("fullname"), 0))
                BegDate = CDate(GLApp.VIsDBNulls(dtDgl.Rows(j)("fstartdate"), 0))
                EndDate = CDate(GLApp.VIsDBNulls(dtDgl.Rows(j)("fenddate"), 0))
                ' Sums every ItemGLBalTemp2 row whose DetailNumber starts with the root, for the
                ' same account, currency, base flag, class and period. The root's own row, if
                ' present, is part of the sum.
                dtDglSum = SelectRecord("select sum(beginbalance) as begBal,sum(debit) as Debitbal,sum(credit) as creditBal," & _
                                        "sum(ytddebit) as ytddebal,sum(ytdcredit) as ytdcrbal,sum(endbalance) as endBal " & _
                                        "from itemglbaltemp2 where AccountID='" & SqlText(AcctID) & "' and CurrencyID='" & SqlText(CyID) & _
                                        "' and Base=" & BaseFlag & "  and ClsID='" & SqlText(strClsID) & "' and DetailNumber like '" & SqlText(tWorkDetail) & _
                                        "%' and FYear=" & tYear & " and Period=" & tPeriod & "").Tables(0)
                If dtDglSum Is Nothing Then Return
                If dtDglSum.Rows.Count > 0 Then
                    BegDebit = CDbl(GLApp.VIsDBNulls(dtDglSum.Rows(0)("begBal"), 1))
                    Debit = CDbl(GLApp.VIsDBNulls(dtDglSum.Rows(0)("Debitbal"), 1))
                    Credit = CDbl(GLApp.VIsDBNulls(dtDglSum.Rows(0)("creditBal"), 1))
                    YTDDebit = CDbl(GLApp.VIsDBNulls(dtDglSum.Rows(0)("ytddebal"), 1))
                    YTDCredit = CDbl(GLApp.VIsDBNulls(dtDglSum.Rows(0)("ytdcrbal"), 1))
                    EndBal = CDbl(GLApp.VIsDBNulls(dtDglSum.Rows(0)("endBal"), 1))
                    'ItemGLBalTemp
                    If chkItemLeven1Bals("ItemGLBalTemp", tYear, tPeriod, BaseFlag, strClsID, AcctID, tWorkDetail, CyID) = 0 Then
                        ' Positional VALUES: the order must match ItemGLBalTemp's columns as
                        ' listed in RefreshLedger's insert.
                        ExecuteAccess("insert into ItemGLBalTemp values('" & SqlText(AcctID) & "','" & SqlText(strClsID) & "','" & SqlText(tWorkDetail) & "','" & SqlText(CyID) & _
                                             "'," & BaseFlag & "," & tYear & "," & tPeriod & "," & BegDebit & "," & Debit & "," & Credit & _
                                             "," & YTDDebit & "," & YTDCredit & "," & EndBal & "," & itemLevenl2 & ",'" & SqlText(tFullName) & _
                                             "','" & BegDate & "','" & EndDate & "')", True)
                    End If
                    'ItemGLBalTemp2
                    If chkItemLeven1Bals("ItemGLBalTemp2", tYear, tPeriod, BaseFlag, strClsID, AcctID, tWorkDetail, CyID) = 0 Then
                        ' The new uid is the current maximum uid plus one.
                        Dim dtUID As DataTable = SelectRecord("select max(uid)as MaxID from ItemGLBalTemp2").Tables(0)
                        If dtUID Is Nothing Then Return
                        ExecuteAccess("insert into ItemGLBalTemp2 values(" & GLApp.VIsDBNulls(dtUID.Rows(0)("MaxID"), 0) & _
                                             "+1,'" & SqlText(AcctID) & "','" & SqlText(strClsID) & "','" & SqlText(tWorkDetail) & "','" & SqlText(CyID) & "'," & BaseFlag & _
                                             "," & tYear & "," & tPeriod & "," & "" & BegDebit & "," & Debit & "," & Credit & _
                                             "," & YTDDebit & "," & YTDCredit & "," & EndBal & "," & itemLevenl2 & ",'" & _
                                             SqlText(tFullName) & "','" & BegDate & "','" & EndDate & "')", True)
                    End If
                End If
            Next
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            ' Rethrown so RefreshLedger's Catch reports it and the rebuild stops.
            Throw
        End Try
    End Sub
    Private Function chkItemLeven1Bals(ByRef mTableName As String, ByRef mFyear As Integer, ByRef mPeriod As Integer, ByRef mBase As Integer, _
                                       ByRef mClsID As String, ByRef mAcctID As String, ByRef mDetail As String, ByRef mCyID As String) As Integer
        Dim dt As DataTable
        Try
            ' Returns 1 when a row exists for the key and 0 when not. On a Nothing table or an
            ' exception it returns the Integer default 0, which callers treat as absent.
            ' mTableName is placed into the SQL as given.
            dt = SelectRecord("Select top 1 * from " & mTableName & " Where AccountID='" & SqlText(mAcctID) & "' and CurrencyID='" & SqlText(mCyID) & _
                       "' and Base=" & mBase & "  and ClsID='" & SqlText(mClsID) & "' and DetailNumber='" & SqlText(mDetail) & _
                       "' and FYear=" & mFyear & " and Period=" & mPeriod).Tables(0)
            If dt Is Nothing Then Exit Function
            chkItemLeven1Bals = dt.Rows.Count
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Function

    '字符串常量中的单引号加倍
    Private Shared Function SqlText(ByVal value As String) As String
        ' Doubles single quotes for SQL string literals, so a'b becomes a''b; Nothing becomes an
        ' empty string.
        If value Is Nothing Then Return String.Empty
        Return value.Replace("'", "''")
    End Function


    Private Sub frmItemGen_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Switches the shared main menu to the ledger state while this form is active; Closed
        ' switches it back.
        gMainform.ChangeMenuState(MenuState.GenLdg)
    End Sub

    Private Sub frmItemGen_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        gMainform.ChangeMenuState(MenuState.MainFormActive)
        ' Without this, the shared menu would keep calling into the closed form.
        RemoveHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
        ' Clears this form's working table once it is closed.
        ExecuteAccess("delete from ItemGLBalTemp", True)
    End Sub

    Private Sub ItemGenLdg_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ItemGenLdg.DblClick
        Try
            '有记录才能查看明细帐
            If IGenCounts = 0 Then Return
            ' Loaded on first use and kept on GLApp for later calls.
            If GLApp.dtVchDate Is Nothing Then GLApp.dtVchDate = GLApp.getdtVchDate
            ' Cells 3 and 4 of the selected row hold year and period. No matching voucher-date row
            ' ends the action with the alert below.
            Dim rows() As DataRow = GLApp.dtVchDate.Select("Fyear='" & CType(Me.ItemGenLdg.Cell(Me.ItemGenLdg.Sel.Row, 3).Text, String) & "' and Period='" & CType(Me.ItemGenLdg.Cell(Me.ItemGenLdg.Sel.Row, 4).Text, String) & "'")
            If rows IsNot Nothing Then
                If rows.Length = 0 Then
                    Alert("核算项目明细账不能反映启用期间之前的数据。") : Return
                End If
                rows = Nothing
            End If
            If tItemGen Is Nothing Then Return ' 获取当前查看的总帐条的科目代码及名称
            Dim frmSubLdgTemp As frmItemSubLdg = CType(PubModel.getLdgForm(eNoteType.ItemSubLdg, ""), frmItemSubLdg) '打开明细账窗口
            With frmSubLdgTemp.ItemSubFtTemp
                FillCyList(.cbCury, True, True)
                ' The sub-ledger filter copies period range, currency and the movement option from
                ' this filter; the item class is looked up from g_DataV.mClsID.
                .NumUpDoYear1.Value = ItemGlFltTemp.sYear1
                .NumUpDoYear2.Value = ItemGlFltTemp.sYear2
                .NumUpDoPeriod1.Value = ItemGlFltTemp.sPeriod1
                .NumUpDoPeriod2.Value = ItemGlFltTemp.sPeriod2
                .FirstLoadISlFilter = False
                .cbCury.Text = ItemGlFltTemp.sCury
                .chkOnlyShowDC.Checked = ItemGlFltTemp.schkOnlyShowDC
                FillItemClassList(.cbItemClass, 1)
                .cbItemClass.Text = GLApp.getStrItemClass("", g_DataV.mClsID)
                ' The data row of the selection is Sel.Row − 3. Its item and account become both
                ' ends of the sub-ledger's ranges, so the sub-ledger shows exactly that item and
                ' account.
                Dim str As String = Trim(CStr(GLApp.VIsDBNulls(tItemGen.Rows(Me.ItemGenLdg.Sel.Row - 3)("DetailNumber"), 0)))
                .cbItemStartID.Text = str
                .cbItemEndID.Text = .cbItemStartID.Text
                .cbStartAcct.Text = Trim(CStr(GLApp.VIsDBNulls(tItemGen.Rows(Me.ItemGenLdg.Sel.Row - 3)("AccountID"), 0)))
                .cbEndAcct.Text = .cbStartAcct.Text
                ' The form returned by getLdgForm is activated when already visible, otherwise
                ' shown, and is then loaded for the selected item.
                If frmSubLdgTemp.Visible Then
                    frmSubLdgTemp.Activate()
                Else
                    frmSubLdgTemp.Show()
                End If
                frmSubLdgTemp.LoadRefreshItemSubLdg(str)
            End With
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "30033", "获取核算项目明细账数据失败。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Swallows three window messages: the system Close command (title-bar button, system menu),
    ''' double-clicks on the caption, and the drag-move command. The form can't be closed from its
    ''' title bar, maximized by a caption double-click or dragged that way. Me.Close from the
    ''' toolbar still works because it does not go through SC_CLOSE, and every other message reaches
    ''' the base class.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        Const WM_SYSCOMMAND As Integer = &H112
        Const SC_CLOSE As Integer = &HF060
        Const WM_NCLBUTTONDBLCLK As Integer = &HA3
        Const SC_DRAGMOVE As Integer = &HF012

        If (msg.Msg = WM_SYSCOMMAND) AndAlso (CInt(msg.WParam) = SC_CLOSE) Then Return
        If (msg.Msg = WM_NCLBUTTONDBLCLK) Then Return
        If (msg.Msg = WM_SYSCOMMAND) AndAlso (CInt(msg.WParam) = SC_DRAGMOVE) Then Return
        MyBase.WndProc(msg)
    End Sub
End Class
