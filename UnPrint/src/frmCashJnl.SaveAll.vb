' Builds the cash journal rows for one account and currency. It reads posted entries from
' cn_xj_yhrjz over the form's start-to-end period range and writes opening, detail, daily, period
' and year-to-date rows into cn_AllCashAccTemp, then reloads that pair's rows into dtAllCs.
' Balance figures come from GLApp: GetCn_AcctBal is called before the rows that read its cn_*
' totals and dtcn_date, and getCn_DCDay before each day-total row. Report order rests on the UID
' counter, which rises by one per written row. The CJnlFltTemp flags decide which kinds of row are
' written.
Imports System.Data.OracleClient

Partial Public Class frmCashJnl
    Inherits UnPrint.frmCommon

    ''' <summary>
    ''' Writes the rows for account mCAcctID in currency mCyID, numbering them upward from mUID.
    ''' Because mUID is ByVal, the caller's counter is not advanced. A failed insert ends the
    ''' routine early and leaves the rows already inserted in place.
    ''' </summary>
    Private Sub SaveCn_AllAcct(ByVal mCAcctID As String, ByVal mCyID As String, ByVal mUID As Integer)
        ' iSC is the UID the first detail row receives. The balance code compares mUID with it to
        ' tell the first entry, which seeds from the beginning balances, from later entries, which
        ' add to the running total.
        Dim iSC As Integer = mUID + 1
        Dim dcnClosingBal As Double
        Dim dcnClosingBalfor As Double
        Dim sSql As String = String.Empty
        Dim irsC As DataTable
        Dim iBPerd, iBYr, iSettleNo As Integer
        Dim dtBDate, ddtDate As Date
        Dim iPerd, iYr As Integer
        Dim dtDate As Date
        Dim Explanation As String
        Dim dcnDebitTotal, dcnCreditTotal As Double
        Dim dcnexchangerate As Double
        Dim irsD() As System.Data.DataRow
        Dim i, j As Integer


        Try
            ''获得发生账务单位时间段内记录数据
            sSql = "SELECT * FROM cn_xj_yhrjz where left(FID,1)='C'"
            ' The range runs from the first day of the start period to the last day of the end
            ' period, with DaysInMonth supplying that day; a February in a leap year gives 29.
            ' Dates are compared as yyyy-MM-dd text, so text order matches date order.
            sSql = sSql & " And format(dtdate,'YYYY-MM-dd')>='" & Format(CDate(iStartYear & "-" & iStartPeriod & "-01"), "yyyy-MM-dd") & "'" & _
                   " and  format(dtdate,'YYYY-MM-dd')<='" & Format(CDate(iEndYear & "-" & iEndPeriod & "-" & DateTime.DaysInMonth(CInt(iEndYear), CInt(iEndPeriod))), "yyyy-MM-dd") & "'"
            ' Ordering by date, then group name and number, lets the daily-total logic below treat
            ' a change of date between neighbouring entries as the end of a day.
            sSql = sSql & " AND AccountID='" & Replace(mCAcctID, "'", "''") & "' AND CurrencyID='" & Replace(mCyID, "'", "''") & "' Order By dtdate,groupname,groupnumber"

            ' The padding happens after the query is built, so it only reaches the start-period
            ' strings used later. iStartPeriod is form state, so the padded value persists beyond
            ' this call.
            If iStartPeriod.Length < 2 Then
                iStartPeriod = "0" & iStartPeriod
            End If

            irsC = SelectRecord(sSql).Tables(0)

            If irsC Is Nothing Then Exit Sub

            ' With no entries in range, only summary rows for the start period are written, dated
            ' on its first and last day.
            If irsC.Rows.Count = 0 Then
                '说明该科目没有发生任何业务账
                '取此科目的起期日期
                dtBDate = CDate(iStartYear + "-" + iStartPeriod + "-01")
                iSettleNo = DateTime.DaysInMonth(CInt(iStartYear), CInt(iStartPeriod))
                ddtDate = CDate(iStartYear + "-" + iStartPeriod + "-" + CStr(iSettleNo))
                ' This loads the start period's balances into GLApp fields, which the inserts
                ' below read.
                Call GLApp.GetCn_AcctBal(CInt(iStartYear), CInt(iStartPeriod), mCAcctID, mCyID)
                ' Closing equals opening plus debits minus credits; opening 100, debits 30 and
                ' credits 20 give 110. The foreign figures follow the same rule.
                dcnClosingBal = GLApp.cn_BegBal + GLApp.cn_DeBal - GLApp.cn_CrBal
                dcnClosingBalfor = GLApp.cn_BegBalFor + GLApp.cn_DeBalFor - GLApp.cn_CrBalFor
                '判断是否显示期初余额
                If CJnlFltTemp.schkShowBeg Then
                    mUID = mUID + 1
                    ' Values are positional, 24 per row, in the order used by the detail insert.
                    ' The opening row puts the beginning local and foreign balances where detail
                    ' rows carry debit and credit, and zeros in the closing-balance positions. The
                    ' beginning debit/credit split goes in the last four positions.
                    If Not ExecuteAccess("insert into cn_AllCashAccTemp values(" _
                                    & mUID & "," _
                                    & iStartPeriod & "," _
                                    & "'" & dtBDate & "'" _
                                    & ",'',0,'" _
                                    & Replace(mCyID, "'", "''") & "',0,'   期 初 余 额','" _
                                    & Replace(mCAcctID, "'", "''") & "','','',0," _
                                    & GLApp.cn_BegBal & "," _
                                    & GLApp.cn_BegBalFor & ",'','',0,0,0,0," _
                                    & GLApp.cn_BegDeBal & "," _
                                    & GLApp.cn_BegCrBal & "," _
                                    & GLApp.cn_BegDeBalFor & "," _
                                    & GLApp.cn_BegCrBalFor & ")", True) Then Exit Sub
                End If
                '判断是否显示本期合计
                If CJnlFltTemp.schkShowSumBal Then
                    mUID = mUID + 1
                    ' Period-total rows put local debit and credit in the debit/credit positions
                    ' and the foreign debit and credit just after the two settlement fields. The
                    ' closing balances follow those.
                    If Not ExecuteAccess("insert into cn_AllCashAccTemp values(" _
                                    & mUID & "," _
                                    & iStartPeriod & "," _
                                    & "'" & ddtDate & "'" _
                                    & ",'',0,'" _
                                    & Replace(mCyID, "'", "''") & "',0,'   本 期 合 计','" _
                                    & Replace(mCAcctID, "'", "''") & "','','',0," _
                                    & GLApp.cn_DeBal & "," _
                                    & GLApp.cn_CrBal & ",'',''," _
                                    & GLApp.cn_DeBalFor & "," _
                                    & GLApp.cn_CrBalFor & "," _
                                    & dcnClosingBal & "," _
                                    & dcnClosingBalfor & ",0,0,0,0)", True) Then Exit Sub

                End If

                '判断是否显示本年累计
                If CJnlFltTemp.schkShowYTDBal Then
                    mUID = mUID + 1
                    ' The year-to-date row uses the same layout as the period total, with year
                    ' figures, and is also dated the period's last day.
                    If Not ExecuteAccess("insert into cn_AllCashAccTemp values(" _
                                        & mUID & "," _
                                        & iStartPeriod & "," _
                                        & "'" & ddtDate & "'" _
                                        & ",'',0,'" _
                                        & Replace(mCyID, "'", "''") & "',0,'   本 年 累 计','" _
                                        & Replace(mCAcctID, "'", "''") & "','','',0," _
                                        & GLApp.cn_YtdDeBal & "," _
                                        & GLApp.cn_YtdCrBal & ",'',''," _
                                        & GLApp.cn_YtdDeBalFor & "," _
                                        & GLApp.cn_YtdCrBalFor & "," _
                                        & dcnClosingBal & "," _
                                        & dcnClosingBalfor & ",0,0,0,0)", True) Then Exit Sub
                End If
            Else
                iBPerd = CInt(VIsDBNulls(irsC.Rows(0)("Period"), 1))
                iBYr = CInt(VIsDBNulls(irsC.Rows(0)("Fyear"), 1))
                ' mCyID is replaced by the first entry's currency. Every later insert and the
                ' final reload use that value.
                mCyID = VIsDBNulls(irsC.Rows(0)("CurrencyID"), 0)
                dtBDate = CDate(iBYr & "-" & iBPerd & "-01")
                ' Balances for the first entry's period drive the opening row and the seeding of
                ' the running balance.
                Call GLApp.GetCn_AcctBal(iBYr, iBPerd, mCAcctID, mCyID)
                '判断是否显示期初余额
                If CJnlFltTemp.schkShowBeg Then
                    ' Unlike the other inserts, the opening row does not increment mUID. It takes
                    ' the incoming value, so the first detail row gets mUID + 1, which equals iSC.
                    ' A caller passing 10 gets an opening row with UID 10 and a first entry with
                    ' UID 11.
                    If Not ExecuteAccess("insert into cn_AllCashAccTemp values(" _
                                    & mUID & "," _
                                    & iBPerd & "," _
                                    & "'" & dtBDate & "'" _
                                    & ",'',0,'" _
                                    & Replace(mCyID, "'", "''") & "',0,'   期 初 余 额','" _
                                    & Replace(mCAcctID, "'", "''") & "','','',0," _
                                    & GLApp.cn_BegBal & "," _
                                    & GLApp.cn_BegBalFor & ",'','',0,0,0,0," _
                                    & GLApp.cn_BegDeBal & "," _
                                    & GLApp.cn_BegCrBal & "," _
                                    & GLApp.cn_BegDeBalFor & "," _
                                    & GLApp.cn_BegCrBalFor & ")", True) Then Exit Sub
                End If
                ' With no dtcn_date rows the routine stops here, so dtAllCs and AllCCount are not
                ' refreshed.
                If GLApp.dtcn_date Is Nothing Then Exit Sub
                If GLApp.dtcn_date.Rows.Count = 0 Then Exit Sub
                Explanation = String.Empty
                ' Each year/period in dtcn_date is handled in turn, and its entries are picked
                ' from irsC by Select. Running balances carry across periods, since only the very
                ' first entry matches iSC.
                For i = 0 To GLApp.dtcn_date.Rows.Count - 1
                    iYr = CInt(GLApp.dtcn_date.Rows(i).Item("FYear"))
                    iPerd = CInt(GLApp.dtcn_date.Rows(i).Item("Period"))
                    '从下标为0开始选取记录集数据
                    irsD = irsC.Select("FYear='" & iYr & "' and Period='" & iPerd & "'")
                    If irsD IsNot Nothing Then
                        If irsD.Length > 0 Then

                            For j = 0 To irsD.Length - 1
                                mUID = mUID + 1
                                iBPerd = CInt(irsD(j)("period"))
                                iBYr = CInt(irsD(j)("Fyear"))
                                dtDate = CDate(irsD(j)("dtdate"))
                                ' Explanation holds the entry's AccountID, not its text. It is
                                ' written into an account position and passed to getCn_DCDay.
                                Explanation = VIsDBNulls(irsD(j)("AccountID"), 0)
                                ' dcnexchangerate holds the entry's AmountFor, the foreign amount,
                                ' not a rate.
                                dcnexchangerate = VIsDBNulls(irsD(j)("AmountFor"), 1)
                                dcnDebitTotal = VIsDBNulls(irsD(j)("DebitTotal"), 1)
                                dcnCreditTotal = VIsDBNulls(irsD(j)("CreditTotal"), 1)
                                ' In foreign mode the foreign balance moves by AmountFor, added
                                ' when the entry has a debit and subtracted otherwise. The local
                                ' balance moves by debit and credit. A beginning foreign balance
                                ' of 500 and a first entry with debit 70 and AmountFor 10 give
                                ' 510.
                                If iCyMode = glTypeForCy Then '外币——原币账
                                    If mUID = iSC Then
                                        If dcnDebitTotal <> 0 Then
                                            dcnClosingBalfor = GLApp.cn_BegBalFor + dcnexchangerate
                                        Else
                                            dcnClosingBalfor = GLApp.cn_BegBalFor - dcnexchangerate
                                        End If
                                        dcnClosingBal = GLApp.cn_BegBal + dcnDebitTotal - dcnCreditTotal
                                    Else
                                        ' For later entries, a non-zero debit marks the entry as a
                                        ' debit, so only DebitTotal is added. Otherwise only
                                        ' CreditTotal is subtracted.
                                        If dcnDebitTotal <> 0 Then
                                            dcnClosingBalfor = dcnClosingBalfor + dcnexchangerate
                                            dcnClosingBal = dcnClosingBal + dcnDebitTotal
                                        Else
                                            dcnClosingBalfor = dcnClosingBalfor - dcnexchangerate
                                            dcnClosingBal = dcnClosingBal - dcnCreditTotal
                                        End If
                                    End If
                                Else
                                    '本币账
                                    If mUID = iSC Then
                                        ' In local mode both balances move by debit minus credit,
                                        ' so the foreign column tracks the local one.
                                        dcnClosingBal = GLApp.cn_BegBal + dcnDebitTotal - dcnCreditTotal
                                        dcnClosingBalfor = GLApp.cn_BegBalFor + dcnDebitTotal - dcnCreditTotal
                                    Else
                                        ' A running balance of 110 and an entry with debit 0 and
                                        ' credit 25 give 85.
                                        dcnClosingBal += dcnDebitTotal - dcnCreditTotal
                                        dcnClosingBalfor += dcnDebitTotal - dcnCreditTotal
                                    End If
                                End If

                                If CJnlFltTemp.schkShowSub Then
                                    ' A failed detail insert leaves this period's entry loop. The
                                    ' period and year totals below are still written.
                                    If Not ExecuteAccess("insert into  cn_AllCashAccTemp values (" _
                                            & mUID & "," & iBPerd & ",'" & dtDate & "','" & Replace(CStr(VIsDBNulls(irsD(j)("groupname"), 0)), "'", "''") & "'," _
                                            & VIsDBNulls(irsD(j)("groupnumber"), 1) & "," _
                                            & "'" & Replace(CStr(VIsDBNulls(irsD(j)("CurrencyID"), 0)), "'", "''") & "'," _
                                            & VIsDBNulls(irsD(j)("ExchangeRate"), 1) & ",'" _
                                            & Replace(CStr(VIsDBNulls(irsD(j)("Explanation"), 0)), "'", "''") & "','" _
                                            & Replace(Explanation, "'", "''") & "','" _
                                            & Replace(CStr(VIsDBNulls(irsD(j)("AccountID2"), 0)), "'", "''") & "'," _
                                            & "'" & Replace(CStr(VIsDBNulls(irsD(j)("FAcctidside"), 0)), "'", "''") & "'," _
                                            & dcnexchangerate & "," _
                                            & dcnDebitTotal & "," _
                                            & dcnCreditTotal & "," _
                                            & "'" & Replace(CStr(VIsDBNulls(irsD(j)("SettleType"), 0)), "'", "''") & "','" _
                                            & Replace(CStr(VIsDBNulls(irsD(j)("SettleNo"), 0)), "'", "''") & "',0,0," _
                                            & dcnClosingBal & "," _
                                            & dcnClosingBalfor & ",0,0,0,0)", True) Then Exit For
                                End If

                                ' ddtDate becomes the last day of the entry's period. The period
                                ' and year rows written after the loop use it.
                                iSettleNo = DateTime.DaysInMonth(CInt(iBYr), CInt(iBPerd))
                                ddtDate = CDate(iBYr & "-" & iBPerd & "-" & CStr(iSettleNo))

                                If CJnlFltTemp.schkShowDBal Then
                                    ' This runs before the day-total insert that reads cn_DeBalST
                                    ' and cn_CrBalST. If it returns False, the entry loop ends.
                                    If Not GLApp.getCn_DCDay(Explanation, mCyID, dtDate) Then Exit For
                                    If j < irsD.Length - 1 Then  '不是最后一个
                                        ' A day total follows the last entry of each date, either
                                        ' when the next entry's date differs or at the period's
                                        ' last entry. Entries dated the 3rd, 3rd and 5th get day
                                        ' totals after the second and third. Each day total
                                        ' carries the last entry's AmountFor and the running
                                        ' closing balances.
                                        If dtDate <> CDate(irsD(j + 1)("dtdate")) Then
                                            '添加一行日合记录
                                            mUID = mUID + 1
                                            If Not ExecuteAccess("insert into cn_AllCashAccTemp values(" _
                                                & mUID & "," _
                                                & iBPerd & "," _
                                                & "'" & dtDate & "'" _
                                                & ",'',0,'" _
                                                & Replace(mCyID, "'", "''") & "',0,'   本 日 合 计','" _
                                                & Replace(mCAcctID, "'", "''") & "','',''," _
                                                & dcnexchangerate & "," _
                                                & GLApp.cn_DeBalST & "," _
                                                & GLApp.cn_CrBalST & ",'','',0,0," _
                                                & dcnClosingBal & "," _
                                                & dcnClosingBalfor & ",0,0,0,0)", True) Then Exit Sub
                                        End If
                                    Else
                                        '最后一个记录
                                        mUID = mUID + 1
                                        ' The period's last entry always closes its day, even if
                                        ' the next period starts on the same date.
                                        If Not ExecuteAccess("insert into cn_AllCashAccTemp values(" _
                                                & mUID & "," _
                                                & iBPerd & "," _
                                                & "'" & dtDate & "'" _
                                                & ",'',0,'" _
                                                & Replace(mCyID, "'", "''") & "',0,'   本 日 合 计','" _
                                                & Replace(mCAcctID, "'", "''") & "','',''," _
                                                & dcnexchangerate & "," _
                                                & GLApp.cn_DeBalST & "," _
                                                & GLApp.cn_CrBalST & ",'','',0,0," _
                                                & dcnClosingBal & "," _
                                                & dcnClosingBalfor & ",0,0,0,0)", True) Then Exit Sub

                                    End If
                                End If
                            Next

                            ' Reloading for the last entry's period refreshes the cn_* totals that
                            ' the period and year rows read, replacing those loaded for the first
                            ' period.
                            Call GLApp.GetCn_AcctBal(iBYr, iBPerd, mCAcctID, mCyID)

                            '判断是否显示本期合计
                            If CJnlFltTemp.schkShowSumBal Then
                                mUID = mUID + 1
                                ' The closing positions take the running balances from the entry
                                ' loop, not a figure from GLApp.
                                If Not ExecuteAccess("insert into cn_AllCashAccTemp values(" _
                                                & mUID & "," _
                                                & iBPerd & "," _
                                                & "'" & ddtDate & "'" _
                                                & ",'',0,'" _
                                                & Replace(mCyID, "'", "''") & "',0,'   本 期 合 计','" _
                                                & Replace(mCAcctID, "'", "''") & "','','',0," _
                                                & GLApp.cn_DeBal & "," _
                                                & GLApp.cn_CrBal & ",'',''," _
                                                & GLApp.cn_DeBalFor & "," _
                                                & GLApp.cn_CrBalFor & "," _
                                                & dcnClosingBal & "," _
                                                & dcnClosingBalfor & ",0,0,0,0)", True) Then Exit Sub
                            End If
                            '判断是否显示本年累计
                            If CJnlFltTemp.schkShowYTDBal Then
                                mUID = mUID + 1
                                If Not ExecuteAccess("insert into cn_AllCashAccTemp values(" _
                                                    & mUID & "," _
                                                    & iBPerd & "," _
                                                    & "'" & ddtDate & "'" _
                                                    & ",'',0,'" _
                                                    & Replace(mCyID, "'", "''") & "',0,'   本 年 累 计','" _
                                                    & Replace(mCAcctID, "'", "''") & "','','',0," _
                                                    & GLApp.cn_YtdDeBal & "," _
                                                    & GLApp.cn_YtdCrBal & ",'',''," _
                                                    & GLApp.cn_YtdDeBalFor & "," _
                                                    & GLApp.cn_YtdCrBalFor & "," _
                                                    & dcnClosingBal & "," _
                                                    & dcnClosingBalfor & ",0,0,0,0)", True) Then Exit Sub
                            End If
                        End If
                        ' irsD is cleared before the next period's Select.
                        irsD = Nothing
                    End If
                Next
            End If
            ' This returns every row in cn_AllCashAccTemp for this account and currency, in UID
            ' order, including rows from earlier calls for the same pair.
            dtAllCs = SelectRecord("select * from cn_AllCashAccTemp where AccountID='" & Replace(mCAcctID, "'", "''") & "' and CurrencyID='" & Replace(mCyID, "'", "''") & "' order by UID").Tables(0)
            If dtAllCs Is Nothing Then Exit Sub
            ' AllCCount keeps that row count for the form's other members.
            AllCCount = dtAllCs.Rows.Count
        Catch ex As Exception
            ' The full exception is logged and shown with code "33025". The routine then returns
            ' without rethrowing.
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "33025", "生成数据失败。", "")

        End Try

    End Sub

End Class
