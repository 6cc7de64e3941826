' Builds the detail ledger for the account row selected in dtSubAcct and shows it in the Subldg
' grid. Voucher lines for the chosen year and period range are queried, then walked period by
' period from dtVchDate. Each line gets a counterpart account and a running balance, and becomes
' an INSERT statement for AcctSubTemp. Opening, daily, period and year-to-date rows are added
' among them, using totals that GetAcctBalance and GetDaySumDebitCredit leave in shared g_ fields.
' All statements run in one batch, and the table is then reloaded into tSub to size, title and
' format the grid.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data
Imports System.Data.OleDb
Partial Public Class frmSubLdg
    Inherits UnPrint.frmCommon

    Private Sub TheadSaveToSubLdg()
        '在数据库中生成科目明细帐
        If SubAcctCount = 0 Then Exit Sub
        '获取所有条件
        Dim iItemID As String
        Dim iDebitQty, iDebitFrgn As Double
        Dim iCreditFrgn As Double
        Dim dtPeriod As Date
        Dim iPeriod, iFYear As Integer
        Dim iMonthDays As Integer
        Dim Ibal, IbalB As Double
        Dim tAcctID, iExplanation As String
        Dim tPeriod, tFyear As Integer
        Dim tVoucherID, tOtherAcctID As String
        Dim tDate As Date
        Dim strMess As String
        Dim tCyID As String
        Dim iAcctId As String
        Dim iDetailNumber As String

        ' The account code and item code come from the currently active account row,
        ' ActiveAcctRow, which the caller must set first.
        iAcctId = Trim(VIsDBNulls(dtSubAcct.Rows(ActiveAcctRow).Item("AccountID"), 0))
        iDetailNumber = Trim(VIsDBNulls(dtSubAcct.Rows(ActiveAcctRow).Item("DetailNumber"), 0))

        iItemID = iDetailNumber '项目代码


        Dim iDtMess As DataTable
        Dim strSql As String
        Dim strSqlVchSum, strWhereVchSum, strOrderByVchSum As String
        Dim dtVoucher As DataTable
        Dim drVchRows As DataRow()
        Dim dtOtherAcctID As DataRow()
        Dim strSqlVoucher As String
        Dim tCollectiion As Collection

        Dim iNo As Integer = 1

        '在帐户余额表中在本年中的某些账号是没有下级科目的,所以如果包括下级科目时当科目余额表只包括没有下级科目的
        '科目时在生成明细帐的时候还得包括还有下级科目的科目
        AcctID2Count = 1
        If SlFilterTemp.schkShowAcctID2 = True Then
            AcctID2Count = 0
        End If
        If IsBankCashAcct(iAcctId) Then
            AcctID2Count = 0
        End If

        Try

            ' The summary view V_VchSum is used unless sub-accounts are shown, in which case the
            ' form-level query text strSqlVch is used and its detail column names apply below.
            If SlFilterTemp.schkShowSubAcct = False Then
                strSqlVchSum = "Select * From V_VchSum"
            Else
                strSqlVchSum = strSqlVch

            End If
            ' The voucher/account pair query takes only the date range, appended before the
            ' currency, item and account filters, so the counterpart lookup later sees every
            ' account in each voucher.
            strSqlVoucher = "SELECT distinct voucherid,accountid from v_voucher"
            ' DaysInMonth supplies the last day of the end period, so the upper bound covers the
            ' whole month; dates are compared as yyyy-MM-dd text.
            strWhereVchSum = " where format(dtdate,'YYYY-MM-dd')>='" & Format(CDate(iStartYear & "-" & iStartPeriod & "-01"), "yyyy-MM-dd") & "' and " & _
                      " format(dtdate,'YYYY-MM-dd')<='" & Format(CDate(iEndYear & "-" & iEndPeriod & "-" & System.DateTime.DaysInMonth(CInt(iEndYear), CInt(iEndPeriod))), "yyyy-MM-dd") & "'"
            strSqlVoucher = strSqlVoucher & strWhereVchSum & "  "
            ' In the two all-currency modes no currency filter is added; otherwise only the
            ' currency picked in the filter list is kept.
            If iCyMode = glTypeAllCyMoreCol Or iCyMode = glTypeAllCy Then
            Else
                strWhereVchSum = strWhereVchSum & " AND CurrencyID = '" & CheckSQL(GetCyIDFromList(SlFilterTemp.cbCury.Text, "")) & "'"
            End If
            ' Item filtering applies only to a real item code. Product tags 1 and 25–28 match it
            ' exactly, and all others use a LIKE match.
            If Not iItemID = idsDummy And Not iItemID = idsEmpty Then
                Select Case g_SoftTag
                    Case 1, 25, 26, 27, 28
                        strWhereVchSum = strWhereVchSum & " And DetailNumber='" & CheckSQL(iItemID) & "'"

                    Case Else
                        '更改选择项目代码过滤为不精准匹配
                        If SlFilterTemp.cbItemStartID.Text.Trim <> "" Then
                            strWhereVchSum = strWhereVchSum & " And DetailNumber like '%" & CheckSQL(SlFilterTemp.cbItemStartID.Text.Trim) & "%'"

                        ElseIf SlFilterTemp.cbItemEndID.Text.Trim <> "" Then
                            strWhereVchSum = strWhereVchSum & " And DetailNumber like '%" & CheckSQL(SlFilterTemp.cbItemEndID.Text.Trim) & "%'"

                        Else

                            ' For a comma-separated code only the first segment is kept, and the
                            ' pattern requires a following comma, e.g. "A01,B02" gives like
                            ' '%A01,%'.
                            If InStr(iItemID, ",") > 0 Then iItemID = iItemID.Split(","c)(0)

                            strWhereVchSum = strWhereVchSum & " And DetailNumber like '%" & CheckSQL(iItemID) & ",%'"
                        End If

                End Select

            End If

            ' A prefix match also pulls in sub-accounts, e.g. 1002 also matches 100201.
            strWhereVchSum = strWhereVchSum & "  AND AccountID like '" & CheckSQL(iAcctId) & "%'   "
            If SlFilterTemp.schkShowSubAcct = False Then
                strOrderByVchSum = "Order By Dtdate,groupname,groupnumber"
            Else
                ' The detail source adds entryID so lines within the same voucher keep their entry
                ' order.
                strOrderByVchSum = "Order By Dtdate,groupname,groupnumber,entryID "
            End If
            strSqlVchSum = strSqlVchSum & strWhereVchSum & strOrderByVchSum

            ' The count and grid are reset before loading, so a failed run leaves an empty grid
            ' rather than stale rows.
            SubCounts = 0
            Subldg.Face.Rows = 2

            ' The start period is padded to two digits, e.g. "3" becomes "03"; the WHERE clause
            ' above was built before this.
            If iStartPeriod.Length < 2 Then iStartPeriod = "0" & iStartPeriod
            ' AcctSubTemp is emptied first because every row below is appended to it; if the
            ' delete fails, nothing else runs.
            If Not ExecuteAccess("delete from AcctSubTemp", True) Then Return
            iDtMess = SelectRecord(strSqlVchSum).Tables(0)
            dtVoucher = SelectRecord(strSqlVoucher).Tables(0)
            tCollectiion = New Collection
            If iDtMess Is Nothing Then Exit Sub
            ' With no voucher lines in range, the ledger still shows the start period's opening
            ' balance, period total and year-to-date rows.
            If iDtMess.Rows.Count = 0 Then
                dtPeriod = CDate(iStartYear & "-" & iStartPeriod & "-01")

                iMonthDays = System.DateTime.DaysInMonth(CInt(iStartYear), CInt(iStartPeriod))

                tDate = CDate(iStartYear & "-" & iStartPeriod & "-" & iMonthDays)
                tCyID = GetCyIDFromList(SlFilterTemp.cbCury.Text, "")

                If iItemID = idsDummy Then
                    GetAcctBalance(iStartYear, iStartPeriod, CheckSQL(iAcctId), tCyID, "")
                Else
                    GetAcctBalance(iStartYear, iStartPeriod, CheckSQL(iAcctId), tCyID, CheckSQL(iItemID))
                End If

                ' The closing balance is opening plus debits minus credits, e.g. 100 + 40 − 15 =
                ' 125.
                Ibal = g_BegBal + g_DeBal - g_CrBal
                IbalB = g_BegBalB + g_DeBalB - g_CrBalB
                ' Outside foreign-currency mode the second balance column simply repeats the base
                ' balance.
                If iCyMode <> glTypeForCy Then IbalB = Ibal

                ' The first row here gets number 2, because iNo starts at 1 and is incremented
                ' before each insert.
                iNo = iNo + 1

                tCollectiion.Add("insert into AcctSubTemp values(" & iNo & "," & iStartPeriod & ",'" & dtPeriod & "','',0,'" & CheckSQL(tCyID) & "',0,'   期 初 余 额','" & CheckSQL(iAcctId) & "','',0," & g_BegBal & "," & g_BegBalB & ",'" & CheckSQL(iDetailNumber) & "','','','',0,0,0,0)")
                iNo = iNo + 1

                tCollectiion.Add("insert into AcctSubTemp values(" & iNo & "," & iStartPeriod & ",'" & tDate & "','',0,'" & CheckSQL(tCyID) & "',0,'   本 期 合 计','" & CheckSQL(iAcctId) & "','',0," & g_DeBal & "," & g_CrBal & ",'" & CheckSQL(iDetailNumber) & "','',''," & "''," & g_DeBalB & "," & g_CrBalB & "," & Ibal & "," & IbalB & ")")
                iNo = iNo + 1
                tCollectiion.Add("insert into AcctSubTemp values(" & iNo & "," & iStartPeriod & ",'" & tDate & "','',0,'" & CheckSQL(tCyID) & "',0,'   本 年 累 计','" & CheckSQL(iAcctId) & "','',0," & g_YtdDeBal & "," & g_YtdCrBal & ",'" & CheckSQL(iDetailNumber) & "','',''," & "''," & g_YtdDeBalB & "," & g_YtdCrBalB & "," & Ibal & "," & IbalB & ")")
            Else
                ' The opening balance is taken for the year and period of the first returned line,
                ' which the date ordering makes the earliest; nulls default to 1.
                iPeriod = CInt(VIsDBNulls(iDtMess.Rows(0).Item("Period"), 1))
                iFYear = CInt(VIsDBNulls(iDtMess.Rows(0).Item("Fyear"), 1))

                tCyID = CStr(VIsDBNulls(iDtMess.Rows(0).Item("CurrencyID"), 0))
                dtPeriod = CDate(CStr(iFYear) & "-" & CStr(iPeriod) & "-01")

                ' In all-currency modes idsDummy is passed in place of a currency code.
                If iCyMode = glTypeAllCyMoreCol Or iCyMode = glTypeAllCy Then
                    mCyID = idsDummy
                Else
                    mCyID = tCyID
                End If

                If iItemID = idsDummy Then
                    Call GetAcctBalance(iFYear, iPeriod, iAcctId, mCyID, "") '科目下各项目代码的余额的合计
                Else
                    Call GetAcctBalance(iFYear, iPeriod, iAcctId, mCyID, iItemID) '科目项目代码的余额
                End If

                ' The opening row keeps iNo = 1, so the first voucher line becomes number 2, which
                ' the iNo = 2 checks below rely on to seed the running balance.
                tCollectiion.Add("insert into AcctSubTemp values(" & iNo & "," & iPeriod & ",'" & dtPeriod & "','',0,'" & CheckSQL(tCyID) & "',0,'   期 初 余 额','" & CheckSQL(iAcctId) & "','',0," & g_BegBal & "," & g_BegBalB & ",'" & CheckSQL(iDetailNumber) & "','','','',0,0,0,0)")


                ' Leaving here skips the batch execution, so AcctSubTemp stays empty and the
                ' collected statements are discarded.
                If dtVchDate Is Nothing Then Exit Sub
                If dtVchDate.Rows.Count = 0 Then Exit Sub


                ' The counterpart account is reset only here, so a line whose voucher yields no
                ' other account keeps the value from the previous line.
                tOtherAcctID = String.Empty
                For dNum As Integer = 0 To dtVchDate.Rows.Count - 1

                    tFyear = CInt(dtVchDate.Rows(dNum).Item("FYear"))
                    tPeriod = CInt(dtVchDate.Rows(dNum).Item("Period"))
                    strSql = "FYear='" & tFyear & "' and Period='" & tPeriod & "'"
                    ' Each pass takes the lines of one year/period pair from dtVchDate, so the
                    ' output follows dtVchDate's period order.
                    drVchRows = iDtMess.Select(strSql)
                    If drVchRows Is Nothing Then Continue For
                    If drVchRows.Length > 0 Then

                        For d As Integer = 0 To drVchRows.Length - 1
                            iNo = iNo + 1
                            tAcctID = CStr(VIsDBNulls(drVchRows(d).Item("AccountID"), 0))
                            iExplanation = CStr(VIsDBNulls(drVchRows(d).Item("Explanation"), 0))
                            If iExplanation = "" Then
                                '用户没有填写摘要时使用科目的摘要
                                iExplanation = getExplanation(CStr(drVchRows(d).Item("VoucherID")), tAcctID)
                            End If

                            tVoucherID = CStr(VIsDBNulls(drVchRows(d).Item("VoucherID"), 0))

                            ' The counterpart is the first other account in the same voucher whose
                            ' code does not share this account's first IntLevenls() characters. If
                            ' there is none, any differing account code is used.
                            strSql = "voucherID='" & tVoucherID & "' and AccountID not like '" & Strings.Left(tAcctID, IntLevenls()) & "%'"

                            dtOtherAcctID = dtVoucher.Select(strSql)
                            If dtOtherAcctID Is Nothing Then Exit For
                            If dtOtherAcctID.Length = 0 Then

                                strSql = "voucherID='" & tVoucherID & "' and AccountID<>'" & tAcctID & "'"
                                dtOtherAcctID = dtVoucher.Select(strSql)
                                If dtOtherAcctID Is Nothing Then Exit For
                            End If

                            If dtOtherAcctID.Length > 0 Then
                                tOtherAcctID = CStr(VIsDBNulls(dtOtherAcctID(0).Item("AccountID"), 0))

                            End If

                            iPeriod = CInt(drVchRows(d).Item("period"))
                            iFYear = CInt(drVchRows(d).Item("Fyear"))
                            dtPeriod = CDate(drVchRows(d).Item("dtdate"))
                            tCyID = CStr(VIsDBNulls(drVchRows(d).Item("CurrencyID"), 0))

                            ' The summary view exposes S-prefixed amount columns, while the
                            ' sub-account source uses the plain names.
                            If Not SlFilterTemp.schkShowSubAcct Then
                                iDebitQty = CDbl(VIsDBNulls(drVchRows(d).Item("SAmountFor"), 1))
                                iDebitFrgn = CDbl(VIsDBNulls(drVchRows(d).Item("SDebitTotal"), 1))
                                iCreditFrgn = CDbl(VIsDBNulls(drVchRows(d).Item("SCreditTotal"), 1))
                            Else
                                iDebitQty = CDbl(VIsDBNulls(drVchRows(d).Item("AmountFor"), 1))
                                iDebitFrgn = CDbl(VIsDBNulls(drVchRows(d).Item("DebitTotal"), 1))
                                iCreditFrgn = CDbl(VIsDBNulls(drVchRows(d).Item("CreditTotal"), 1))
                            End If

                            ' In foreign-currency mode, Ibal tracks the foreign amount and IbalB
                            ' the base amount. A line counts as a debit when its debit total is
                            ' nonzero, e.g. opening 50 plus a debit line of 20 gives 70.
                            If iCyMode = glTypeForCy Then

                                If iNo = 2 Then
                                    If iDebitFrgn <> 0 Then
                                        Ibal = g_BegBal + iDebitQty
                                    Else
                                        Ibal = g_BegBal - iDebitQty
                                    End If
                                    IbalB = g_BegBalB + iDebitFrgn - iCreditFrgn
                                Else
                                    If iDebitFrgn <> 0 Then
                                        Ibal = Ibal + iDebitQty
                                        IbalB = IbalB + iDebitFrgn
                                    Else
                                        Ibal = Ibal - iDebitQty
                                        IbalB = IbalB - iCreditFrgn
                                    End If
                                End If
                            Else
                                ' Otherwise the balance runs across all periods, e.g. 125 + 30 −
                                ' 10 = 145, starting from the opening balance on the first line.
                                If iNo = 2 Then
                                    Ibal = g_BegBal + iDebitFrgn - iCreditFrgn
                                Else
                                    Ibal = Ibal + iDebitFrgn - iCreditFrgn
                                End If
                                IbalB = Ibal
                            End If

                            ' Each detail row carries its sequence number, period, date, voucher
                            ' group and number, currency, exchange rate, explanation, account,
                            ' counterpart, amounts, item, settlement fields and both running
                            ' balances.
                            tCollectiion.Add("insert into  AcctSubTemp values (" & iNo & "," & iPeriod & ",'" & dtPeriod & "','" & CheckSQL(CStr(VIsDBNulls(drVchRows(d).Item("groupname"), 0))) & "'," & VIsDBNulls(drVchRows(d).Item("groupnumber"), 1) & "," & "'" & CheckSQL(tCyID) & "'," & VIsDBNulls(drVchRows(d).Item("ExchangeRate"), 1) & ",'" & CheckSQL(iExplanation) & "','" & CheckSQL(tAcctID) & "','" & CheckSQL(tOtherAcctID) & "'," & "" & iDebitQty & "," & iDebitFrgn & "," & iCreditFrgn & ",'" & CheckSQL(iDetailNumber) & "','" & CheckSQL(CStr(VIsDBNulls(drVchRows(d).Item("SettleType"), 0))) & "','" & CheckSQL(CStr(VIsDBNulls(drVchRows(d).Item("SettleNo"), 0))) & "','" & CheckSQL(CStr(VIsDBNulls(drVchRows(d).Item("TransNo"), 0))) & "',0,0," & Ibal & "," & IbalB & ")")

                            ' tDate is the last day of the line's period and dates the
                            ' period-total rows written after the loop.
                            iMonthDays = System.DateTime.DaysInMonth(iFYear, iPeriod)
                            tDate = CDate(iFYear & "-" & iPeriod & "-" & iMonthDays)
                            ' For bank and cash accounts a day-total row is written. It reads
                            ' g_DeBalST and g_CrBalST after GetDaySumDebitCredit runs, and a False
                            ' result stops this period's lines.
                            If IsBankCashAcct(iAcctId) Then
                                '保存日合计
                                If GetDaySumDebitCredit(tAcctID, tCyID, dtPeriod) = False Then Exit For
                                ' Lines are ordered by date, so a change of date from one line to
                                ' the next marks the end of a day. The period's last line always
                                ' closes its day.
                                If d < drVchRows.Length - 1 Then

                                    If dtPeriod <> CDate(drVchRows(d + 1).Item("dtdate")) Then
                                        iNo = iNo + 1
                                        tCollectiion.Add("insert into AcctSubTemp values(" & iNo & "," & iPeriod & ",'" & dtPeriod & "','',0,'" & CheckSQL(tCyID) & "',0,'   本 日 合 计','" & CheckSQL(iAcctId) & "',''," & iDebitQty & "," & g_DeBalST & "," & g_CrBalST & ",'" & CheckSQL(iDetailNumber) & "','','','',0,0," & Ibal & "," & IbalB & ")")

                                    End If
                                Else
                                    iNo = iNo + 1
                                    tCollectiion.Add("insert into AcctSubTemp values(" & iNo & "," & iPeriod & ",'" & dtPeriod & "','',0,'" & CheckSQL(tCyID) & "',0,'   本 日 合 计','" & CheckSQL(iAcctId) & "',''," & iDebitQty & "," & g_DeBalST & "," & g_CrBalST & ",'" & CheckSQL(iDetailNumber) & "','','','',0,0," & Ibal & "," & IbalB & ")")

                                End If

                            End If
                        Next

                        ' After the period's lines, GetAcctBalance is called again for that
                        ' period. The period-total and year-to-date rows then read the g_ totals
                        ' it leaves.
                        If iCyMode = glTypeAllCyMoreCol Or iCyMode = glTypeAllCy Then
                            mCyID = idsDummy
                        Else
                            mCyID = tCyID
                        End If

                        If iItemID = idsDummy Then
                            Call GetAcctBalance(iFYear, iPeriod, iAcctId, mCyID, "") '科目下各项目代码的余额的合计
                        Else
                            Call GetAcctBalance(iFYear, iPeriod, iAcctId, mCyID, iItemID) '科目项目代码的余额
                        End If

                        iNo = iNo + 1
                        ' The period and year rows carry the running balance reached at the
                        ' period's last line as their closing balance.
                        tCollectiion.Add("insert into AcctSubTemp values(" & iNo & "," & iPeriod & ",'" & tDate & "','',0,'" & CheckSQL(tCyID) & "',0,'   本 期 合 计','" & CheckSQL(iAcctId) & "','',0," & g_DeBal & "," & g_CrBal & ",'" & CheckSQL(iDetailNumber) & "','',''," & "''," & g_DeBalB & "," & g_CrBalB & "," & Ibal & "," & IbalB & ")")

                        iNo = iNo + 1
                        tCollectiion.Add("insert into AcctSubTemp values(" & iNo & "," & iPeriod & ",'" & tDate & "','',0,'" & CheckSQL(tCyID) & "',0,'   本 年 累 计','" & CheckSQL(iAcctId) & "','',0," & g_YtdDeBal & "," & g_YtdCrBal & ",'" & CheckSQL(iDetailNumber) & "','',''," & "''," & g_YtdDeBalB & "," & g_YtdCrBalB & "," & Ibal & "," & IbalB & ")")
                    End If
                    drVchRows = Nothing
                Next
            End If
            ' All statements run together on oOlecon. A result of -1 leaves the grid empty and
            ' _IsSubLdg unchanged.
            If ExecuteNonQuerys(tCollectiion, oOlecon) = -1 Then
                Exit Sub
            End If

            ' The ledger is read back from AcctSubTemp, not from the statements, so the grid shows
            ' exactly what was stored.
            tSub = SelectRecord("select * from AcctSubTemp order by uid").Tables(0)
            If tSub IsNot Nothing Then
                SubCounts = tSub.Rows.Count
                If SubCounts = 0 Then Exit Sub


                ' Two extra rows are reserved, one for the header and one for the opening balance.
                Subldg.Face.Rows = SubCounts + 2 '因为第一行是表头，第二行是月初余额

                AcctName = GetAccountFullName(CStr(tSub.Rows(0).Item("AccountID")))
                g_DataV.mDetailID = Trim(CStr(VIsDBNulls(dtSubAcct.Rows(ActiveAcctRow).Item("DetailNumber"), 0)))
                strMess = "科目代码：[" & Trim(CStr(VIsDBNulls(tSub.Rows(0).Item("AccountID"), 0))) & "]" & AcctName

                ' A specific item's description is added to the title only when an actual item
                ' code is selected.
                If Not g_DataV.mDetailID = idsEmpty And Not g_DataV.mDetailID = idsDummy Then
                    strMess = strMess & " -" & getmDetailNumber("")

                End If
                SubNotePrint.AcctMSG = strMess '科目名称
                Me.Text = MyBaseName & " - " & strMess


            End If


            ' Column widths, merging and formatting are applied after the rows exist, because they
            ' work on the filled grid.
            Call InitLdgColWidth()
            Call SetLdgColMerged()
            Call SetLdgFormat()

            ' _IsSubLdg is set only on full success. Any exception clears it and shows the error
            ' message, while the early exits leave it unchanged.
            _IsSubLdg = True
        Catch ex As Exception
            _IsSubLdg = False
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, MyBaseName)
        End Try
    End Sub
End Class
