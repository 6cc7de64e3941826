' Rebuilds rows of the Balance table from voucher totals, prior-period balances and the previous
' year's closing balances, entirely through SQL strings run by ModDTSCall.SelectRecord and
' ExecuteAccess. Each routine reads grouped or derived figures from views or from Balance itself.
' It then matches them to Balance rows keyed by account, detail number, currency, base, year and
' period, and either inserts the missing rows or updates the existing ones. The database is the
' only shared state, so the order in which rows and periods are written decides what later queries
' read. Exceptions are caught and logged rather than passed to callers.
Option Strict Off
Option Explicit On

Imports UnPrint.GLApp
Imports System.Math
Partial Module ModDTS

    ''' <summary>
    ''' Doubles each single quote so a text value can sit inside a single-quoted SQL literal;
    ''' Convert.ToString turns Nothing into an empty string, so the Replace call does not fail on
    ''' null input.
    ''' </summary>
    Private Function EscapeSqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Recomputes opening, year-to-date and closing figures for periods 2 to 12 from the previous
    ''' period's stored row. For example, a prior EndBalance of 100, YtdDebit of 50 and YtdCredit of
    ''' 5, with Debit 30 and Credit 10, gives BeginBalance 100, YtdDebit 80, YtdCredit 15 and
    ''' EndBalance 120. Years matching the first Acct_FDate year in SystemAcc are excluded.
    ''' </summary>
    Private Sub UpdategasoftBal2()
        Dim rs As DataTable
        Dim i As Integer
        Dim j As Integer
        Try
            ' Ascending order matters because each pass reads the period i-1 rows written by the
            ' pass before, so year-to-date totals chain forward from period 1.
            For i = 2 To 12
                rs = ModDTSCall.SelectRecord("SELECT AccountID,ClsID,DetailNumber,CurrencyID,Base,FYear,Period," _
                & "(Select top 1 EndBalance From Balance Where AccountID=a.AccountID And ClsID=a.ClsID And " _
                & "Base=a.Base And DetailNumber=a.DetailNumber And CurrencyID=a.CurrencyID And Period=a.Period-1 And " _
                & "FYear=a.FYear) AS BeginBalance1,Debit, Credit, Debit+(Select top 1 YtdDebit From Balance Where " _
                & "AccountID=a.AccountID And ClsID=a.ClsID And Base=a.Base And DetailNumber=a.DetailNumber And CurrencyID" _
                & "=a.CurrencyID And Period=a.Period-1 And FYear=a.FYear) AS YtdDebit1, Credit+(Select top 1 YtdCredit " _
                & "From Balance Where AccountID=a.AccountID And ClsID=a.ClsID And Base=a.Base And DetailNumber=a." _
                & "DetailNumber And CurrencyID=a.CurrencyID And Period=a.Period-1 And FYear=a.FYear) AS YtdCredit1,BeginBalance1" _
                & "+Debit-Credit As EndBalance1 FROM Balance AS a Where  FYear=a.FYear AND FYear not in(select top 1 year(Acct_FDate) " _
                & "from SystemAcc) And a.Period=" & i).Tables(0)
                ' An empty or missing result ends the whole routine, so no later periods are
                ' recalculated either.
                If rs Is Nothing Then Exit Sub
                If rs.Rows.Count = 0 Then Exit Sub
                For j = 0 To rs.Rows.Count - 1
                    ' Numeric columns are passed with flag 1 and left unquoted, while text key
                    ' columns use flag 0 and are escaped, so the update targets exactly the one
                    ' row with the full key of the selected row.
                    Call ExecuteAccess("Update Balance set BeginBalance=" & VIsDBNulls(rs.Rows(j).Item("BeginBalance1"), 1) & "," _
                    & "YtdDebit=" & VIsDBNulls(rs.Rows(j).Item("YtdDebit1"), 1) & "," _
                    & "YtdCredit=" & VIsDBNulls(rs.Rows(j).Item("YtdCredit1"), 1) & "," _
                    & "EndBalance=" & VIsDBNulls(rs.Rows(j).Item("EndBalance1"), 1) & " where " _
                     & " AccountID='" & EscapeSqlText(VIsDBNulls(rs.Rows(j).Item("AccountID"), 0)) & "' " _
                    & "and CurrencyID='" & EscapeSqlText(VIsDBNulls(rs.Rows(j).Item("CurrencyID"), 0)) & "' " _
                    & "and Base=" & VIsDBNulls(rs.Rows(j).Item("Base"), 1) & "  " _
                    & "and ClsID='" & EscapeSqlText(VIsDBNulls(rs.Rows(j).Item("ClsID"), 0)) & "' " _
                    & "and DetailNumber='" & EscapeSqlText(VIsDBNulls(rs.Rows(j).Item("DetailNumber"), 0)) & "'" _
                    & " and FYear=" & VIsDBNulls(rs.Rows(j).Item("FYear"), 1) & " and Period=" & VIsDBNulls(rs.Rows(j).Item("Period"), 1) & "", False)
                Next
            Next
        Catch ex As System.Exception
            ' Any failure is logged and the remaining rows and periods are abandoned.
            WriteErrorLogs(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' For every voucher period of the current accounting year, makes sure each level-2-or-deeper
    ''' balance that closed period 12 of the prior year has a row. Missing rows are inserted with
    ''' that closing balance as both the opening and closing figure and zero movement.
    ''' </summary>
    Private Sub UpdategasoftYtdBal()
        Dim accountid As String, currencyid As String, DetailNumber As String
        Dim endbal As Double
        Dim Fyear As Integer, period As Integer
        Dim DsBal As DataSet, rsBal As DataTable, rsDate As DataTable
        Dim rs As DataSet, rsYtdBal As DataTable
        Try
            rs = ModDTSCall.SelectRecord("SELECT  * from v_Vchdate where fyear in(select top 1 cint(acc_year) from systemacc)")
            ' Uses the year before Acc_Year and only period 12, so rsBal holds the prior year's
            ' closing balances.
            DsBal = ModDTSCall.SelectRecord("SELECT * from V_balance where FYear in(Select top 1 CINT(Acc_Year)-1 from SystemAcc) And Period=12 And Levenl>=2")
            rsDate = rs.Tables(0)
            rsBal = DsBal.Tables(0)
            Dim i As Integer, j As Integer
            For i = 0 To rsDate.Rows.Count - 1
                Fyear = VIsDBNulls(rsDate.Rows(i).Item("FYear"), 1)
                period = VIsDBNulls(rsDate.Rows(i).Item("Period"), 1)
                For j = 0 To rsBal.Rows.Count - 1
                    accountid = VIsDBNulls(rsBal.Rows(j).Item("AccountID"), 0)
                    currencyid = VIsDBNulls(rsBal.Rows(j).Item("CurrencyID"), 0)
                    DetailNumber = VIsDBNulls(rsBal.Rows(j).Item("DetailNumber"), 0)
                    rsYtdBal = ModDTSCall.SelectRecord("select top 1 * from V_balance where Levenl>=2 And fyear=" & Fyear & " and period=" & period _
                    & " and DetailNumber='" & EscapeSqlText(DetailNumber) & "' and AccountID='" & EscapeSqlText(accountid) & "' and currencyid='" & EscapeSqlText(currencyid) & "'").Tables(0)
                    ' Inserts only when no row exists for this account, detail number and currency
                    ' in the target year and period, so repeated runs do not add duplicates.
                    If rsYtdBal.Rows.Count = 0 Then
                        endbal = VIsDBNulls(rsBal.Rows(j).Item("EndBalance"), 1)
                        ' The insert lists values by position, so their order must match the
                        ' Balance column order. The second value is the first character of the
                        ' detail number, for example "A" for "A01", and Base is always 0.
                        If Not ModDTSCall.ExecuteAccess("insert into balance values('" & EscapeSqlText(accountid) & "','" _
                        & EscapeSqlText(Left(DetailNumber, 1)) & "','" & EscapeSqlText(DetailNumber) & "','" & EscapeSqlText(currencyid) & _
                         "',0," & Fyear & "," & period & "," & endbal & ",0,0,0,0," & endbal & ")", 1) Then
                            ' A failed insert only leaves the inner loop; the next voucher period
                            ' is still processed.
                            Exit For
                        End If
                    End If
                Next
            Next
        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Creates missing Balance rows for voucher activity after period 1 and then fills in their
    ''' opening balance. For example, grouped sums of 500 debit and 200 credit insert a row ending
    ''' at 300. If the nearest earlier period in the same year closed at 1000, the update then sets
    ''' BeginBalance 1000 and EndBalance 1300.
    ''' </summary>
    Private Sub InsertDetailFoundercy()
        Dim rs As DataTable, rsBal As DataTable, rsBase As DataTable
        Dim accountid As String, currencyid As String, DetailNumber As String
        Dim DebitTotal As Double, CreditTotal As Double
        Dim endbal As Double
        Dim Fyear As Integer, period As Integer, i As Integer
        Try
            ' Sums voucher debit and credit totals per account, year, period, detail number and
            ' currency, skipping rows with an empty detail number and period 1.
            rs = ModDTSCall.SelectRecord("SELECT sum(DebitTotal)as sDebitTotal,sum(CreditTotal)as sCreditTotal,Currencyid,DetailNumber,AccountID,Fyear,Period" _
            & " from v_voucher where detailnumber<>'' and period>1  " _
            & " group by AccountID,Fyear,Period,DetailNumber,Currencyid").Tables(0)
            If rs Is Nothing Then Exit Sub
            If rs.Rows.Count > 0 Then
                For i = 0 To rs.Rows.Count - 1
                    accountid = VIsDBNulls(rs.Rows(i).Item("AccountID"), 0)
                    currencyid = VIsDBNulls(rs.Rows(i).Item("CurrencyID"), 0)
                    Fyear = VIsDBNulls(rs.Rows(i).Item("Fyear"), 1)
                    period = VIsDBNulls(rs.Rows(i).Item("period"), 1)
                    DetailNumber = VIsDBNulls(rs.Rows(i).Item("DetailNumber"), 0)
                    rsBal = ModDTSCall.SelectRecord("select top 1 * from V_balance where fyear=" & Fyear & " and period=" & period _
                     & " and DetailNumber='" & EscapeSqlText(DetailNumber) & "' and AccountID='" & EscapeSqlText(accountid) & "' and currencyid='" & EscapeSqlText(currencyid) & "'").Tables(0)
                    ' A missing lookup result ends the whole routine, not just this group.
                    If rsBal Is Nothing Then Exit Sub
                    If rsBal.Rows.Count = 0 Then
                        DebitTotal = VIsDBNulls(rs.Rows(i).Item("sDebitTotal"), 1)
                        CreditTotal = VIsDBNulls(rs.Rows(i).Item("sCreditTotal"), 1)
                        ' A group whose currency is already Utility.idsDummy is not inserted here,
                        ' because the block below inserts the idsDummy row and would otherwise add
                        ' it twice.
                        If currencyid <> Utility.idsDummy Then
                            If Not ExecuteAccess("insert into balance values('" & EscapeSqlText(accountid) & "','" & EscapeSqlText(Left(DetailNumber, 1)) & "','" _
                                & EscapeSqlText(DetailNumber) & "','" & EscapeSqlText(currencyid) & "',0," & Fyear & "," & period & ",0," _
                                & DebitTotal & "," & CreditTotal & "," & DebitTotal & "," & CreditTotal & "," & DebitTotal - CreditTotal & ")", 1) Then Exit For
                        End If
                        ' Adds an idsDummy-currency row with the same totals when none exists yet
                        ' for this account, detail number, year and period.
                        rsBase = ModDTSCall.SelectRecord("select top 1 * from V_balance where fyear=" & Fyear & " and period=" & period _
                         & " and DetailNumber='" & EscapeSqlText(DetailNumber) & "' and AccountID='" & EscapeSqlText(accountid) & "' and currencyid='" & EscapeSqlText(Utility.idsDummy) & "'").Tables(0)
                        If rsBase.Rows.Count = 0 Then
                            If Not ExecuteAccess("insert into balance values('" & EscapeSqlText(accountid) & "','" & EscapeSqlText(Left(DetailNumber, 1)) & "','" _
                                & EscapeSqlText(DetailNumber) & "','" & Utility.idsDummy & "',0," & Fyear & "," & period & ",0," _
                                & DebitTotal & "," & CreditTotal & "," & DebitTotal & "," & CreditTotal & "," & DebitTotal - CreditTotal & ")", 1) Then Exit For
                        End If
                        ' Sorting by period descending puts the nearest earlier period of the same
                        ' year and base 0 in row 0.
                        rsBase = ModDTSCall.SelectRecord("select * from v_balance where FYear=" & Fyear & " and period<" & period & " and DetailNumber='" & EscapeSqlText(DetailNumber) _
                        & "' and AccountID='" & EscapeSqlText(accountid) & "' and currencyid='" & EscapeSqlText(currencyid) _
                        & "' and base=0 order by period desc").Tables(0)
                        If rsBase Is Nothing Then Exit For
                        If rsBase.Rows.Count > 0 Then
                            endbal = VIsDBNulls(rsBase.Rows(0).Item("EndBalance"), 1)
                            ' Only BeginBalance and EndBalance change; the year-to-date columns
                            ' keep the period totals from the insert.
                            ModDTSCall.ExecuteAccess("update balance set BeginBalance=" & endbal & ",EndBalance=" & endbal & "+Debit-Credit where FYear=" _
                            & Fyear & " and period=" & period & " and DetailNumber='" & EscapeSqlText(DetailNumber) _
                            & "' and AccountID='" & EscapeSqlText(accountid) & "' and currencyid='" _
                            & EscapeSqlText(currencyid) & "' and base=0", 1)
                        End If
                    End If
                Next
            End If
        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)

        End Try

    End Sub
    ''' <summary>
    ''' Negates opening balances for accounts with dc '-1', then writes period debits and credits
    ''' into base-0 rows in two passes, from V_sDeCrBal and from grouped v_Bal1. It finishes by
    ''' carrying opening balances to closing balances on rows with no movement.
    ''' </summary>
    Private Sub UpDateFoundercyBalance()
        Dim rs As DataTable, rshy As DataTable
        Dim accountid As String, currencyid As String, DetailNumber As String
        Dim sDebitTotal As Double, sCreditTotal As Double
        Dim Fyear As Integer, period As Integer, i As Integer
        Dim begbal As Double
        Dim endbal As Double
        Dim strsql As String
        Try
            strsql = String.Empty
            ' Runs on every call, so calling this routine twice flips those opening balances back.
            ExecuteAccess("update balance set BeginBalance=-BeginBalance where AccountID in(select numberid from account where dc='-1')", 1)
            strsql = "select * from V_sDeCrBal"
            rs = ModDTSCall.SelectRecord(strsql).Tables(0)
            If rs Is Nothing Then Exit Sub
            If rs.Rows.Count = 0 Then Exit Sub
            For i = 0 To rs.Rows.Count - 1
                begbal = VIsDBNulls(rs.Rows(i).Item("Beginbalance"), 1)
                ' Text keys are escaped once here, so they can be placed straight into the SQL
                ' built below.
                accountid = EscapeSqlText(VIsDBNulls(rs.Rows(i).Item("AccountID"), 0))
                currencyid = EscapeSqlText(VIsDBNulls(rs.Rows(i).Item("CurrencyID"), 0))
                DetailNumber = EscapeSqlText(VIsDBNulls(rs.Rows(i).Item("DetailNumber"), 0))
                sDebitTotal = VIsDBNulls(rs.Rows(i).Item("sDebittotal"), 1)
                sCreditTotal = VIsDBNulls(rs.Rows(i).Item("sCredittotal"), 1)
                Fyear = VIsDBNulls(rs.Rows(i).Item("Fyear"), 1)
                period = VIsDBNulls(rs.Rows(i).Item("period"), 1)
                ' For example, an opening balance of 100, debits of 40 and credits of 15 give 125.
                endbal = begbal + sDebitTotal - sCreditTotal
                ' Rows are skipped only when the opening balance, debit and credit are all zero.
                If begbal = 0 And sDebitTotal = 0 And sCreditTotal = 0 Then Continue For
                ' In period 1 the year-to-date totals equal the period totals, so that row also
                ' gets YtdDebit, YtdCredit and EndBalance; later periods receive only Debit and
                ' Credit.
                If period = 1 Then
                    ModDTSCall.ExecuteAccess("Update Balance set Debit=" & sDebitTotal & ",Credit=" & sCreditTotal _
                    & ",YtdDebit=" & sDebitTotal & ",YtdCredit=" & sCreditTotal _
                    & ",EndBalance=" & endbal & " where  AccountID='" & accountid & "' and CurrencyID='" _
                    & currencyid & "' and Base=0 " _
                    & " and DetailNumber='" & DetailNumber & "' and FYear=" & Fyear & " and Period=1", 1)

                Else
                    ModDTSCall.ExecuteAccess("Update Balance set Debit=" & sDebitTotal & ",Credit=" & sCreditTotal _
                    & " where AccountID='" & accountid & "' and CurrencyID='" _
                    & currencyid & "' and Base=0 " _
                    & " and DetailNumber='" & DetailNumber & "' and FYear=" & Fyear & " and Period=" & period & "", 1)
                End If
            Next
            ' Grouping v_Bal1 merges several source rows with the same key into one set of sums
            ' before updating.
            strsql = "SELECT acct,fyear,period,currencyid,detailnumber,sum(sbegbal)as BegBal,sum(sdebit)as Debits,sum(scredit)as Credits FROM v_Bal1 group by acct,fyear,period,currencyid,detailnumber"
            rs = ModDTSCall.SelectRecord(strsql).Tables(0)
            If rs Is Nothing Then Exit Sub
            If rs.Rows.Count = 0 Then Exit Sub
            For i = 0 To rs.Rows.Count - 1
                begbal = VIsDBNulls(rs.Rows(i).Item("BegBal"), 1)
                accountid = EscapeSqlText(VIsDBNulls(rs.Rows(i).Item("acct"), 0))
                currencyid = EscapeSqlText(VIsDBNulls(rs.Rows(i).Item("CurrencyID"), 0))
                DetailNumber = EscapeSqlText(VIsDBNulls(rs.Rows(i).Item("DetailNumber"), 0))
                sDebitTotal = VIsDBNulls(rs.Rows(i).Item("Debits"), 1)
                sCreditTotal = VIsDBNulls(rs.Rows(i).Item("Credits"), 1)
                Fyear = VIsDBNulls(rs.Rows(i).Item("Fyear"), 1)
                period = VIsDBNulls(rs.Rows(i).Item("period"), 1)
                endbal = begbal + sDebitTotal - sCreditTotal
                If begbal = 0 And sDebitTotal = 0 And sCreditTotal = 0 Then Continue For
                ' Unlike the first pass, this pass also writes BeginBalance for period 1. Where
                ' keys overlap, it overwrites the first pass's values.
                If period = 1 Then
                    ModDTSCall.ExecuteAccess("Update Balance set Beginbalance=" & begbal & ",Debit=" & sDebitTotal & ",Credit=" & sCreditTotal _
                    & ",YtdDebit=" & sDebitTotal & ",YtdCredit=" & sCreditTotal _
                    & ",EndBalance=" & endbal & " where  AccountID='" & accountid & "' and CurrencyID='" _
                    & currencyid & "' and Base=0 " _
                    & " and DetailNumber='" & DetailNumber & "' and FYear=" & Fyear & " and Period=1", 1)
                Else
                    ModDTSCall.ExecuteAccess("Update Balance set Debit=" & sDebitTotal & ",Credit=" & sCreditTotal _
                    & " where AccountID='" & accountid & "' and CurrencyID='" _
                    & currencyid & "' and Base=0 " _
                    & " and DetailNumber='" & DetailNumber & "' and FYear=" & Fyear & " and Period=" & period & "", 1)
                End If
            Next
            ' Rows with no debit, credit or year-to-date movement but a nonzero opening balance
            ' close at that balance; for example, an opening balance of 250 gives EndBalance 250.
            ModDTSCall.ExecuteAccess("update balance set endbalance=beginbalance where credit+debit+ytddebit+ytdcredit=0 and beginbalance<>0", 1)
        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)
            ' Unlike the other routines, this one also shows the error to the user with code
            ' "04026" after logging it.
            MsgShow(ex, "04026", "更新方正春元余额表失败。", "")
        End Try

    End Sub
End Module
