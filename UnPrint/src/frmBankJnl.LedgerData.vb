' Builds the bank journal for the currently selected account: it fetches that account's bank
' day-book rows for the chosen year/period range, rewrites them into the scratch table
' cn_BankAccTemp with running balances and optional opening, daily, period and year-to-date
' summary rows, then reloads that table into the ledger grid and print header. All work happens in
' RefreshLedgerData, which depends on shared state such as dtCAcct, ActiveAcctRow, the period
' fields iStartYear/iStartPeriod/iEndYear/iEndPeriod, the filter flags in CJnlFltTemp, and the
' cn_* balance fields that GetCn_AcctBal fills in. Rows reach the grid only in the order of
' cn_BankAccTemp's uid column, which this method supplies as a running counter.
Imports LEDGER50Lib
Imports UnPrint.ModDTSCall

Partial Public Class frmBankJnl
    Inherits frmCommon


    '刷新数据
    Private Sub RefreshLedgerData(ByVal mActiveAcctRow As Integer)
        Dim SqlStr As String
        Dim mGstr As String
        Dim cJyDate As Date, cBegDate As Date

        Dim LedgerDate As Date                                '日期
        Dim mAcctid As String                                '科目
        Dim strCurr As String '币别

        Dim dtBal As Double, dtFBal As Double
        Dim AcctNameFYHMC As String, AcctNameFYHZH As String
        Dim drs() As DataRow

        Dim mLedgerDebit As Double, mLedgerCredit As Double, mLedgerAmountFor As Double
        Dim mFyear As Integer, mPeriod As Integer
        Dim EndDate As Integer
        Dim dtTemp As DataTable
        Dim nYear As Integer, nPeriod As Integer, nMonth As Integer
        Dim ColMsg As String, AcctMsg As String
        ' nYear is not a year but the running uid written as the first column of every temp row;
        ' the final grid order comes from it, and the value 2 marks the first detail row.
        Dim I As Integer, r As Integer

        ' The guards below use the shared ActiveAcctRow field, not the mActiveAcctRow parameter;
        ' the parameter only reaches RefreshLedger.
        If Acctblnl Then RefreshLedger(mActiveAcctRow)
        If CAcctCount = 0 Then Exit Sub
        If ActiveAcctRow < 0 Then ActiveAcctRow = 0

        mAcctid = Trim(VIsDBNulls(dtCAcct.Rows(ActiveAcctRow).Item("AccountID"), 0))
        strCurr = Trim(VIsDBNulls(dtCAcct.Rows(ActiveAcctRow).Item("CurrencyID"), 0))
        '是否BWB
        If GLApp.CheckCurrencyIsBWB(strCurr) Then
            ' iCyMode decides further down whether the foreign balance follows AmountFor (foreign
            ' currency) or simply mirrors the debit/credit movement (base currency).
            iCyMode = glTypeBaseCy
        Else
            iCyMode = glTypeForCy
        End If
        nYear = 1

        AcctNameFYHMC = "" : AcctNameFYHZH = ""
        SqlStr = ""

        Try
            ' Only day-book rows whose FID starts with 'B' are taken, joined to cn_Account for the
            ' bank name and account number that the print header uses.
            SqlStr = "SELECT cn_xj_yhrjz.*,cn_Account.Fyhmc,cn_Account.Fyhzh FROM cn_xj_yhrjz,cn_Account where cn_xj_yhrjz.AccountID=cn_Account.AccountID and left(cn_xj_yhrjz.FID,1)='B'"
            ' The range runs from the first day of the start period to the last day of the end
            ' period, e.g. start 2024/3 and end 2024/5 give '2024-03-01' to '2024-05-31'; ordering
            ' by date, group name and number keeps same-day entries in voucher order for the daily
            ' totals.
            SqlStr = SqlStr & " And format(cn_xj_yhrjz.dtdate,'YYYY-MM-dd')>='" & Format(CDate(iStartYear & "-" & iStartPeriod & "-01"), "yyyy-MM-dd") & "' and  format(cn_xj_yhrjz.dtdate,'YYYY-MM-dd')<='" & Format(CDate(iEndYear & "-" & iEndPeriod & "-" & DateTime.DaysInMonth(CInt(iEndYear), CInt(iEndPeriod))), "yyyy-MM-dd") & "'"
            SqlStr = SqlStr & " AND cn_xj_yhrjz.AccountID='" & SqlText(mAcctid) & "' AND cn_xj_yhrjz.CurrencyID='" & SqlText(strCurr) & "'"
            SqlStr = SqlStr & " Order By dtdate,groupname,groupnumber"
            CCounts = 0
            ' Resetting the grid to two rows and CCounts to zero first means any early Exit Sub
            ' leaves an empty journal rather than stale rows.
            BJnlLdg.Face.Rows = 2

            ' The zero padding is done after the query text is built and persists in the shared
            ' field, so it affects only the later branch that rebuilds dates from iStartPeriod.
            If iStartPeriod.Length < 2 Then iStartPeriod = "0" & iStartPeriod
            ' The scratch table is shared by every insert below, so it must be emptied first; if
            ' the delete fails nothing is generated.
            If Not ExecuteAccess("delete from cn_BankAccTemp", True) Then Exit Sub
            dtTemp = SelectRecord(SqlStr).Tables(0)
            If dtTemp Is Nothing Then Exit Sub
            '按月分账户显示字段fyhmc fyhzh
            If dtTemp.Rows.Count = 0 Then
                ' With no transactions the journal covers only the start period, from its first
                ' day (cBegDate) to its last day (cJyDate).
                cBegDate = CDate(iStartYear & "-" & iStartPeriod & "-01")
                EndDate = DateTime.DaysInMonth(CInt(iStartYear), CInt(iStartPeriod))
                cJyDate = CDate(iStartYear & "-" & iStartPeriod & "-" & EndDate)
                ' The bank name and number must come from dtcn_Acct here because there is no
                ' day-book row to carry them; the table is loaded on first use.
                If dtcn_Acct Is Nothing Then dtcn_Acct = getdtcn_Acct()
                drs = dtcn_Acct.Select("AccountID='" & SqlText(mAcctid) & "'")
                If Not drs Is Nothing Then
                    If drs.Length > 0 Then
                        AcctNameFYHMC = VIsDBNulls(drs(0)("FYHMC"), 0)
                        AcctNameFYHZH = VIsDBNulls(drs(0)("FYHzh"), 0)
                    End If
                End If
                '正常显示或从未制单，显示余额及期初
                Call GetCn_AcctBal(CInt(iStartYear), CInt(iStartPeriod), mAcctid, strCurr)
                ' Closing balance is opening plus debits minus credits, e.g. 1000 + 300 - 120 =
                ' 1180, in both base and foreign amounts.
                dtBal = cn_BegBal + cn_DeBal - cn_CrBal
                dtFBal = cn_BegBalFor + cn_DeBalFor - cn_CrBalFor
                If CJnlFltTemp.schkShowBeg Then
                    ' Every summary row here increments nYear before inserting, so the first row
                    ' written gets uid 2.
                    nYear = nYear + 1
                    ' The opening row puts cn_BegBal and cn_BegBalFor where detail rows hold debit
                    ' and credit, leaves the running balance columns zero, and fills the last four
                    ' columns with the beginning debit/credit figures.
                    If Not ExecuteAccess("insert into cn_BankAccTemp values(" & nYear & "," & iStartPeriod & ",'" & cBegDate & "','',0,'" & SqlText(strCurr) & "',0,'   期 初 余 额','" & SqlText(mAcctid) & _
                        "','','',0," & cn_BegBal & "," & cn_BegBalFor & ",'','',0,0,0,0,'" & SqlText(AcctNameFYHMC) & "','" & SqlText(AcctNameFYHZH) & "'," & cn_BegDeBal & "," & cn_BegCrBal & "," & cn_BegDeBalFor & "," & cn_BegCrBalFor & ")", True) Then Exit Sub
                End If
                If CJnlFltTemp.schkShowSumBal Then
                    nYear = nYear + 1
                    ' Period-total rows carry base debit/credit, then foreign debit/credit, then
                    ' the closing balances computed above.
                    If Not ExecuteAccess("insert into cn_BankAccTemp values(" & nYear & "," & iStartPeriod & ",'" & cJyDate & "','',0,'" & SqlText(strCurr) & "',0,'   本 期 合 计','" & SqlText(mAcctid) & _
                        "','','',0," & cn_DeBal & "," & cn_CrBal & ",'',''," & cn_DeBalFor & "," & cn_CrBalFor & "," & dtBal & "," & dtFBal & ",'" & SqlText(AcctNameFYHMC) & "','" & SqlText(AcctNameFYHZH) & "',0,0,0,0)", True) Then Exit Sub
                End If
                If CJnlFltTemp.schkShowYTDBal Then
                    nYear = nYear + 1
                    If Not ExecuteAccess("insert into cn_BankAccTemp values(" & nYear & "," & iStartPeriod & ",'" & cJyDate & "','',0,'" & SqlText(strCurr) & "',0,'   本 年 累 计','" & SqlText(mAcctid) & _
                        "','','',0," & cn_YtdDeBal & "," & cn_YtdCrBal & ",'',''," & cn_YtdDeBalFor & "," & cn_YtdCrBalFor & "," & dtBal & "," & dtFBal & ",'" & SqlText(AcctNameFYHMC) & "','" & SqlText(AcctNameFYHZH) & "',0,0,0,0)", True) Then Exit Sub
                End If
            Else
                ' The first fetched row fixes the period whose opening balance seeds the running
                ' balance.
                mPeriod = VIsDBNulls(dtTemp.Rows(0)("Period"), 1)
                mFyear = VIsDBNulls(dtTemp.Rows(0)("Fyear"), 1)
                strCurr = VIsDBNulls(dtTemp.Rows(0).Item("CurrencyID"), 0)
                cBegDate = CDate(mFyear & "-" & mPeriod & "-01")
                AcctNameFYHMC = VIsDBNulls(dtTemp.Rows(0)("Fyhmc"), 0)
                AcctNameFYHZH = VIsDBNulls(dtTemp.Rows(0)("Fyhzh"), 0)
                Call GetCn_AcctBal(mFyear, mPeriod, mAcctid, strCurr)

                If CJnlFltTemp.schkShowBeg Then
                    ' nYear is deliberately left at 1 here, so the first detail row becomes 2
                    ' whether or not the opening row is shown.
                    If Not ExecuteAccess("insert into cn_BankAccTemp values(" & nYear & "," & mPeriod & ",'" & cBegDate & "','',0,'" & SqlText(strCurr) & "',0,'   期 初 余 额','" & SqlText(mAcctid) & _
                        "','','',0," & cn_BegBal & "," & cn_BegBalFor & ",'','',0,0,0,0,'" & SqlText(AcctNameFYHMC) & "','" & SqlText(AcctNameFYHZH) & "'," & cn_BegDeBal & "," & cn_BegCrBal & "," & cn_BegDeBalFor & "," & cn_BegCrBalFor & ")", True) Then Exit Sub
                End If
                ' Without the period list in dtcn_date the method stops before reloading the grid,
                ' leaving at most the opening row in the scratch table.
                If dtcn_date Is Nothing Then Exit Sub
                If dtcn_date.Rows.Count = 0 Then Exit Sub
                mGstr = ""

                ' Each entry in dtcn_date selects one year/period; nPeriod holds the year and
                ' nMonth the period as the code reads them.
                For I = 0 To dtcn_date.Rows.Count - 1
                    nPeriod = dtcn_date.Rows(I).Item("FYear")
                    nMonth = dtcn_date.Rows(I).Item("Period")

                    ' Periods with no matching day-book rows add nothing, not even summary rows.
                    drs = dtTemp.Select("FYear='" & nPeriod & "' and Period='" & nMonth & "'")
                    If Not drs Is Nothing Then
                        If drs.Length > 0 Then
                            For r = 0 To drs.Length - 1
                                nYear = nYear + 1
                                mPeriod = drs(r).Item("period")
                                mFyear = drs(r).Item("Fyear")
                                LedgerDate = drs(r).Item("dtdate")

                                mGstr = VIsDBNulls(drs(r)("AccountID"), 0)
                                mLedgerAmountFor = VIsDBNulls(drs(r)("AmountFor"), 1)
                                mLedgerDebit = VIsDBNulls(drs(r)("DebitTotal"), 1) '--借方
                                mLedgerCredit = VIsDBNulls(drs(r)("CreditTotal"), 1) '--贷方

                                ' Running balances are carried across rows and periods in
                                ' dtBal/dtFBal; only the first detail row (nYear = 2) starts from
                                ' the opening balance.
                                If iCyMode = glTypeForCy Then
                                    If nYear = 2 Then
                                        If mLedgerDebit <> 0 Then
                                            ' In foreign currency AmountFor is added when the row
                                            ' has a debit and subtracted otherwise, e.g. opening
                                            ' 500, debit row AmountFor 80 gives 580.
                                            dtFBal = cn_BegBalFor + mLedgerAmountFor
                                        Else
                                            dtFBal = cn_BegBalFor - mLedgerAmountFor
                                        End If
                                        dtBal = cn_BegBal + mLedgerDebit - mLedgerCredit
                                    Else
                                        ' Later foreign-currency rows move the base balance by one
                                        ' side only: the debit if non-zero, otherwise the credit,
                                        ' e.g. 1200 then a credit of 50 gives 1150.
                                        If mLedgerDebit <> 0 Then
                                            dtFBal = dtFBal + mLedgerAmountFor
                                            dtBal = dtBal + mLedgerDebit
                                        Else
                                            dtFBal = dtFBal - mLedgerAmountFor
                                            dtBal = dtBal - mLedgerCredit
                                        End If
                                    End If
                                Else
                                    ' For base currency both balances move by debit minus credit,
                                    ' so dtFBal tracks dtBal plus any difference between the two
                                    ' opening balances.
                                    If nYear = 2 Then
                                        dtBal = cn_BegBal + mLedgerDebit - mLedgerCredit
                                        dtFBal = cn_BegBalFor + mLedgerDebit - mLedgerCredit
                                    Else
                                        dtBal += mLedgerDebit - mLedgerCredit
                                        dtFBal += mLedgerDebit - mLedgerCredit
                                    End If
                                End If

                                If CJnlFltTemp.schkShowSub Then '带出下级科目
                                    ' Detail rows are written only when schkShowSub is set, but
                                    ' the running balances above are updated either way, so later
                                    ' summary rows stay correct.
                                    If Not ExecuteAccess("insert into  cn_BankAccTemp values (" & nYear & "," & mPeriod & ",'" & LedgerDate & "','" & SqlText(VIsDBNulls(drs(r)("groupname"), 0)) & "'," & _
                                    VIsDBNulls(drs(r)("groupnumber"), 1) & "," & _
                                    "'" & SqlText(VIsDBNulls(drs(r)("CurrencyID"), 0)) & "'," & VIsDBNulls(drs(r)("ExchangeRate"), 1) & ",'" & SqlText(VIsDBNulls(drs(r)("Explanation"), 0)) & "','" & SqlText(mGstr) & _
                                    "','" & SqlText(VIsDBNulls(drs(r)("AccountID2"), 0)) & "'," & _
                                    "'" & SqlText(VIsDBNulls(drs(r)("FAcctidside"), 0)) & "'," & mLedgerAmountFor & "," & mLedgerDebit & "," & mLedgerCredit & "," & _
                                    "'" & SqlText(VIsDBNulls(drs(r)("SettleType"), 0)) & "','" & SqlText(VIsDBNulls(drs(r)("SettleNo"), 0)) & "',0,0," & dtBal & "," & dtFBal & ",'" & SqlText(AcctNameFYHMC) & "','" & SqlText(AcctNameFYHZH) & _
                                        "',0,0,0,0)", True) Then Exit Sub
                                End If

                                ' cJyDate becomes the last day of the row's month and dates the
                                ' period and year-to-date rows written after the loop.
                                EndDate = DateTime.DaysInMonth(mFyear, mPeriod)
                                cJyDate = CStr(mFyear) & "-" & CStr(mPeriod) & "-" & EndDate

                                If CJnlFltTemp.schkShowDBal Then
                                    ' If the daily figures cannot be fetched the rest of this
                                    ' period's rows are skipped, but the period summaries below
                                    ' are still written.
                                    If Not GLApp.getCn_DCDay(mGstr, strCurr, LedgerDate) Then Exit For
                                    ' A daily-total row is written only when the next row has a
                                    ' different date or this is the period's last row, so each
                                    ' date gets one total using cn_DeBalST/cn_CrBalST and the
                                    ' balance after its last entry.
                                    If r < (drs.Length - 1) Then
                                        If LedgerDate <> CDate(drs(r + 1)("dtdate")) Then
                                            nYear = nYear + 1
                                            If Not ExecuteAccess("insert into cn_BankAccTemp values(" & nYear & "," & mPeriod & ",'" & LedgerDate & "','',0,'" & SqlText(strCurr) & "',0,'   本 日 合 计','" & SqlText(mAcctid) & _
                                                "','',''," & mLedgerAmountFor & "," & cn_DeBalST & "," & cn_CrBalST & ",'','',0,0," & dtBal & "," & dtFBal & ",'" & SqlText(AcctNameFYHMC) & "','" & SqlText(AcctNameFYHZH) & "',0,0,0,0)", True) Then Exit Sub
                                        End If
                                    Else
                                        nYear = nYear + 1
                                        If Not ExecuteAccess("insert into cn_BankAccTemp values(" & nYear & "," & mPeriod & ",'" & LedgerDate & "','',0,'" & SqlText(strCurr) & "',0,'   本 日 合 计','" & SqlText(mAcctid) & _
                                            "','',''," & mLedgerAmountFor & "," & cn_DeBalST & "," & cn_CrBalST & ",'','',0,0," & dtBal & "," & dtFBal & ",'" & SqlText(AcctNameFYHMC) & "','" & SqlText(AcctNameFYHZH) & "',0,0,0,0)", True) Then Exit Sub
                                    End If
                                End If
                            Next r
                            ' Balances are refetched for the period just processed so the period
                            ' and year-to-date rows show that period's totals, while the balance
                            ' columns keep the running dtBal/dtFBal.
                            GetCn_AcctBal(mFyear, mPeriod, mAcctid, strCurr)
                            If CJnlFltTemp.schkShowSumBal Then
                                nYear = nYear + 1
                                If Not ExecuteAccess("insert into cn_BankAccTemp values(" & nYear & "," & mPeriod & ",'" & cJyDate & "','',0,'" & SqlText(strCurr) & "',0,'   本 期 合 计','" & SqlText(mAcctid) & _
                                    "','','',0," & cn_DeBal & "," & cn_CrBal & ",'',''," & cn_DeBalFor & "," & cn_CrBalFor & "," & dtBal & "," & dtFBal & ",'" & SqlText(AcctNameFYHMC) & "','" & SqlText(AcctNameFYHZH) & "',0,0,0,0)", True) Then Exit Sub
                            End If
                            If CJnlFltTemp.schkShowYTDBal Then
                                nYear = nYear + 1
                                If Not ExecuteAccess("insert into cn_BankAccTemp values(" & nYear & "," & mPeriod & ",'" & cJyDate & "','',0,'" & SqlText(strCurr) & "',0,'   本 年 累 计','" & SqlText(mAcctid) & _
                                    "','','',0," & cn_YtdDeBal & "," & cn_YtdCrBal & ",'',''," & cn_YtdDeBalFor & "," & cn_YtdCrBalFor & "," & dtBal & "," & dtFBal & ",'" & SqlText(AcctNameFYHMC) & "','" & SqlText(AcctNameFYHZH) & "',0,0,0,0)", True) Then Exit Sub
                            End If
                        End If
                        ' Clearing drs keeps a period without matches from reusing the previous
                        ' period's rows.
                        drs = Nothing
                    End If
                Next I
            End If

            ' Reading back by uid restores the order in which rows were numbered above.
            dtCash = SelectRecord("select * from cn_BankAccTemp order by uid").Tables(0)
            If Not dtCash Is Nothing Then
                CCounts = dtCash.Rows.Count
                If CCounts = 0 Then Exit Sub
                ' The grid keeps its two extra rows beyond the data rows; with zero rows the
                ' method exits before the column layout is reapplied.
                BJnlLdg.Face.Rows = CCounts + 2

                ' Header text is taken from the first temp row, which always belongs to the
                ' selected account.
                ColMsg = "科目：[" & Trim(VIsDBNulls(dtCash.Rows(0).Item("AccountID"), 0)) & "]" & GetCn_AcctName(VIsDBNulls(dtCash.Rows(0).Item("AccountID"), 0))
                AcctNameFYHMC = VIsDBNulls(dtCash.Rows(0).Item("Fyhmc"), 0)
                AcctNameFYHZH = VIsDBNulls(dtCash.Rows(0).Item("Fyhzh"), 0)
                If AcctNameFYHMC = "" Then
                    StrCy = ""
                Else
                    StrCy = "银行：" & AcctNameFYHMC
                End If
                If AcctNameFYHZH = "" Then
                    StrCy = StrCy + ""
                Else
                    ' Bank name and account number are each added only when present, so an account
                    ' without them shows just the currency.
                    StrCy = StrCy & " 账号：" & AcctNameFYHZH
                End If
                ' The currency label is resolved through GetCyIDFromList before both header
                ' strings are handed to the print object.
                StrCy = StrCy & "  币别：" & GetCyIDFromList("", VIsDBNulls(dtCash.Rows(0).Item("CurrencyID"), 0))
                BJnlNPrint.MSG2 = StrCy
                AcctMsg = ColMsg
                BJnlNPrint.AcctMSG = AcctMsg
            End If
            '默认账簿显示的行/列宽
            InitLdgColWidth()
            ' Column widths are set before merging and formatting, which apply to the resized
            ' grid.
            SetLdgColMerged()
            SetLdgFormat()

            '设置账簿字体
            If CCounts > 0 Then BJnlLdg.Font = GLApp.getLedgerFont("BankJnl")
            If Not dtTemp Is Nothing Then
                dtTemp = Nothing
            End If
        Catch ex As Exception
            ' Any failure while building is logged with the full exception text and reported under
            ' message code 34006; the scratch table may hold a partial journal.
            Call WriteErrorLogs(ex.ToString)
            MsgShow(ex, "34006", "生成数据失败。", "")
            Exit Sub
        End Try

    End Sub

End Class
