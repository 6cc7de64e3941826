' Rebuilds the Balance table's period rows for the current accounting year from last year's
' closing figures and from voucher totals, then repairs begin, end and year-to-date amounts on
' level-1 summary rows. One routine runs a fixed sequence: an optional carry-forward of period-12
' end balances into period-1 openings, a call to UpdateBalance, insertion of period-1 rows from
' v_Bal1 and flat copies for periods 2 to 12, then passes over v_balance and v_Voucher, and
' finally UpdategasoftBal2 and UpdategasoftYtdBal. Each pass reads a DataTable through
' SelectRecord and writes through ExecuteAccess with concatenated SQL, so later passes see rows
' that earlier passes wrote. Exceptions go to WriteErrorLogs instead of being raised; the inner
' Try blocks let a failed pass be logged while the rest continue, but the outer ones drop every
' remaining step.
Partial Module ModDTS
    ''' <summary>
    ''' Takes no arguments and returns nothing; every failure ends in WriteErrorLogs, so the log is
    ''' the only trace of a run that stopped early.
    ''' </summary>
    Private Sub Updategasoftbal()
        Try
            Dim rs As DataTable
            ' Only when g_SoftTag is 15: for each period-1 Balance row whose FYear is after the
            ' year of Acct_FDate, the correlated subquery fetches the period-12 EndBalance of the
            ' same AccountID, ClsID, Base, DetailNumber and CurrencyID in FYear minus 1, e.g. year
            ' N period 1 takes its opening from year N-1 period 12.
            If g_SoftTag = 15 Then
                rs = SelectRecord("SELECT AccountID,ClsID,DetailNumber,CurrencyID,Base,FYear,Period,(Select top 1 EndBalance From Balance Where AccountID=a.AccountID And ClsID=a.ClsID And Base=a.Base And DetailNumber=a.DetailNumber And CurrencyID=a.CurrencyID And Period=12 And FYear=a.FYear-1) AS BeginBalance1  FROM Balance AS a Where a.Period=1 and FYear>(SELECT top 1 Year(Acct_FDate) from SystemAcc)").Tables(0)
                If rs.Rows.Count > 0 Then
                    Dim i As Integer
                    For i = 0 To rs.Rows.Count - 1
                        ' BeginBalance and EndBalance both get the prior year's closing figure,
                        ' and the row is matched on all five key columns plus FYear and Period 1;
                        ' values read with 1 are numeric columns and values read with 0 are text
                        ' columns.
                        ExecuteAccess("Update Balance set BeginBalance=" & VIsDBNulls(rs.Rows(i).Item("BeginBalance1"), 1) & _
                        ",EndBalance=" & VIsDBNulls(rs.Rows(i).Item("BeginBalance1"), 1) & " where " & _
                        " AccountID='" & VIsDBNulls(rs.Rows(i).Item("AccountID"), 0) & "' and CurrencyID='" & VIsDBNulls(rs.Rows(i).Item("CurrencyID"), 0) & "' and Base=" & VIsDBNulls(rs.Rows(i).Item("Base"), 1) & "  and ClsID='" & VIsDBNulls(rs.Rows(i).Item("ClsID"), 0) & "' and DetailNumber='" & VIsDBNulls(rs.Rows(i).Item("DetailNumber"), 0) & "'" & _
                        " and FYear=" & VIsDBNulls(rs.Rows(i).Item("FYear"), 1) & _
                        " and Period=1", True)
                    Next
                End If
            End If
            ' Runs between the optional carry-forward and the v_Bal1 rebuild, so whatever it
            ' writes to Balance is seen by every query after it.
            Call UpdateBalance()
            ' Sums period-12 figures of year Acc_Year-1 per acct, fyear, currencyid and
            ' detailnumber and shapes each group as a period-1 row of the next year: ClsID is the
            ' first character of detailnumber, Base is 0, movements are 0, and both balances equal
            ' opening plus debits minus credits, e.g. sbegbal 100, sdebit 30, scredit 10 gives
            ' BegBal and endBal 120.
            Dim sSQL = "SELECT acct,left(detailnumber,1),detailnumber,currencyid,0,fyear+1 as myear,1 as mperiod,sum(sbegbal)+sum(sdebit)-sum(scredit)as BegBal,0 as mcredit,0 as mdebit,0 as mytdcredit,0 as mytddebit,sum(sbegbal)+sum(sdebit)-sum(scredit)as endBal FROM v_Bal1 WHERE fyear in(select top 1 Acc_Year-1 from systemacc) and period=12 group by acct,fyear,period,currencyid,detailnumber"
            ' The SELECT supplies columns by position, so its order must match the insert list;
            ' mcredit and mdebit, like mytdcredit and mytddebit, sit in swapped order but are all
            ' zero, so the result is the same.
            Dim sSQls = "insert into balance (AccountID, ClsID, DetailNumber, CurrencyID, Base, FYear, Period, BeginBalance, Debit, Credit, YtdDebit, YtdCredit, EndBalance ) " & sSQL
            Call ExecuteAccess(sSQls, False)
            Dim i2, i3, i4 As Integer
            Dim rs1 As DataTable
            Dim rs2 As DataTable
            Dim spid, scurrencyid, sdetailnumber, strClsid As String
            Dim Debits, BDebits, TDebits, Credits, BCredits, TCredits, BegBal, BBegBal, EndBals, EndBal, EndBalance As Double
            Dim someyear As Integer
            Dim someperiod As Integer
            ' The same query is run again to drive the loop, so every key just inserted as period
            ' 1 also gets periods 2 to 12 below.
            rs1 = SelectRecord(sSQL).Tables(0)
            ' Leaving here skips every later pass, including UpdategasoftBal2 and
            ' UpdategasoftYtdBal.
            If rs1 Is Nothing Then Exit Sub
            For i2 = 0 To rs1.Rows.Count - 1
                BegBal = VIsDBNulls(rs1.Rows(i2).Item("BegBal"), 1)
                spid = VIsDBNulls(rs1.Rows(i2).Item("acct"), 0)
                scurrencyid = VIsDBNulls(rs1.Rows(i2).Item("CurrencyID"), 0)
                sdetailnumber = VIsDBNulls(rs1.Rows(i2).Item("DetailNumber"), 0)
                someyear = VIsDBNulls(rs1.Rows(i2).Item("myear"), 1)
                someperiod = VIsDBNulls(rs1.Rows(i2).Item("mperiod"), 1)
                ' Gives the key a full twelve-period year before voucher activity is applied;
                ' VALUES is positional, so the order must follow the Balance columns, e.g. BegBal
                ' 120 gives eleven rows of 120, 0, 0, 0, 0, 120.
                For i4 = 2 To 12
                    ExecuteAccess("insert into balance values('" & spid & "','" & Microsoft.VisualBasic.Left(sdetailnumber, 1) & "','" & sdetailnumber & "','" & scurrencyid & "',0," & someyear & "," & i4 & "," & BegBal & "," & 0 & "," & 0 & "," & 0 & "," & 0 & "," & BegBal & ")", False)
                Next
                ' Sums this key's current-year (Acc_Year) activity for periods after 1, leaving
                ' out rows with no movement, so quiet periods keep the flat rows from the loop
                ' above.
                sSQL = "SELECT acct,fyear,period,currencyid,detailnumber,sum(sdebit)as Debits,sum(scredit)as Credits FROM v_Bal1 where fyear in(select top 1 cint(Acc_Year) from systemacc) and period>1 and sdebit+scredit<>0 and detailnumber='" & sdetailnumber & "' and acct='" & spid & "' and currencyid='" & scurrencyid & "' group by acct,fyear,period,currencyid,detailnumber"
                rs = SelectRecord(sSQL).Tables(0)
                ' As above, an empty result object ends the whole routine, not just this key.
                If rs Is Nothing Then Exit Sub
                For i3 = 0 To rs.Rows.Count - 1
                    spid = VIsDBNulls(rs.Rows(i3).Item("acct"), 0)
                    scurrencyid = VIsDBNulls(rs.Rows(i3).Item("CurrencyID"), 0)
                    sdetailnumber = VIsDBNulls(rs.Rows(i3).Item("DetailNumber"), 0)
                    Debits = VIsDBNulls(rs.Rows(i3).Item("Debits"), 1)
                    Credits = VIsDBNulls(rs.Rows(i3).Item("Credits"), 1)
                    someyear = VIsDBNulls(rs.Rows(i3).Item("fyear"), 1)
                    someperiod = VIsDBNulls(rs.Rows(i3).Item("period"), 1)
                    ' The end balance is built from the carried year opening BegBal, not from the
                    ' prior period's end, e.g. BegBal 120, Debits 50, Credits 20 gives 150;
                    ' YtdDebit and YtdCredit are set to this period's own sums, and later passes
                    ' rework these figures for level-1 summary rows.
                    EndBalance = BegBal + Debits - Credits
                    ExecuteAccess("Update Balance set BeginBalance=" & BegBal & ",Debit=" & Debits & ",Credit=" & Credits & ",YtdDebit=" & Debits & ",YtdCredit=" & Credits & ",EndBalance=" & EndBalance & " where " & _
                    " AccountID='" & spid & "' and CurrencyID='" & scurrencyid & "' and Base=0 and DetailNumber='" & sdetailnumber & "' and FYear=" & someyear & " and Period=" & someperiod & "", False)
                Next
            Next
            ' Anything thrown from here to the closing calls is logged by the matching Catch and
            ' skips the remaining steps.
            Try
                Dim j, k As Integer
                Dim rs3, rs4, rs5, rs6, rs7, rs8 As DataTable
                Dim Base, Levell As Integer
                Dim strFAccountID As String
                Dim BDebit, BCredit, Ytddebits, YtdCredits As Double
                ' Level-1 accounts' period-12 rows of the year of acct_fdate, whose EndBalance
                ' seeds a new year for keys that have none yet.
                rs3 = SelectRecord("select * from v_balance where fyear in(select top 1 year(acct_fdate) from systemacc) and period=12 and accountid in(select numberid from account where levenl=1)").Tables(0)
                If rs3 Is Nothing Then Exit Sub
                For j = 0 To rs3.Rows.Count - 1
                    spid = VIsDBNulls(rs3.Rows(j).Item("AccountID"), 0)
                    scurrencyid = VIsDBNulls(rs3.Rows(j).Item("CurrencyID"), 0)
                    sdetailnumber = VIsDBNulls(rs3.Rows(j).Item("DetailNumber"), 0)
                    someyear = VIsDBNulls(rs3.Rows(j).Item("Fyear"), 1)
                    someperiod = VIsDBNulls(rs3.Rows(j).Item("Period"), 1)
                    Debits = VIsDBNulls(rs3.Rows(j).Item("Debit"), 1)
                    Credits = VIsDBNulls(rs3.Rows(j).Item("Credit"), 1)
                    EndBalance = VIsDBNulls(rs3.Rows(j).Item("EndBalance"), 1)
                    ' Checks for a period-1 row in Acc_Year; only keys with none get the twelve
                    ' rows inserted below, so keys rebuilt earlier are left alone.
                    rs5 = SelectRecord("select top 1 * from v_balance where fyear in(select top 1 cint(acc_year) from systemacc) and period=1 and AccountID='" & spid & "' and CurrencyID='" & scurrencyid & "' and Base=0 and DetailNumber='" & sdetailnumber & "'").Tables(0)
                    If rs5.Rows.Count = 0 Then
                        For k = 1 To 12
                            ' The year comes from glGetSysParam(SysParam.glYear) while the check
                            ' above used Acc_Year; each of the twelve rows carries EndBalance as
                            ' both opening and closing, e.g. 500 gives 500, 0, 0, 0, 0, 500.
                            ExecuteAccess("insert into balance values('" & spid & "','" & Microsoft.VisualBasic.Left(sdetailnumber, 1) & "','" & sdetailnumber & "','" & scurrencyid & "',0," & glGetSysParam(SysParam.glYear) & "," & k & "," & EndBalance & "," & 0 & "," & 0 & "," & 0 & "," & 0 & "," & EndBalance & ")", False)
                        Next
                    End If
                Next
                ' Rolls deeper-level voucher totals up to level-1 accounts by cutting AccountID to
                ' the length of one level-1 numberid, e.g. with length 4, "100201" and "100202"
                ' both fall under "1002", then sums per prefix, year, period and currency.
                rs4 = SelectRecord("select FAccountID,FYear,Period,CurrencyID,Sum(sDebitTotal)as Debits,Sum(sCreditTotal)as Credits from (select left(AccountID,(select top 1 len(numberid) from account where levenl=1)) as FAccountID,FYear,Period,CurrencyID,sum(DebitTotal)as sDebitTotal,sum(CreditTotal)as sCreditTotal from v_Voucher where AccountID in (Select NumberID from Account where levenl>1)   And Fyear in(select top 1 cint(acc_year) from systemacc)group by AccountID,FYear,Period,CurrencyID) group by  FAccountID,FYear,Period,CurrencyID").Tables(0)
                If rs4 Is Nothing Then Exit Sub
                For j = 0 To rs4.Rows.Count - 1
                    spid = VIsDBNulls(rs4.Rows(j).Item("FAccountID"), 0)
                    scurrencyid = VIsDBNulls(rs4.Rows(j).Item("CurrencyID"), 0)
                    Debits = VIsDBNulls(rs4.Rows(j).Item("Debits"), 1)
                    Credits = VIsDBNulls(rs4.Rows(j).Item("Credits"), 1)
                    someyear = VIsDBNulls(rs4.Rows(j).Item("FYear"), 1)
                    someperiod = VIsDBNulls(rs4.Rows(j).Item("Period"), 1)
                    ' Only the summary row (clsid and DetailNumber '*') that has Credit or Debit
                    ' at zero is updated; rows with both sides filled keep their figures.
                    rs7 = SelectRecord("select top 1 * from v_balance where fyear=" & someyear & " and period=" & someperiod & " and AccountID='" & spid & "' and CurrencyID='" & scurrencyid & "' and Base=0 and clsid='*' and DetailNumber='*' and (Credit=0 Or Debit=0)").Tables(0)
                    If rs7.Rows.Count > 0 Then
                        ' The end balance is computed in SQL from the row's stored Beginbalance,
                        ' so an opening written by an earlier pass carries into it.
                        ExecuteAccess("update balance set YtdDebit=" & Debits & ",YtdCredit=" & Credits & ",Debit=" & Debits & ",Credit=" & Credits & ",endbalance=Beginbalance+" & Debits & "-" & Credits & " where FYear=" & someyear & " and period=" & someperiod & " and Base=0 and clsid='*' and DetailNumber='*' and AccountID='" & spid & "' and currencyid='" & scurrencyid & "'", False)
                    End If
                Next
                Try
                    Dim strIDs, strClsids, strdnumbers, strCurrencyIDs As String
                    Dim intAyear, intAperiod As Integer
                    Dim mEndBalance As Double
                    ' Per key and period of the year of acct_fdate, the v_Bal1 sums feed the
                    ' insert of any Balance rows still missing.
                    rs2 = SelectRecord("SELECT acct,left(detailnumber,1) as Clsid,DetailNumber,currencyid,0 as Base,fyear,period,sum(sBegBal)as BegBals,sum(sdebit)as Debits,sum(scredit)as Credits,0 as YtdDebits,0 as YtdCredits,(sum(sBegBal)+sum(sdebit)-sum(scredit))as EndBals FROM v_Bal1 Where fyear in(select top 1 year(acct_fdate) from systemacc) group by acct,fyear,period,currencyid,detailnumber").Tables(0)
                    If rs2.Rows.Count > 0 Then
                        Dim ns, nt, SumDebits, SumCredits As Double
                        Dim iu As Integer
                        For iu = 0 To rs2.Rows.Count - 1
                            spid = VIsDBNulls(rs2.Rows(iu).Item("acct"), 0)
                            scurrencyid = VIsDBNulls(rs2.Rows(iu).Item("CurrencyID"), 0)
                            sdetailnumber = VIsDBNulls(rs2.Rows(iu).Item("DetailNumber"), 0)
                            strClsid = VIsDBNulls(rs2.Rows(iu).Item("Clsid"), 0)
                            someyear = VIsDBNulls(rs2.Rows(iu).Item("FYear"), 1)
                            someperiod = VIsDBNulls(rs2.Rows(iu).Item("Period"), 1)
                            BegBal = VIsDBNulls(rs2.Rows(iu).Item("BegBals"), 1)
                            EndBal = VIsDBNulls(rs2.Rows(iu).Item("EndBals"), 1)
                            ' Child-account totals: AccountID starting with spid but not equal to
                            ' it, for this year, period and currency.
                            rs8 = SelectRecord("select sum(DebitTotal)as sDebitTotal,sum(CreditTotal)as sCreditTotal from v_Voucher where Fyear=" & someyear & " and period=" & someperiod & "   and currencyid='" & scurrencyid & "' and AccountID like '" & spid & "%' and AccountID<>'" & spid & "'").Tables(0)
                            ' A SUM without GROUP BY returns one row even when nothing matches, so
                            ' this test passes and null sums are read through VIsDBNulls.
                            If rs8.Rows.Count > 0 Then
                                Debits = VIsDBNulls(rs8.Rows(0).Item("sDebitTotal"), 1)
                                Credits = VIsDBNulls(rs8.Rows(0).Item("sCreditTotal"), 1)
                            End If
                            ' Zero child totals fall back to the key's own v_Bal1 sums.
                            If Debits = 0 Then Debits = VIsDBNulls(rs2.Rows(iu).Item("Debits"), 1)
                            If Credits = 0 Then Credits = VIsDBNulls(rs2.Rows(iu).Item("Credits"), 1)
                            ns = Debits : nt = Credits
                            rs8 = SelectRecord("select top 1 * from v_Balance where AccountID='" & spid & "' and CurrencyID='" & scurrencyid & "' and Base=0 and ClsID='" & strClsid & "' and DetailNumber='" & sdetailnumber & "' and FYear=" & someyear & " and Period=" & someperiod & "").Tables(0)
                            ' Only a key and period with no v_Balance row is inserted; existing
                            ' rows are not touched here.
                            If rs8.Rows.Count = 0 Then
                                ' The period text becomes, e.g., "Period=5 -1", which the database
                                ' evaluates as period 4, the previous period's opening.
                                rs1 = SelectRecord("SELECT sum(sBegBal)as BegBal FROM v_Bal1 Where fyear in(select top 1 year(acct_fdate) from systemacc)  and Period=" & someperiod & " -1 and acct='" & spid & "' and CurrencyID='" & scurrencyid & "' and DetailNumber='" & sdetailnumber & "'").Tables(0)
                                If rs1.Rows.Count > 0 Then BegBal = VIsDBNulls(rs1.Rows(0).Item("BegBal"), 1)
                                If BegBal = 0 Then BegBal = VIsDBNulls(rs2.Rows(iu).Item("BegBals"), 1)
                                ' The opening is folded into the year-to-date side it belongs to:
                                ' BegBal 100, Debits 30, Credits 10 gives ns 130, nt 10, EndBal
                                ' 120; BegBal -100 gives ns 30, nt 110, EndBal -80.
                                If BegBal > 0 Then ns = BegBal + Debits
                                If BegBal < 0 Then nt = -BegBal + Credits
                                EndBal = BegBal + Debits - Credits
                                ExecuteAccess("insert into Balance Values('" & spid & "','" & strClsid & "','" & sdetailnumber & "','" & scurrencyid & "',0," & someyear & "," & someperiod & "," & BegBal & "," & Debits & "," & Credits & "," & ns & "," & nt & "," & EndBal & ")", True)
                            End If
                        Next

                    End If
                Catch ex As Exception
                    ' Logged only; the YTD pass below still runs.
                    WriteErrorLogs(ex.ToString)
                End Try
                Try
                    Dim ss, st As Double
                    ' Runs only when glYear equals the first four characters of glFDate, compared
                    ' as text.
                    If glGetSysParam(SysParam.glYear) = Microsoft.VisualBasic.Left(glGetSysParam(SysParam.glFDate), 4) Then
                        rs6 = SelectRecord("Select * From V_Balance Where Levenl=1 And Base=0 and clsid='*' and DetailNumber='*'").Tables(0)
                        If rs6.Rows.Count > 0 Then
                            For i2 = 0 To rs6.Rows.Count - 1
                                spid = VIsDBNulls(rs6.Rows(i2).Item("AccountID"), 0)
                                scurrencyid = VIsDBNulls(rs6.Rows(i2).Item("CurrencyID"), 0)
                                someyear = VIsDBNulls(rs6.Rows(i2).Item("FYear"), 1)
                                someperiod = VIsDBNulls(rs6.Rows(i2).Item("Period"), 1)
                                ' Period 1's year-to-date equals its own movement, which anchors
                                ' the running sums below.
                                ExecuteAccess("update balance set YTDDebit=Debit,YTDCredit=Credit Where FYear=" & someyear & " and period=1 and Base=0  and clsid='*' and DetailNumber='*' and AccountID='" & spid & "' and currencyid='" & scurrencyid & "'", False)
                                ' The sum runs from period 1 up to this period.
                                rs7 = SelectRecord("Select Sum(Debit)as sDebit,Sum(Credit)as sCredit From V_Balance  Where FYear=" & someyear & " and period<=" & someperiod & " and Base=0  and clsid='*' and DetailNumber='*' and AccountID='" & spid & "' and currencyid='" & scurrencyid & "'").Tables(0)
                                If rs7.Rows.Count > 0 Then
                                    st = VIsDBNulls(rs7.Rows(0).Item("sDebit"), 1)
                                    ss = VIsDBNulls(rs7.Rows(0).Item("sCredit"), 1)
                                    ' Both sums must be nonzero; otherwise the row keeps its
                                    ' current YTD figures.
                                    If st <> 0 And ss <> 0 Then
                                        ExecuteAccess("update balance set YTDDebit=" & st & ",YTDCredit=" & ss & " Where FYear=" & someyear & " and period=" & someperiod & " and Base=0  and clsid='*' and DetailNumber='*' and AccountID='" & spid & "' and currencyid='" & scurrencyid & "'", False)
                                    End If
                                End If
                            Next
                        End If
                    End If
                Catch ex As Exception
                    WriteErrorLogs(ex.ToString)
                End Try
                Dim rs12 As DataTable
                ' Level-1 rows that close at zero and whose movement nets to zero but whose YTD
                ' sides differ.
                rs12 = SelectRecord("select * from V_balance where AccountID in(select numberid from account where levenl=1) and endbalance=0 and ytddebit<>ytdcredit and beginbalance+Debit-Credit=0").Tables(0)
                If rs12.Rows.Count > 0 Then
                    Dim mytddebit, mytdcredit As Double
                    For j = 0 To rs12.Rows.Count - 1
                        mytddebit = VIsDBNulls(rs12.Rows(j).Item("YtdDebit"), 1)
                        mytdcredit = VIsDBNulls(rs12.Rows(j).Item("YtdCredit"), 1)
                        spid = VIsDBNulls(rs12.Rows(j).Item("AccountID"), 0)
                        scurrencyid = VIsDBNulls(rs12.Rows(j).Item("CurrencyID"), 0)
                        someyear = VIsDBNulls(rs12.Rows(j).Item("FYear"), 1)
                        someperiod = VIsDBNulls(rs12.Rows(j).Item("Period"), 1)
                        ' The smaller YTD side is raised to the larger, e.g. YtdDebit 300 and
                        ' YtdCredit 250 make YtdCredit 300.
                        If mytddebit > mytdcredit Then
                            ExecuteAccess("update balance set YtdCredit=" & mytddebit & " where FYear=" & someyear & " and period=" & someperiod & " and Base=0 and clsid='*' and DetailNumber='*' and AccountID='" & spid & "' and currencyid='" & scurrencyid & "'", False)
                        Else
                            ExecuteAccess("update balance set YtdDebit=" & mytdcredit & " where FYear=" & someyear & " and period=" & someperiod & " and Base=0 and clsid='*' and DetailNumber='*' and AccountID='" & spid & "' and currencyid='" & scurrencyid & "'", False)
                        End If
                    Next
                End If
                Dim xxrs1, xxrs3, xrs4, XXrs2 As DataTable
                ' Level-1 summary rows after period 1, whose movements are reset from
                ' child-account vouchers.
                xxrs1 = SelectRecord("select * from V_balance where  AccountID in(select numberid from account where levenl=1) and period>1 and base=0 and clsid='*' and detailnumber='*'").Tables(0)
                If xxrs1.Rows.Count > 0 Then
                    Dim kk As Integer
                    For kk = 0 To xxrs1.Rows.Count - 1
                        spid = VIsDBNulls(xxrs1.Rows(kk).Item("AccountID"), 0)
                        scurrencyid = VIsDBNulls(xxrs1.Rows(kk).Item("CurrencyID"), 0)
                        someyear = VIsDBNulls(xxrs1.Rows(kk).Item("FYear"), 1)
                        someperiod = VIsDBNulls(xxrs1.Rows(kk).Item("Period"), 1)
                        rs3 = SelectRecord("select sum(DebitTotal)as sDebitTotal,sum(CreditTotal)as sCreditTotal from v_Voucher where Fyear=" & someyear & " and period=" & someperiod & "   and currencyid='" & scurrencyid & "' and AccountID like '" & spid & "%' and AccountID<>'" & spid & "'").Tables(0)
                        If rs3.Rows.Count > 0 Then
                            Debits = VIsDBNulls(rs3.Rows(0).Item("sDebitTotal"), 1)
                            Credits = VIsDBNulls(rs3.Rows(0).Item("sCreditTotal"), 1)
                            ' Only when both child sums are nonzero are Debit and Credit replaced
                            ' and the year re-chained.
                            If Debits <> 0 And Credits <> 0 Then
                                ExecuteAccess("update balance set Debit=" & Debits & ",Credit=" & Credits & " where FYear=" & someyear & " and period=" & someperiod & " and Base=0 and clsid='*' and DetailNumber='*' and AccountID='" & spid & "' and currencyid='" & scurrencyid & "'", False)
                                ' Periods must run in rising order because each step reads the
                                ' EndBalance the previous step just wrote.
                                For k = 2 To 12
                                    ' BeginBalance1 is the prior period's EndBalance of the same
                                    ' key and year, and EndBalance1 reuses that alias, e.g. prior
                                    ' end 150, Debit 40, Credit 10 gives begin 150 and end 180.
                                    rs = SelectRecord("SELECT AccountID,ClsID,DetailNumber,CurrencyID,Base,FYear,Period,(Select top 1 EndBalance From Balance Where AccountID=a.AccountID And ClsID=a.ClsID And Base=a.Base And DetailNumber=a.DetailNumber And CurrencyID=a.CurrencyID And Period=a.Period-1 And FYear=a.FYear) AS BeginBalance1,BeginBalance1+Debit-Credit As EndBalance1 FROM Balance AS a Where  FYear=a.FYear And a.FYear=" & someyear & " and a.period=" & k & " and a.Base=0 and a.clsid='*' and a.DetailNumber='*' and a.AccountID='" & spid & "' and a.currencyid='" & scurrencyid & "'").Tables(0)
                                    If rs.Rows.Count > 0 Then
                                        Dim [iS] As Integer
                                        For [iS] = 0 To rs.Rows.Count - 1
                                            ExecuteAccess("Update Balance" & " set BeginBalance=" & VIsDBNulls(rs.Rows([iS]).Item("BeginBalance1"), 1) & _
                                            ",EndBalance=" & VIsDBNulls(rs.Rows([iS]).Item("EndBalance1"), 1) & " where " & _
                                            " AccountID='" & VIsDBNulls(rs.Rows([iS]).Item("AccountID"), 0) & "' and CurrencyID='" & VIsDBNulls(rs.Rows([iS]).Item("CurrencyID"), 0) & "' and Base=" & VIsDBNulls(rs.Rows([iS]).Item("Base"), 1) & "  and ClsID='" & VIsDBNulls(rs.Rows([iS]).Item("ClsID"), 0) & "' and DetailNumber='" & VIsDBNulls(rs.Rows([iS]).Item("DetailNumber"), 0) & "'" & _
                                            " and FYear=" & VIsDBNulls(rs.Rows([iS]).Item("FYear"), 1) & _
                                            " and Period=" & VIsDBNulls(rs.Rows([iS]).Item("Period"), 1) & "", True)
                                        Next
                                    End If
                                Next
                            End If
                        End If
                        ' Cumulative child-account totals of Acc_Year through this period, written
                        ' as year-to-date only when both sides are nonzero.
                        rs3 = SelectRecord("select sum(DebitTotal)as sDebitTotal,sum(CreditTotal)as sCreditTotal from v_Voucher where FYear in(select top 1 CInt(Acc_Year) from systemacc) And period<=" & someperiod & "   and currencyid='" & scurrencyid & "' and AccountID like '" & spid & "%' and AccountID<>'" & spid & "'").Tables(0)
                        If rs3.Rows.Count > 0 Then
                            Debits = VIsDBNulls(rs3.Rows(0).Item("sDebitTotal"), 1)
                            Credits = VIsDBNulls(rs3.Rows(0).Item("sCreditTotal"), 1)
                            If Debits <> 0 And Credits <> 0 Then
                                ExecuteAccess("update balance set YTDDebit=" & Debits & ",YTDCredit=" & Credits & " where FYear in(select top 1 CInt(Acc_Year) from systemacc) and period=" & someperiod & " and Base=0 and clsid='*' and DetailNumber='*' and AccountID='" & spid & "' and currencyid='" & scurrencyid & "'", False)
                            End If
                        End If
                    Next
                End If
                ' Run last, after all passes above have written Balance; an error in the passes
                ' before skips them.
                Call UpdategasoftBal2()
                Call UpdategasoftYtdBal()
            Catch ex As Exception
                WriteErrorLogs(ex.ToString)
            End Try
        Catch ex As Exception
            ' Catches what escapes the earlier steps, including the carry-forward and the v_Bal1
            ' rebuild.
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub
End Module
