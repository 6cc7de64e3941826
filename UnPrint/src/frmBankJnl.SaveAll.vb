' Fills the temporary table cn_AllBankAccTemp with a bank journal for one account and currency
' over the selected period range, then reads those rows back into dtAllCs. SaveCn_AllAcct reads
' journal lines from cn_xj_yhrjz joined to cn_Account. Before each block of totals it calls
' GetCn_AcctBal, which sets the shared cn_* balance fields. It then inserts opening, detail,
' daily, period and year-to-date rows as the CJnlFltTemp switches ask. Each inserted row takes the
' next value of the UID counter passed in as mUID, and the final read sorts by UID, so insert
' order is display order.
Imports System.Data.SqlClient
Imports System.Data.OleDb

Partial Public Class frmBankJnl
    Inherits frmCommon


    '生成数据
    Private Sub SaveCn_AllAcct(ByVal mCAcctID As String, ByVal mCyID As String, ByVal mUID As Integer)
        ' The detail row whose UID equals this value is the first one, and it starts the running
        ' balances from the opening balance rather than from the previous row.
        Dim iFirstUID As Integer = mUID + 1 '第一条明细的序号
        Dim sSQL, FCashierName, FChecker As String
        Dim dbJF, FDebit As Double '借方金额
        Dim dbDF, FCredit As Double '贷方金额
        Dim dbJFForExc, FDebitFor As Double '原币借方发生额
        Dim dbDFForExc, FCreditFor As Double '原币贷方发生额
        Dim dbBalAmt, FBalanceDir As Double '余额
        Dim dbBalAmtForExc As Double '余额
        Dim dblLjf As Double '累计借方
        Dim dblLdf As Double '累计贷方
        Dim k, iCount, iLoopCount As Integer
        Dim j, iMonth As Integer
        Dim nowDate As Date
        Dim iYear As Integer
        Dim dtdate, dtnowmonthdate, dtyearmonthdate, dtDatecn As DateTime
        Dim i, iStartBal, iNowBal, iNextBal As Integer
        Dim arrTemp() As DataRow
        Dim FCheckerTemp, Fbook As String
        Dim itotAmountFor, itotDebit, itotCredit As Double '借贷方小计
        Dim iLastBal, j1, R1, C As Integer
        Dim sLastTemp, sCnCurrName, sAcctName As String '备注
        Dim sAuxiliaryName As String
        Dim nowDataday As Date
        Dim arrday() As DataRow
        Dim k1 As Integer
        Dim FCheckerCode As String
        FCheckerCode = String.Empty '用于存放本日   本月 本年比较时的记账标志
        sLastTemp = String.Empty '预定义记账标志  
        sCnCurrName = String.Empty '预定义货币名称
        sAcctName = String.Empty '预定义账户名称
        sAuxiliaryName = String.Empty
        Try
            '重数
            sSQL = "SELECT cn_xj_yhrjz.*,cn_Account.Fyhmc,cn_Account.Fyhzh FROM cn_xj_yhrjz,cn_Account where cn_xj_yhrjz.AccountID=cn_Account.AccountID and left(cn_xj_yhrjz.FID,1)='B'"
            ' Both sides are formatted as year-month-day text, so text comparison follows date
            ' order. The upper bound is the last day of the end period taken from DaysInMonth, so
            ' an end period of 2 in a leap year gives day 29.
            sSQL = sSQL & " And format(cn_xj_yhrjz.dtdate,'YYYY-MM-dd')>='" & Format(CDate(iStartYear & "-" & iStartPeriod & "-01"), "yyyy-MM-dd") & "' and  format(cn_xj_yhrjz.dtdate,'YYYY-MM-dd')<='" & Format(CDate(iEndYear & "-" & iEndPeriod & "-" & DateTime.DaysInMonth(CInt(iEndYear), CInt(iEndPeriod))), "yyyy-MM-dd") & "'"


            ' Sorting by date, then group name and number, fixes the order of lines within a day,
            ' which the daily-total check below relies on to find the last line of each date.
            sSQL = sSQL & " AND cn_xj_yhrjz.AccountID='" & Replace(mCAcctID, "'", "''") & "' AND cn_xj_yhrjz.CurrencyID='" & Replace(mCyID, "'", "''") & "' Order By dtdate,groupname,groupnumber"

            ' The padding happens after the query is built, so it only affects the date strings
            ' and period values written into later inserts; "3" becomes "03".
            If iStartPeriod.Length < 2 Then
                iStartPeriod = "0" + iStartPeriod
            End If


            Dim dtAcc1 As DataTable = SelectRecord(sSQL).Tables(0)
            If dtAcc1 Is Nothing Then Exit Sub

            ' With no journal lines in the range, only the summary rows of the start period are
            ' written, all built from the balances GetCn_AcctBal sets.
            If dtAcc1.Rows.Count = 0 Then
                Dim TempBeginDate As Date
                TempBeginDate = CDate(iStartYear & "-" & iStartPeriod & "-01")
                Dim EndDate As Integer '期初日期
                Dim curDate As Date  '期初日期
                EndDate = DateTime.DaysInMonth(CInt(iStartYear), CInt(iStartPeriod))
                curDate = CDate(iStartYear & "-" & iStartPeriod & "-" & EndDate)
                Dim TempDateTotal As Date

                Dim drTemp() As DataRow
                ' Account name and number come from the cached account table because there is no
                ' journal row to take them from; with no match they stay empty.
                drTemp = dtcn_Acct.Select("AccountID='" & Replace(mCAcctID, "'", "''") & "'")
                If Not drTemp Is Nothing AndAlso drTemp.Length > 0 Then sAcctName = drTemp(0).Item("FYHMC") : sAuxiliaryName = drTemp(0).Item("FYHzh")

                GetCn_AcctBal(CInt(iStartYear), CInt(iStartPeriod), mCAcctID, mCyID)
                ' Closing balance of the start period is opening plus period debit minus period
                ' credit, e.g. 1000 + 300 - 100 = 1200; the same is done for the foreign amounts.
                dbBalAmt = (cn_BegBal + cn_DeBal - cn_CrBal)
                dbBalAmtForExc = (cn_BegBalFor + cn_DeBalFor - cn_CrBalFor)
                If CJnlFltTemp.schkShowBeg = True Then '显示年初余额
                    mUID = mUID + 1
                    ' Values are positional: the opening row puts cn_BegBal and cn_BegBalFor in
                    ' the debit and credit slots and the opening debit/credit split in the last
                    ' four columns, leaving the balance columns zero.
                    sSQL = "insert into cn_AllBankAccTemp values(" & mUID & "," & iStartPeriod & ",'" & TempBeginDate & "','',0,'" & SqlText(mCyID) & "',0,'   期 初 余 额','" & SqlText(mCAcctID) & "','','',0," & cn_BegBal & "," & cn_BegBalFor & ",'','',0,0,0,0,'" & SqlText(sAcctName) & "','" & SqlText(sAuxiliaryName) & "'," & cn_BegDeBal & "," & cn_BegCrBal & "," & cn_BegDeBalFor & "," & cn_BegCrBalFor & ")"
                    If ExecuteAccess(sSQL, True) <> True Then Exit Sub
                End If
                If CJnlFltTemp.schkShowSumBal = True Then
                    mUID = mUID + 1
                    ' The two values after the empty settlement columns hold the foreign-currency
                    ' period totals, followed by the local and foreign closing balances.
                    sSQL = "insert into cn_AllBankAccTemp values(" & mUID & "," & iStartPeriod & ",'" & curDate & "','',0,'" & SqlText(mCyID) & "',0,'   本 期 合 计','" & SqlText(mCAcctID) & "','','',0," & cn_DeBal & "," & cn_CrBal & ",'',''," & cn_DeBalFor & "," & cn_CrBalFor & "," & dbBalAmt & "," & dbBalAmtForExc & ",'" & SqlText(sAcctName) & "','" & SqlText(sAuxiliaryName) & "',0,0,0,0)"
                    If ExecuteAccess(sSQL, True) <> True Then Exit Sub

                End If
                If CJnlFltTemp.schkShowYTDBal = True Then
                    mUID = mUID + 1

                    ' Year-to-date totals take the same slots as the period totals and carry the
                    ' same closing balances.
                    sSQL = "insert into cn_AllBankAccTemp values(" & mUID & "," & iStartPeriod & ",'" & curDate & "','',0,'" & SqlText(mCyID) & "',0,'   本 年 累 计','" & SqlText(mCAcctID) & "','','',0," & cn_YtdDeBal & "," & cn_YtdCrBal & ",'','',"
                    sSQL = sSQL & cn_YtdDeBalFor & "," & cn_YtdCrBalFor & _
                    "," & dbBalAmt & "," & dbBalAmtForExc & ",'" & SqlText(sAcctName) & "','" & SqlText(sAuxiliaryName) & "',0,0,0,0)"
                    If ExecuteAccess(sSQL, True) <> True Then Exit Sub
                End If
            Else '不是空记录集
                'Get First Data


                iStartBal = CInt(VIsDBNulls(dtAcc1.Rows(0).Item("Period"), 1))
                ' Year, currency and account names are taken from the earliest journal line; mCyID
                ' is overwritten here, so the final read of the temp table uses that line's
                ' currency.
                iYear = CInt(VIsDBNulls(dtAcc1.Rows(0).Item("Fyear"), 1))
                mCyID = VIsDBNulls(dtAcc1.Rows(0).Item("CurrencyID"), 0)
                sAcctName = VIsDBNulls(dtAcc1.Rows(0).Item("Fyhmc"), 0) : sAuxiliaryName = VIsDBNulls(dtAcc1.Rows(0).Item("Fyhzh"), 0)
                dtnowmonthdate = CDate(iYear & "-" & iStartBal & "-" & "01")
                ' Sets the opening balances of the first period that has journal lines, which seed
                ' the running balances on the first detail row.
                GetCn_AcctBal(CInt(iYear), CInt(iStartBal), mCAcctID, mCyID)

                If CJnlFltTemp.schkShowBeg = True Then
                    ' Unlike the empty case, mUID is not incremented here, so the opening row
                    ' reuses the incoming UID and the first detail row still gets iFirstUID.
                    sSQL = "insert into cn_AllBankAccTemp values(" & mUID & "," & iStartBal & ",'" & _
                    dtnowmonthdate & "','',0,'" & SqlText(mCyID) & "',0,'   期 初 余 额','" & SqlText(mCAcctID) & "','','',0," & cn_BegBal & "," & cn_BegBalFor & ",'','',0,0,0,0,'" & _
                    SqlText(sAcctName) & "','" & SqlText(sAuxiliaryName) & "'," & cn_BegDeBal & "," & cn_BegCrBal & "," & cn_BegDeBalFor & "," & cn_BegCrBalFor & ")"
                    If ExecuteAccess(sSQL, True) <> True Then Exit Sub


                End If '显示年初额
                '数据逐一取出
                '数据逐一取出
                If dtcn_date Is Nothing Then Exit Sub
                ' dtcn_date supplies the year and period pairs in reporting order; without any, no
                ' detail or totals are written.
                If dtcn_date.Rows.Count = 0 Then Exit Sub

                Dim bMonthChange As Boolean

                For k1 = 0 To dtcn_date.Rows.Count - 1
                    Dim tempyear As Integer
                    Dim tempmonth As Integer
                    Dim ts As String
                    tempyear = CInt(dtcn_date.Rows(k1).Item("FYear"))
                    tempmonth = CInt(dtcn_date.Rows(k1).Item("Period"))
                    ' Picks this month's lines from the loaded set, keeping the query's date
                    ' order; a month with no lines is skipped and gets no totals.
                    arrday = dtAcc1.Select("FYear='" & tempyear & "' and Period='" & tempmonth & "'")
                    If arrday Is Nothing Then Continue For
                    If arrday.Length <= 0 Then Continue For

                    For k = 0 To arrday.Length - 1
                        mUID = mUID + 1
                        iStartBal = CInt(arrday(k).Item("period"))
                        iYear = CInt(arrday(k).Item("Fyear"))
                        nowDate = arrday(k).Item("dtdate")
                        ' The line's own AccountID is kept for the daily totals lookup below.
                        FCheckerCode = VIsDBNulls(arrday(k).Item("AccountID"), 0)
                        ' AmountFor, DebitTotal and CreditTotal feed the running balances: dbDF
                        ' carries the local one and dbBalAmt the one seeded from the foreign
                        ' opening balance.
                        dbBalAmtForExc = VIsDBNulls(arrday(k).Item("AmountFor"), 1)
                        dbDFForExc = VIsDBNulls(arrday(k).Item("DebitTotal"), 1)
                        dbJFForExc = VIsDBNulls(arrday(k).Item("CreditTotal"), 1)
                        ' In the glTypeForCy mode the foreign balance moves by AmountFor, added
                        ' when the line has a debit and subtracted otherwise, while the local
                        ' balance moves by debit or credit. Example: opening 500 foreign and 1000
                        ' local, plus a line with debit 200 and AmountFor 30, gives 530 and 1200.
                        If iCyMode = glTypeForCy Then
                            If mUID = iFirstUID Then
                                If dbDFForExc <> 0 Then
                                    dbBalAmt = (cn_BegBalFor + dbBalAmtForExc)
                                Else
                                    dbBalAmt = (cn_BegBalFor - dbBalAmtForExc)
                                End If
                                dbDF = cn_BegBal + dbDFForExc - dbJFForExc
                            Else
                                If dbDFForExc <> 0 Then
                                    dbBalAmt = dbBalAmt + dbBalAmtForExc


                                    dbDF = dbDF + dbDFForExc
                                Else
                                    dbBalAmt = dbBalAmt - dbBalAmtForExc

                                    ' A line with no debit lowers the local balance by its credit
                                    ' only.
                                    dbDF = dbDF - dbJFForExc

                                End If
                            End If

                        Else
                            ' In other modes both running balances move by debit minus credit,
                            ' seeded from cn_BegBal and cn_BegBalFor on the first detail row.
                            If mUID = iFirstUID Then
                                dbDF = cn_BegBal + dbDFForExc - dbJFForExc
                                dbBalAmt = (cn_BegBalFor + dbDFForExc - dbJFForExc)
                            Else
                                dbDF = dbDF + dbDFForExc - dbJFForExc
                                dbBalAmt = dbBalAmt + dbDFForExc - dbJFForExc
                            End If
                        End If

                        ' Detail row: the line's amount, debit and credit, followed by the running
                        ' local and foreign balances.
                        If CJnlFltTemp.schkShowSub = True Then '该科目下生成以本科目为科目对方的明细
                            ' A failed insert leaves this month's line loop, but the month's
                            ' period and year totals are still written.
                            If ExecuteAccess("insert into  cn_AllBankAccTemp values (" & mUID & "," & iStartBal & ",'" & nowDate & "','" & _
                            SqlText(VIsDBNulls(arrday(k).Item("groupname"), 0)) & "'," & VIsDBNulls(arrday(k).Item("groupnumber"), 1) & "," & "'" & SqlText(VIsDBNulls(arrday(k).Item("CurrencyID"), 0)) & "'," & _
                            VIsDBNulls(arrday(k).Item("ExchangeRate"), 1) & ",'" & SqlText(VIsDBNulls(arrday(k).Item("Explanation"), 0)) & "','" & SqlText(FCheckerCode) & "','" & SqlText(VIsDBNulls(arrday(k).Item("AccountID2"), 0)) & _
                            "'," & "'" & SqlText(VIsDBNulls(arrday(k).Item("FAcctidside"), 0)) & "'," & dbBalAmtForExc & "," & dbDFForExc & "," & _
                            dbJFForExc & "," & "'" & SqlText(VIsDBNulls(arrday(k).Item("SettleType"), 0)) & "','" & SqlText(VIsDBNulls(arrday(k).Item("SettleNo"), 0)) & "',0,0," & dbDF & "," & dbBalAmt & ",'" & _
                            SqlText(sAcctName) & "','" & SqlText(sAuxiliaryName) & "',0,0,0,0)", True) = False Then Exit For

                        End If

                        ' Last day of the line's month, used as the date of the period and
                        ' year-to-date rows.
                        iMonth = DateTime.DaysInMonth(iYear, iStartBal)
                        dtyearmonthdate = CDate(iYear & "-" & iStartBal & "-" & iMonth)

                        If CJnlFltTemp.schkShowDBal = True Then
                            ' getCn_DCDay is called for every line, and the daily row uses
                            ' cn_DeBalST and cn_CrBalST; a False result ends the month's line
                            ' loop.
                            If getCn_DCDay(FCheckerCode, mCyID, nowDate) = False Then Exit For
                            ' A daily total follows the last line of each date: either the next
                            ' line has another date or this is the month's last line. Lines dated
                            ' 3, 3 and 5 get totals after the second and third.
                            If k < arrday.Length - 1 Then
                                If nowDate <> CDate(arrday(k + 1).Item("dtdate")) Then
                                    mUID = mUID + 1
                                    sSQL = "insert into cn_AllBankAccTemp values(" & mUID & "," & iStartBal & ",'" & nowDate & "','',0,'" & SqlText(mCyID) & "',0,'   本 日 合 计','" & SqlText(mCAcctID) & "','','',"
                                    ' The day row carries the current line's AmountFor, the day's
                                    ' debit and credit, and the running balances as of that line.
                                    sSQL = sSQL & dbBalAmtForExc & "," & cn_DeBalST & "," & cn_CrBalST
                                    sSQL = sSQL & ",'','',0,0," & dbDF & "," & dbBalAmt & ",'" & SqlText(sAcctName) & "','" & SqlText(sAuxiliaryName) & "',0,0,0,0)"
                                    If ExecuteAccess(sSQL, True) <> True Then Exit Sub


                                End If

                            Else
                                mUID = mUID + 1
                                sSQL = "insert into cn_AllBankAccTemp values(" & mUID & "," & iStartBal & ",'" & nowDate & "','',0,'" & SqlText(mCyID) & "',0,'   本 日 合 计','" & SqlText(mCAcctID) & "','','',"
                                sSQL = sSQL & dbBalAmtForExc & "," & cn_DeBalST & "," & cn_CrBalST
                                sSQL = sSQL & ",'','',0,0," & dbDF & "," & dbBalAmt & ",'" & SqlText(sAcctName) & "','" & SqlText(sAuxiliaryName) & "',0,0,0,0)"
                                If ExecuteAccess(sSQL, True) <> True Then Exit Sub

                            End If

                        End If

                    Next

                    ' Refreshes the period and year-to-date totals for the month just written;
                    ' iYear and iStartBal still hold the last line's year and period.
                    GetCn_AcctBal(CInt(iYear), CInt(iStartBal), mCAcctID, mCyID)


                    If CJnlFltTemp.schkShowSumBal = True Then
                        mUID = mUID + 1


                        ' Period row balances are the running balances after the month's last
                        ' line, not values from GetCn_AcctBal.
                        sSQL = "insert into cn_AllBankAccTemp values(" & mUID & "," & iStartBal & ",'" & dtyearmonthdate & "','',0,'" & SqlText(mCyID) & "',0,'   本 期 合 计','" & SqlText(mCAcctID) & "','','',0," & cn_DeBal & "," & cn_CrBal
                        sSQL = sSQL & ",'','',"
                        sSQL = sSQL & cn_DeBalFor & "," & cn_CrBalFor & "," & dbDF & "," & dbBalAmt & ",'" & SqlText(sAcctName) & "','" & SqlText(sAuxiliaryName) & "',0,0,0,0)"
                        If ExecuteAccess(sSQL, True) <> True Then Exit Sub

                    End If
                    If CJnlFltTemp.schkShowYTDBal = True Then
                        mUID = mUID + 1

                        sSQL = "insert into cn_AllBankAccTemp values(" & mUID & "," & iStartBal & ",'" & dtyearmonthdate & "','',0,'" & SqlText(mCyID) & "',0,'   本 年 累 计','" & SqlText(mCAcctID) & "','','',0," & cn_YtdDeBal & "," & cn_YtdCrBal
                        sSQL = sSQL & ",'','',"
                        sSQL = sSQL & cn_YtdDeBalFor & "," & cn_YtdCrBalFor & "," & dbDF & "," & dbBalAmt & ",'" & SqlText(sAcctName) & "','" & SqlText(sAuxiliaryName) & "',0,0,0,0)"
                        If ExecuteAccess(sSQL, True) <> True Then Exit Sub

                    End If
                    arrday = Nothing
                Next

            End If
            ' Reads back the rows for this account and currency in UID order into dtAllCs, and
            ' AllCCount takes their count.
            sSQL = "select * from cn_AllBankAccTemp where AccountID='" & Replace(mCAcctID, "'", "''") & "' and CurrencyID='" & Replace(mCyID, "'", "''") & "' order by UID"
            dtAllCs = SelectRecord(sSQL).Tables(0)
            If dtAllCs Is Nothing Then Exit Sub
            AllCCount = dtAllCs.Rows.Count
        Catch ex As Exception
            ' Errors are logged with the full exception text before the message is shown; the sub
            ' then returns without reloading dtAllCs.
            WriteErrorLogs(ex.ToString())
            MsgShow(ex, "34025", "生成数据失败。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Converts any value to text, with Nothing giving an empty string, and doubles single quotes
    ''' so the value can sit inside a quoted SQL literal; a'b becomes a''b.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Return Replace(Convert.ToString(value), "'", "''")
    End Function
End Class
