' Rebuilds the cash journal ledger for the selected cash account and currency over the chosen
' start-to-end period range. Journal entries are read from cn_xj_yhrjz and walked period by
' period, keeping running local and foreign balances. Each entry is written to the cn_CashAccTemp
' work table together with opening, daily, period and year-to-date summary rows, and the uid
' column fixes their display order. The table is then read back to size the CJnlLdg grid and fill
' the print headers before the width, merge and format helpers run. The cn_ balance fields used in
' each insert are refreshed by GetCn_AcctBal or getCn_DCDay, so those calls must come before the
' inserts that read them.
Partial Public Class frmCashJnl
    Inherits UnPrint.frmCommon

    ''' <summary>
    ''' Works on the ActiveAcctRow field, not on the parameter, which is only handed to
    ''' RefreshLedger. Any failed temp-table write, or an empty period list, ends the method early
    ''' with whatever rows were already written.
    ''' </summary>
    Private Sub RefreshLedgerData(ByVal mActiveAcctRow As Integer)
        Dim strSQL As String
        Dim strAccID As String, strCyID As String
        Dim i As Double, j As Double
        If Acctblnl Then
            RefreshLedger(mActiveAcctRow)
        End If
        If CAcctCount = 0 Then Exit Sub
        ' Clamps a negative selection to the first account so the dtCAcct lookups below have a
        ' valid row.
        If ActiveAcctRow < 0 Then ActiveAcctRow = 0

        strAccID = Trim(VIsDBNulls(dtCAcct.Rows(ActiveAcctRow).Item("AccountID"), 0))
        strCyID = Trim(VIsDBNulls(dtCAcct.Rows(ActiveAcctRow).Item("CurrencyID"), 0))
        ' iCyMode decides below how the foreign running balance moves: by entry amounts in foreign
        ' mode, or mirroring the local balance in base mode.
        If CheckCurrencyIsBWB(strCyID) Then
            iCyMode = glTypeBaseCy
        Else
            iCyMode = glTypeForCy
        End If
        Dim dtCjnl As DataTable
        Dim irow As Integer, strMsg As String
        Dim iSetPeriodCount As Integer
        Dim iPj_period As Integer, iFyear As Integer, dDeb As Double, dcre As Double, dBen As Double
        Dim dtPj_date As DateTime, iDaysPeriod As Integer, dtDate2 As DateTime, dDayFor As Double

        Dim drPj_date() As DataRow, uRow As Integer

        Dim Period1 As Integer, iFyear1 As Integer, dtDate1 As DateTime, strDate As String
        irow = 1
        strSQL = ""
        Try
            strSQL = "SELECT * FROM cn_xj_yhrjz where left(FID,1)='C'"

            ' The range runs from day 1 of the start month to the last day of the end month, for
            ' example start period 3 and end period 5 cover day 1 of month 3 through day 31 of
            ' month 5.
            strSQL = strSQL & " And format(dtdate,'YYYY-MM-dd')>='" & Format(CDate(iStartYear & "-" & iStartPeriod & "-01"), "yyyy-MM-dd") & _
                     "' and  format(dtdate,'YYYY-MM-dd')<='" & Format(CDate(iEndYear & "-" & iEndPeriod & "-" & _
                                        System.DateTime.DaysInMonth(iEndYear, iEndPeriod)), "yyyy-MM-dd") & _
                     "'"

            ' Sorting by dtdate keeps same-day entries next to each other, which the daily-total
            ' logic further down depends on.
            strSQL = strSQL & " AND AccountID='" & Replace(strAccID, "'", "''") & "' AND CurrencyID='" & Replace(strCyID, "'", "''") & "' Order By dtdate,groupname,groupnumber"


            CCounts = 0
            CJnlLdg.Face.Rows = 2
            ' Padding happens after the query text is built; CDate accepts either form, and the
            ' padded value is what the later inserts and date strings use.
            If iStartPeriod.Length < 2 Then
                iStartPeriod = "0" & iStartPeriod
            End If
            ' The work table is emptied on every refresh so rows from a previous account or range
            ' never mix in.
            If ModDTSCall.ExecuteAccess("delete from cn_CashAccTemp", True) = False Then Exit Sub
            dtCjnl = ModDTSCall.SelectRecord(strSQL).Tables(0)
            If dtCjnl Is Nothing Then Exit Sub
            ' With no entries in range, only summary rows built from the stored balances of the
            ' start period are written.
            If dtCjnl.Rows.Count = 0 Then
                dtDate1 = CDate(iStartYear & "-" & iStartPeriod & "-01")

                iDaysPeriod = System.DateTime.DaysInMonth(iStartYear, iStartPeriod)

                dtPj_date = CDate(iStartYear & "-" & iStartPeriod & "-" & iDaysPeriod)


                Call GetCn_AcctBal(iStartYear, iStartPeriod, strAccID, strCyID)
                ' Closing balance is opening plus debits minus credits, for example 500 + 200 -
                ' 150 = 550, done the same way for local (i) and foreign (j) figures.
                i = cn_BegBal + cn_DeBal - cn_CrBal
                j = cn_BegBalFor + cn_DeBalFor - cn_CrBalFor

                If CJnlFltTemp.schkShowBeg Then
                    ' Each summary row increments irow first, so uids here start at 2.
                    irow = irow + 1

                    If ModDTSCall.ExecuteAccess("insert into cn_CashAccTemp values(" & irow & "," & iStartPeriod & _
                                ",'" & dtDate1 & "','',0,'" & Replace(strCyID, "'", "''") & "',0,'   期 初 余 额','" & Replace(strAccID, "'", "''") & "','','',0," & _
                            cn_BegBal & "," & _
                            cn_BegBalFor & ",'','',0,0,0,0," & _
                            cn_BegDeBal & "," & _
                            cn_BegCrBal & "," & _
                            cn_BegDeBalFor & "," & _
                            cn_BegCrBalFor & _
                            ")", True) = False Then Exit Sub
                End If
                If CJnlFltTemp.schkShowSumBal Then
                    irow = irow + 1

                    If ModDTSCall.ExecuteAccess("insert into cn_CashAccTemp values(" & irow & "," & iStartPeriod & _
                                    ",'" & dtPj_date & "','',0,'" & Replace(strCyID, "'", "''") & "',0,'   本 期 合 计','" & Replace(strAccID, "'", "''") & "','','',0," & _
                                    cn_DeBal & "," & _
                                    cn_CrBal & ",'',''," & _
                                    cn_DeBalFor & "," & _
                                    cn_CrBalFor & "," & i & "," & j & ",0,0,0,0)", True) = False Then Exit Sub
                End If
                If CJnlFltTemp.schkShowYTDBal Then '累计
                    irow = irow + 1

                    If ModDTSCall.ExecuteAccess("insert into cn_CashAccTemp values(" & irow & "," & iStartPeriod & _
                                    ",'" & dtPj_date & "','',0,'" & Replace(strCyID, "'", "''") & "',0,'   本 年 累 计','" & Replace(strAccID, "'", "''") & "','','',0," & _
                                    cn_YtdDeBal & "," & _
                                    cn_YtdCrBal & ",'',''," & _
                                    cn_YtdDeBalFor & "," & _
                                    cn_YtdCrBalFor & "," & i & "," & j & ",0,0,0,0)", True) = False Then Exit Sub

                End If

            Else
                ' The first entry's year and period pick which opening balance GetCn_AcctBal
                ' loads.
                iPj_period = VIsDBNulls(dtCjnl.Rows(0).Item("Period"), 1)
                iFyear = VIsDBNulls(dtCjnl.Rows(0).Item("Fyear"), 1)
                strCyID = VIsDBNulls(dtCjnl.Rows(0).Item("CurrencyID"), 0)
                dtDate1 = CDate(CStr(iFyear) & "-" & CStr(iPj_period) & "-01")
                '获取期初余额
                Call GetCn_AcctBal(iFyear, iPj_period, strAccID, strCyID)
                ' The opening row keeps uid 1 in this branch, so the first entry row always
                ' receives irow 2, whether or not the opening row is shown.
                If CJnlFltTemp.schkShowBeg Then
                    ''如果选择期初，加上期初数中的借方累计，贷方累计数，原币的借方累计，贷方累计数6个值
                    ''如果为月初，各类累计为0，只有初值。
                    If ModDTSCall.ExecuteAccess("insert into cn_CashAccTemp values(" & irow & "," & iPj_period & _
                                    ",'" & dtDate1 & "','',0,'" & Replace(strCyID, "'", "''") & "',0,'   期 初 余 额','" & Replace(strAccID, "'", "''") & "','','',0," & _
                            cn_BegBal & "," & _
                            cn_BegBalFor & ",'','',0,0,0,0," & _
                            cn_BegDeBal & "," & _
                            cn_BegCrBal & "," & _
                            cn_BegDeBalFor & "," & _
                            cn_BegCrBalFor & _
                            ")", True) = False Then Exit Sub

                End If

                ' dtcn_date supplies the (FYear, Period) pairs to walk; entries in periods it does
                ' not list are never output.
                If dtcn_date Is Nothing Then Exit Sub
                If dtcn_date.Rows.Count = 0 Then Exit Sub

                strDate = ""
                For iSetPeriodCount = 0 To dtcn_date.Rows.Count - 1

                    iFyear1 = dtcn_date.Rows(iSetPeriodCount).Item("FYear")
                    Period1 = dtcn_date.Rows(iSetPeriodCount).Item("Period")

                    drPj_date = dtCjnl.Select("FYear='" & iFyear1 & "' and Period='" & Period1 & "'")
                    If drPj_date Is Nothing Then GoTo next1
                    If drPj_date.Length <= 0 Then GoTo next1


                    ' The foreign day amount accumulator restarts for each period.
                    dDayFor = 0
                    For uRow = 0 To drPj_date.Length - 1
                        irow = irow + 1

                        iPj_period = drPj_date(uRow).Item("period")
                        iFyear = drPj_date(uRow).Item("Fyear")

                        dtDate2 = CDate(drPj_date(uRow).Item("dtdate"))
                        strDate = VIsDBNulls(drPj_date(uRow).Item("AccountID"), 0)

                        dBen = VIsDBNulls(drPj_date(uRow).Item("AmountFor"), 1)
                        dDeb = VIsDBNulls(drPj_date(uRow).Item("DebitTotal"), 1)
                        dcre = VIsDBNulls(drPj_date(uRow).Item("CreditTotal"), 1)
                        ' In foreign mode a nonzero debit counts as an inflow. For example,
                        ' opening balances 700 local and 100 foreign with a first entry of debit
                        ' 70 and AmountFor 10 give i = 770 and j = 110. A later entry with credit
                        ' 35 and AmountFor 5 gives i = 735 and j = 105.
                        If iCyMode = glTypeForCy Then
                            ' irow equals 2 only on the very first entry of the whole run. Later
                            ' entries, even in later periods, continue from the previous i and j
                            ' rather than from a fresh opening balance.
                            If irow = 2 Then
                                If dDeb <> 0 Then
                                    j = cn_BegBalFor + dBen
                                Else
                                    j = cn_BegBalFor - dBen
                                End If

                                i = cn_BegBal + dDeb - dcre
                            Else
                                If dDeb <> 0 Then
                                    j = j + dBen
                                    i = i + dDeb
                                Else
                                    j = j - dBen
                                    i = i - dcre

                                End If
                            End If
                        Else
                            ' In base-currency mode both balances move by debit minus credit, so
                            ' the foreign column tracks the local one.
                            If irow = 2 Then
                                i = cn_BegBal + dDeb - dcre
                                j = cn_BegBalFor + dDeb - dcre
                            Else
                                i = i + dDeb - dcre
                                j = j + dDeb - dcre
                            End If
                        End If

                        ' Balances are updated above even when entry rows are hidden, so the
                        ' daily, period and year totals still carry correct running figures.
                        If CJnlFltTemp.schkShowSub Then
                            If ModDTSCall.ExecuteAccess("insert into  cn_CashAccTemp values (" & irow & "," & iPj_period & ",'" & dtDate2 & "','" & _
                                    Replace(VIsDBNulls(drPj_date(uRow).Item("groupname"), 0), "'", "''") & "'," & VIsDBNulls(drPj_date(uRow).Item("groupnumber"), 1) & "," & _
                                    "'" & Replace(VIsDBNulls(drPj_date(uRow).Item("CurrencyID"), 0), "'", "''") & "'," & _
                                    VIsDBNulls(drPj_date(uRow).Item("ExchangeRate"), 1) & ",'" & _
                                    Replace(VIsDBNulls(drPj_date(uRow).Item("Explanation"), 0), "'", "''") & "','" & Replace(strDate, "'", "''") & "','" & _
                                    Replace(VIsDBNulls(drPj_date(uRow).Item("AccountID2"), 0), "'", "''") & "'," & "'" & Replace(VIsDBNulls(drPj_date(uRow).Item("FAcctidside"), 0), "'", "''") & "'," & _
                                        dBen & "," & dDeb & "," & dcre & "," & "'" & Replace(VIsDBNulls(drPj_date(uRow).Item("SettleType"), 0), "'", "''") & "','" & Replace(VIsDBNulls(drPj_date(uRow).Item("SettleNo"), 0), "'", "''") & "',0,0," & i & "," & j & ",0,0,0,0)", True) = False Then
                                ' Exit For leaves only this period's entry loop; the period and
                                ' year-to-date rows below are still written.
                                Exit For
                            End If

                        End If

                        iDaysPeriod = System.DateTime.DaysInMonth(iFyear, iPj_period)

                        ' Last day of the entry's month, used as the date of the period and
                        ' year-to-date rows.
                        dtPj_date = CDate(CStr(iFyear) & "-" & CStr(iPj_period) & "-" & iDaysPeriod)


                        If CJnlFltTemp.schkShowDBal Then
                            dDayFor = dDayFor + dBen
                            ' getCn_DCDay must succeed before any day-total row, because it
                            ' refreshes cn_DeBalST and cn_CrBalST; on failure the remaining
                            ' entries of the period are skipped.
                            If Not getCn_DCDay(strDate, strCyID, dtDate2) Then Exit For
                            If uRow < drPj_date.Length - 1 Then
                                ' A different date on the next entry marks the end of a day, so
                                ' the day total is written before moving on.
                                If DateTime.Compare(dtDate2, CDate(drPj_date(uRow + 1).Item("dtdate"))) <> 0 Then
                                    irow = irow + 1


                                    If ModDTSCall.ExecuteAccess("insert into cn_CashAccTemp values(" & irow & "," & iPj_period & _
                                                    ",'" & dtDate2 & "','',0,'" & Replace(strCyID, "'", "''") & "',0,'   本 日 合 计','" & Replace(strAccID, "'", "''") & "','',''," & dDayFor & "," & _
                                                cn_DeBalST & "," & _
                                                cn_CrBalST & ",'','',0,0," & i & "," & j & ",0,0,0,0)", True) = False Then Exit Sub
                                    dDayFor = 0
                                End If
                            Else
                                ' The last entry of a period always closes its day, even when the
                                ' next period starts on the same date.
                                irow = irow + 1
                                If ModDTSCall.ExecuteAccess("insert into cn_CashAccTemp values(" & irow & "," & iPj_period & _
                                               ",'" & dtDate2 & "','',0,'" & Replace(strCyID, "'", "''") & "',0,'   本 日 合 计','" & Replace(strAccID, "'", "''") & "','',''," & dDayFor & "," & _
                                           cn_DeBalST & "," & _
                                           cn_CrBalST & ",'','',0,0," & i & "," & j & ",0,0,0,0)", True) = False Then Exit Sub
                                dDayFor = 0


                            End If
                        End If

                    Next
                    ' Reloads period and year-to-date totals for the last entry's period; the
                    ' running i and j are left as accumulated.
                    GetCn_AcctBal(iFyear, iPj_period, strAccID, strCyID)
                    If CJnlFltTemp.schkShowSumBal Then
                        irow = irow + 1

                        If ModDTSCall.ExecuteAccess("insert into cn_CashAccTemp values(" & irow & "," & iPj_period & _
                                ",'" & dtPj_date & "','',0,'" & Replace(strCyID, "'", "''") & "',0,'   本 期 合 计','" & Replace(strAccID, "'", "''") & "','','',0," & _
                                cn_DeBal & "," & _
                                cn_CrBal & ",'',''," & _
                                cn_DeBalFor & "," & _
                                cn_CrBalFor & "," & i & "," & j & ",0,0,0,0)", True) = False Then Exit Sub
                    End If

                    If CJnlFltTemp.schkShowYTDBal Then
                        irow = irow + 1

                        If ModDTSCall.ExecuteAccess("insert into cn_CashAccTemp values(" & irow & "," & iPj_period & _
                                ",'" & dtPj_date & "','',0,'" & Replace(strCyID, "'", "''") & "',0,'   本 年 累 计','" & Replace(strAccID, "'", "''") & "','','',0," & _
                                cn_YtdDeBal & "," & _
                                cn_YtdCrBal & ",'',''," & _
                                cn_YtdDeBalFor & "," & _
                                cn_YtdCrBalFor & "," & i & "," & j & ",0,0,0,0)", True) = False Then Exit Sub
                    End If

' Periods with no entries jump here and write no summary rows.
next1:
                    drPj_date = Nothing
                Next

            End If
            ' Reading back in uid order gives the grid the same sequence in which rows were
            ' generated.
            dtCash = ModDTSCall.SelectRecord("select * from cn_CashAccTemp order by uid").Tables(0)
            If dtCash IsNot Nothing Then
                CCounts = dtCash.Rows.Count
                ' An empty work table skips the width, merge and format calls below.
                If CCounts = 0 Then Exit Sub

                ' The grid keeps two rows beyond the data, for example 7 work-table rows give 9
                ' grid rows.
                CJnlLdg.Face.Rows = CCounts + 2
                ' The account and currency captions come from the first work-table row, which
                ' every insert fills with the same account and currency.
                strMsg = "科目代码：[" & Trim(VIsDBNulls(dtCash.Rows(0).Item("AccountID"), 0)) & "]" & GetCn_AcctName(VIsDBNulls(dtCash.Rows(0).Item("AccountID"), 0))

                '设定币别
                strCy = "币别：" & GetCyIDFromList("", VIsDBNulls(dtCash.Rows(0).Item("CurrencyID"), 0))

                CJnlNPrint.MSG2 = strCy
                CJnlNPrint.AcctMSG = strMsg
            End If
            ' Widths are set before merging and formatting so those steps see the final column
            ' layout.
            InitLdgColWidth()
            SetLdgColMerged()

            SetLdgFormat()
            If CCounts > 0 Then
                CJnlLdg.Font = getLedgerFont("CashJnl")
            End If
            If dtCjnl IsNot Nothing Then
                dtCjnl = Nothing
            End If
        Catch ex As Exception
            ' Any exception is logged with its full text before the user sees the generic failure
            ' message.
            Call WriteErrorLogs(ex.ToString)
            Call MsgShow(ex, "33006", "生成数据失败。", "")
        End Try

    End Sub
End Class
