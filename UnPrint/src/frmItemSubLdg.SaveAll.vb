' Builds the ledger rows for one item in the AllItemSubTemp table, then reloads that table into
' tAllSub. For each account and detail-number pair of the item in dtItemSTemp, it queries vouchers
' in the selected period range. For each period in GlApp.dtVchDate that has entries, it writes an
' opening-balance row, one row per entry with a running balance and a counterpart account, and
' then a period-total row and a year-to-date row. Balances come from GetAcct_ItemBalance, which
' fills shared g_ fields, so those fields are read right after each call. Rows get increasing
' UIDs, and the final read sorts by UID, so insert order sets report order.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Windows.Forms
Partial Public Class frmItemSubLdg
    Inherits frmCommon

#Region "将所有的科目分类明细账数据先放到视图中"
    ''' <summary>
    ''' Each inserted row takes the next number after mUID. mUID is passed ByVal, so these
    ''' increments stay local to this call.
    ''' </summary>
    Private Sub SaveAllItemSub(ByVal sItemID As String, ByVal mUID As Integer)
        Try
            Dim myPeriod As Integer, mYear As Integer
            Dim mDays As Integer
            Dim BegDate As DateTime, EndDate As DateTime
            Dim sEndDate As DateTime
            Dim sqlstr As String, sqlWhere As String
            Dim mTotalDeBal As Double
            Dim mTotalDeBalB As Double
            Dim sExp As String, sSort As String
            Dim myCyID As String
            Dim mExp As String
            Dim sqlVCH As String
            Dim mt As Double, mt1 As Double, mt2 As Double
            Dim myAcctID As String, mPeriod As Integer
            Dim i As Integer
            Dim mYear2 As Integer
            Dim dt1 As DataTable, dt2 As DataTable
            Dim mBegMoney As Integer

            Dim mVou As String, mVouAcct As String

            sExp = String.Empty
            myAcctID = String.Empty
            mExp = ""

            ' Returns without touching tAllSub when no item is given or no item mapping table is
            ' loaded.
            If sItemID = "" Then Exit Sub

            If dtItemSTemp Is Nothing Then Exit Sub

            ' Each matching row pairs an account, used below as a prefix, with a detail number.
            ' The loop handles every pair on its own and appends its rows to the same table.
            Dim sfilter() As DataRow = dtItemSTemp.Select("ItemID='" & CheckSQL(sItemID) & "'")
            If sfilter Is Nothing Then Exit Sub
            If sfilter.Length = 0 Then Exit Sub

            For k As Integer = 0 To sfilter.Length - 1
                myAcctID = VIsDBNulls(sfilter(k)("AccountID"), 0)
                sExp = VIsDBNulls(sfilter(k)("DetailNumber"), 0)
                sqlstr = strSqlVch

                ' This second query lists the accounts in each voucher so the other side of an
                ' entry can be found. It receives only the date condition, because it is completed
                ' before the currency, detail and account conditions are added.
                sqlVCH = "SELECT distinct voucherid,accountid from v_voucher"

                ' The range runs from the first day of the start period to the last day of the end
                ' period. DaysInMonth supplies that last day, for example 29 for period 2 of a
                ' leap year.
                sqlWhere = " where format(dtdate,'YYYY-MM-dd')>='" & Format(CType(iStartYear & "-" & iStartPeriod & "-01", Date), "yyyy-MM-dd") & "' and  format(dtdate,'YYYY-MM-dd')<='" & Format(CType(iEndYear & "-" & iEndPeriod & "-" & DateTime.DaysInMonth(iEndYear, iEndPeriod), Date), "yyyy-MM-dd") & "'"


                sqlVCH = sqlVCH & sqlWhere & "  "


                ' Currency is filtered only when one currency is chosen; both all-currency modes
                ' keep every currency.
                If iCyMode <> glTypeAllCyMoreCol And iCyMode <> glTypeAllCy Then
                    sqlWhere = sqlWhere + " AND CurrencyID = '" & CheckSQL(GetCyIDFromList(ItemSubFtTemp.cbCury.Text, "")) & "'"
                End If

                If sExp <> idsDummy And sExp <> idsEmpty Then
                    ' A comma-separated detail number becomes an IN list of quoted values.
                    If InStr(sExp, ",", vbBinaryCompare) > 0 Then
                        Dim pArr() As String = sExp.Split(","c)
                        Dim i1 As Integer
                        mExp = ""

                        For i1 = 0 To pArr.Length - 1
                            mExp = mExp + ",'" & CheckSQL(pArr(i1).ToString()) & "'"
                        Next
                        ' The leading comma is blanked and then trimmed away, so "A,B" gives
                        ' ",'A','B'" and finally "'A','B'".
                        Mid(mExp, 1, 1) = " "
                        sqlWhere = sqlWhere & " And DetailNumber in (" & Trim(mExp) & ")"

                    Else

                        ' When chkVouEny_DetailID is true, the pattern matches the value followed
                        ' by a comma anywhere in DetailNumber. Otherwise an exact match is
                        ' required.
                        If chkVouEny_DetailID() Then
                            sqlWhere = sqlWhere & " And DetailNumber like '%" & CheckSQL(sExp) & ",%'"
                        Else
                            sqlWhere = sqlWhere & " And DetailNumber='" & CheckSQL(sExp) & "'"
                        End If
                    End If
                End If

                ' The prefix match also takes in sub-accounts. Sorting by date, voucher group,
                ' group number and entry keeps entries in posting order, which the running balance
                ' relies on.
                sqlWhere = sqlWhere & "  AND AccountID like '" & CheckSQL(myAcctID) & "%'    Order By Dtdate,groupname,groupnumber,entryID "


                sqlstr = sqlstr & sqlWhere

                ' Pads the start period to two digits, e.g. "3" becomes "03", for the date strings
                ' built below.
                If iStartPeriod.Length < 2 Then iStartPeriod = "0" & iStartPeriod

                dt1 = SelectRecord(sqlstr).Tables(0)
                dt2 = SelectRecord(sqlVCH).Tables(0)
                '[合计]
                If dt1 Is Nothing Then Continue For
                ' With no entries, the pair still gets opening, period-total and year-to-date rows
                ' for the start period only.
                If dt1.Rows.Count = 0 Then
                    BegDate = CType(iStartYear & "-" & iStartPeriod & "-01", DateTime)
                    mDays = DateTime.DaysInMonth(iStartYear, iStartPeriod)
                    EndDate = CType(iStartYear & "-" & iStartPeriod & "-" & CStr(mDays), DateTime)

                    myCyID = GetCyIDFromList(ItemSubFtTemp.cbCury.Text, "")
                    GetAcct_ItemBalance(iStartYear, iStartPeriod, myAcctID, myCyID, sExp)

                    ' Closing balance is opening plus debit minus credit, e.g. 100 + 40 - 15 =
                    ' 125. Outside foreign-currency mode the second figure simply copies the
                    ' first.
                    mTotalDeBal = g_BegBal + g_DeBal - g_CrBal
                    mTotalDeBalB = g_BegBalB + g_DeBalB - g_CrBalB

                    If iCyMode <> glTypeForCy Then
                        mTotalDeBalB = mTotalDeBal
                    End If

                    mUID = mUID + 1
                    ' The opening row fills only the balance figures, written in the places entry
                    ' rows use for debit and credit. A failed insert ends the whole method.
                    If Not ExecuteAccess("insert into AllItemSubTemp values(" & mUID & "," & iStartPeriod & ",'" & BegDate & "','',0,'" & CheckSQL(myCyID) & "',0,'   期 初 余 额','" & CheckSQL(myAcctID) & "','',0," & g_BegBal & "," & g_BegBalB & ",'" & CheckSQL(sExp) & "','','','',0,0,0,0,'" & CheckSQL(sItemID) & "')", True) _
                    Then

                        Exit Sub
                    End If
                    '2、 在全区数据中， 本期合计=本期发生额。

                    mUID = mUID + 1
                    If Not ExecuteAccess("insert into AllItemSubTemp values(" & mUID & "," & iStartPeriod & ",'" & EndDate & "','',0,'" & CheckSQL(myCyID) & "',0,'   本 期 合 计','" & CheckSQL(myAcctID) & "','',0," & g_DeBal & "," & g_CrBal & ",'" & CheckSQL(sExp) & "','','',''," & g_DeBalB & "," & g_CrBalB & "," & mTotalDeBal & "," & mTotalDeBalB & ",'" & CheckSQL(sItemID) & "')", True) Then
                        Exit Sub
                    End If

                    mUID = mUID + 1
                    If Not ExecuteAccess("insert into AllItemSubTemp values(" & mUID & "," & iStartPeriod & ",'" & EndDate & "','',0,'" & CheckSQL(myCyID) & "',0,'   本 年 累 计','" & CheckSQL(myAcctID) & "','',0," & g_YtdDeBal & "," & g_YtdCrBal & ",'" & CheckSQL(sExp) & "','','',''," & g_YtdDeBalB & "," & g_YtdCrBalB & "," & mTotalDeBal & "," & mTotalDeBalB & ",'" & CheckSQL(sItemID) & "')", True) Then
                        Exit Sub
                    End If
                Else
                    ' An empty period list ends the whole method, so tAllSub is not reloaded.
                    If GlApp.dtVchDate Is Nothing Then Exit Sub
                    If GlApp.dtVchDate.Rows.Count = 0 Then Exit Sub

                    mVouAcct = String.Empty
                    For i = 0 To GlApp.dtVchDate.Rows.Count - 1 '一个科目中。
                        mYear2 = CInt(GlApp.dtVchDate.Rows(i)("FYear"))
                        mPeriod = CInt(GlApp.dtVchDate.Rows(i)("Period"))

                        ' Periods without entries for this pair are skipped completely and get no
                        ' opening or total rows.
                        Dim f1() As DataRow = dt1.Select("FYear='" & mYear2 & "' and Period='" & mPeriod & "'")

                        If f1 Is Nothing Then Continue For
                        If f1.Length = 0 Then
                            f1 = Nothing
                            Continue For
                        End If

                        myPeriod = VIsDBNulls(f1(0)("Period"), 1)
                        mYear = VIsDBNulls(f1(0)("Fyear"), 1)
                        myCyID = VIsDBNulls(f1(0)("CurrencyID"), 0)

                        BegDate = CType(mYear & "-" & myPeriod & "-01", DateTime)
                        ' In the all-currency modes the balance lookup receives idsDummy instead
                        ' of the entry's currency.
                        If iCyMode = glTypeAllCyMoreCol Or iCyMode = glTypeAllCy Then
                            mCyID = idsDummy
                        Else
                            mCyID = myCyID
                        End If
                        GetAcct_ItemBalance(mYear, myPeriod, myAcctID, mCyID, sExp)

                        mUID = mUID + 1
                        ' mBegMoney is the UID the first entry row will receive. The loop compares
                        ' against it to decide whether to start from the opening balance or
                        ' continue the running total.
                        mBegMoney = mUID + 1
                        If Not ExecuteAccess("insert into AllItemSubTemp values(" & mUID & "," _
                            & myPeriod & ",'" & BegDate & "','',0,'" & CheckSQL(myCyID) & "',0,'   期 初 余 额','" _
                            & CheckSQL(myAcctID) & "','',0," & g_BegBal & "," & g_BegBalB & ",'" & CheckSQL(sExp) & "','','','',0,0,0,0,'" & CheckSQL(sItemID) & "')", True) Then
                            Exit Sub
                        End If
                        '科目按日期排列时，发生额处理；配制关系处理，借方金额，对方科目，平方关系
                        For v As Integer = 0 To f1.Length - 1
                            mUID = mUID + 1
                            ' Falls back to getExplanation when the entry has no explanation of
                            ' its own.
                            sSort = VIsDBNulls(f1(v)("Explanation"), 0)
                            If sSort = "" Then
                                sSort = getExplanation(f1(v)("VoucherID"), myAcctID)
                            End If

                            mVou = VIsDBNulls(f1(v)("VoucherID"), 0)
                            ' The counterpart account is looked for first among the voucher's
                            ' accounts outside this account's leading IntLevenls() characters,
                            ' then among any account with a different ID. mVouAcct changes only
                            ' when a match is found.
                            Dim b1() As DataRow = dt2.Select("voucherID='" & CheckSQL(mVou) & "' and AccountID not like '" & CheckSQL(Strings.Left(myAcctID, IntLevenls())) & "%'")
                            If b1 Is Nothing Then Exit For


                            If b1.Length = 0 Then
                                b1 = dt2.Select("voucherID='" & CheckSQL(mVou) & "' and AccountID<>'" & CheckSQL(myAcctID) & "'")
                                If b1 Is Nothing Then Exit For

                            End If

                            If b1.Length > 0 Then mVouAcct = VIsDBNulls(b1(0)("AccountID"), 0)


                            ' Year and period come from each entry, so after the loop they hold
                            ' the last entry's values, which the totals below use.
                            myPeriod = f1(v)("period")
                            mYear = f1(v)("Fyear")
                            sEndDate = f1(v)("dtdate")
                            mt1 = CType(VIsDBNulls(f1(v)("AmountFor"), 1), Double)
                            mt = CType(VIsDBNulls(f1(v)("DebitTotal"), 1), Double)
                            mt2 = CType(VIsDBNulls(f1(v)("CreditTotal"), 1), Double)

                            ' In foreign-currency mode, mTotalDeBal tracks the foreign amount, and
                            ' its sign depends on whether the debit is nonzero. mTotalDeBalB
                            ' tracks the local amount. Example: openings 10 and 70, first entry
                            ' AmountFor 5 and debit 35 give 15 and 105.
                            If iCyMode = glTypeForCy Then
                                If mUID = mBegMoney Then
                                    '只有第一笔数，才涉及到期初余额。
                                    If mt <> 0 Then
                                        mTotalDeBal = g_BegBal + mt1
                                    Else
                                        mTotalDeBal = g_BegBal - mt1
                                    End If

                                    mTotalDeBalB = g_BegBalB + mt - mt2
                                Else
                                    If mt <> 0 Then
                                        mTotalDeBal = mTotalDeBal + mt1
                                        mTotalDeBalB = mTotalDeBalB + mt
                                    Else
                                        mTotalDeBal = mTotalDeBal - mt1
                                        mTotalDeBalB = mTotalDeBalB - mt2
                                    End If
                                End If
                            Else
                                ' Example: opening 100 and a first entry with debit 50 gives 150;
                                ' a next entry with credit 30 gives 120.
                                If mUID = mBegMoney Then
                                    mTotalDeBal = g_BegBal + mt - mt2

                                Else
                                    mTotalDeBal = mTotalDeBal + (mt - mt2)
                                End If
                                mTotalDeBalB = mTotalDeBal
                            End If

                            ' A failed entry insert leaves only the entry loop; the period totals
                            ' are still written.
                            If Not ExecuteAccess("insert into  AllItemSubTemp values (" _
                            & mUID & "," & myPeriod & ",'" & sEndDate & "','" & CheckSQL(VIsDBNulls(f1(v)("groupname"), 0)) & "'," _
                            & f1(v)("groupnumber") & "," & "'" & CheckSQL(VIsDBNulls(f1(v)("CurrencyID"), 0)) & "'," _
                            & VIsDBNulls(f1(v)("ExchangeRate"), 1) & ",'" & CheckSQL(sSort) & "','" _
                            & CheckSQL(myAcctID) & "','" & CheckSQL(mVouAcct) & "'," & mt1 & "," & mt _
                            & "," & mt2 & ",'" & CheckSQL(sExp) & "'," & "'" & CheckSQL(VIsDBNulls(f1(v)("SettleType"), 0)) & "','" & CheckSQL(VIsDBNulls(f1(v)("SettleNo"), 0)) & "','" & CheckSQL(VIsDBNulls(f1(v)("TransNo"), 0)) & "',0,0," & _
                            mTotalDeBal & "," & mTotalDeBalB & ",'" & CheckSQL(sItemID) & "')", True) Then

                                Exit For
                            End If
                            ' EndDate becomes the last day of the entry's month and dates the two
                            ' total rows.
                            mDays = DateTime.DaysInMonth(mYear, myPeriod)
                            EndDate = CType(mYear & "-" & myPeriod & "-" & mDays, DateTime)
                        Next

                        If iCyMode = glTypeAllCyMoreCol Or iCyMode = glTypeAllCy Then
                            mCyID = idsDummy
                        Else
                            mCyID = myCyID
                        End If
                        ' Refreshes the g_ fields for the last entry's period before the total
                        ' rows read them.
                        GetAcct_ItemBalance(mYear, myPeriod, myAcctID, mCyID, sExp)

                        mUID = mUID + 1
                        ' Takes debit and credit from the g_ fields, and the running balance from
                        ' the loop as the closing balance.
                        If Not ExecuteAccess("insert into AllItemSubTemp values(" & mUID & "," & myPeriod & ",'" & EndDate & "','',0,'" & CheckSQL(myCyID) & "',0,'   本 期 合 计','" & CheckSQL(myAcctID) & "','',0," & g_DeBal & "," & g_CrBal & ",'" & CheckSQL(sExp) & "','','',''," & g_DeBalB & "," & g_CrBalB & "," & mTotalDeBal & "," & mTotalDeBalB & ",'" & CheckSQL(sItemID) & "')", True) Then
                            Exit Sub
                        End If


                        mUID = mUID + 1
                        ' The year-to-date row uses the g_Ytd fields with the same closing
                        ' balance.
                        If Not ExecuteAccess("insert into AllItemSubTemp values(" & mUID & "," & myPeriod & ",'" & EndDate & "','',0,'" & CheckSQL(myCyID) & "',0,'   本 年 累 计','" & CheckSQL(myAcctID) & "','',0," & g_YtdDeBal & "," & g_YtdCrBal & ",'" & CheckSQL(sExp) & "','','',''," & g_YtdDeBalB & "," & g_YtdCrBalB & "," & mTotalDeBal & "," & mTotalDeBalB & ",'" & CheckSQL(sItemID) & "')", True) Then
                            Exit Sub
                        End If
                        f1 = Nothing
                    Next
                End If
                dt1 = Nothing
            Next

            ' Reads every row in AllItemSubTemp, not only this item's, ordered by UID. SubAllCount
            ' takes the row count.
            tAllSub = SelectRecord("select * from AllItemSubTemp order by UID").Tables(0)
            If tAllSub Is Nothing Then Exit Sub
            SubAllCount = tAllSub.Rows.Count
        Catch ex As Exception
            ' Any exception before this point is logged and shown, and tAllSub is not reloaded.
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "31025", "生成数据失败。", "")
        End Try
    End Sub
#End Region

End Class
