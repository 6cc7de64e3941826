' Rewrites imported ledger data in place, using Access (Jet) SQL such as top 1, iif, Format and
' CLng. Statements are built as strings and run through SelectRecord and ExecuteAccess.
' UpdateeAbax6Tag seeds period-1 opening balances from the prior year's period 12, then calls
' UpdateBalance, which rolls periods 2 to 12 forward one month at a time; UpdateQtyBalance does
' the same for quantities. Other routines fill in currency and fiscal year, flag cash and bank
' accounts, set account groups and foreign amounts, and renumber duplicate voucher IDs. Text
' values are quoted with SqlLiteralText, and failures go to WriteErrorLogs and MsgShow with a
' numeric code.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32

Partial Module ModDTS
    ''' <summary>
    ''' Runs only when g_SoftTag is 15; for any other value it does nothing, and it does not call
    ''' UpdateBalance either.
    ''' </summary>
    Private Sub UpdateeAbax6Tag()
        Try
            '更新期初余额方式不同。
            If g_SoftTag = 15 Then
                ' For each period-1 row, the subqueries look up the same key in period 12 of
                ' FYear-1. The filter FYear=a.FYear compares the column with itself, so only
                ' Period=1 limits the rows.
                Dim dtPer1 As DataTable = SelectRecord("SELECT AccountID,ClsID,DetailNumber,CurrencyID,Base,FYear,Period,(Select top 1 EndBalance From Balance Where AccountID=a.AccountID And ClsID=a.ClsID And Base=a.Base And DetailNumber=a.DetailNumber And CurrencyID=a.CurrencyID And Period=12 And FYear=a.FYear-1) AS BeginBalance1,Debit, Credit, Debit+(Select top 1 YtdDebit From Balance Where AccountID=a.AccountID And ClsID=a.ClsID And Base=a.Base And DetailNumber=a.DetailNumber And CurrencyID=a.CurrencyID And Period=12 And FYear=a.FYear-1) AS YtdDebit1, Credit+(Select top 1 YtdCredit From Balance Where AccountID=a.AccountID And ClsID=a.ClsID And Base=a.Base And DetailNumber=a.DetailNumber And CurrencyID=a.CurrencyID And Period=12 And FYear=a.FYear-1) AS YtdCredit1,BeginBalance1+Debit-Credit As EndBalance1 FROM Balance AS a Where  FYear=a.FYear And a.Period=1").Tables(0)
                If Not (dtPer1 Is Nothing OrElse dtPer1.Rows.Count <= 0) Then
                    Dim val As Double
                    For i As Integer = 0 To dtPer1.Rows.Count - 1
                        val = CDbl(VIsDBNulls(dtPer1.Rows(i)("BeginBalance1"), 1))
                        ' Only a positive carried-in value is written. Zero or negative values
                        ' leave the row's balances as they were.
                        If val > 0 Then
                            ' Begin and End are both set to the prior-year closing figure;
                            ' period-1 Debit and Credit are not added here, and the Ytd columns
                            ' are untouched. Example: a prior-year period 12 EndBalance of 500
                            ' gives BeginBalance 500 and EndBalance 500.
                            ExecuteAccess("Update Balance set BeginBalance=" & val & ",EndBalance=" & val & " where " & _
                                   " AccountID='" & SqlLiteralText(VIsDBNulls(dtPer1.Rows(i)("AccountID"), 0)) & "' and CurrencyID='" & SqlLiteralText(VIsDBNulls(dtPer1.Rows(i)("CurrencyID"), 0)) & "' and Base=" & VIsDBNulls(dtPer1.Rows(i)("Base"), 1) & "  and ClsID='" & SqlLiteralText(VIsDBNulls(dtPer1.Rows(i)("ClsID"), 0)) & "' and DetailNumber='" & SqlLiteralText(VIsDBNulls(dtPer1.Rows(i)("DetailNumber"), 0)) & "'" & _
                                   " and FYear=" & VIsDBNulls(dtPer1.Rows(i)("FYear"), 1) & " and Period=" & VIsDBNulls(dtPer1.Rows(i)("Period"), 1) & "", True)
                        End If
                    Next
                End If
                ' Must run after the seeding, because period 2 reads period 1's EndBalance.
                ' Continuing the example, period 2 with Debit 100 and Credit 30 gets Begin 500 and
                ' End 570.
                UpdateBalance()
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "04010", "更新余额表失败。", "")
        End Try
    End Sub
    Private Sub UpdateBalance()
        Try
            ' Months go in ascending order because each month's query reads the previous month's
            ' row, which the prior pass has just rewritten. Period 1 itself is never recomputed
            ' here.
            For iMonth As Integer = 2 To 12
                Dim dtPer As DataTable
                If g_SoftTag = 15 Then
                    ' The subqueries match the same key in Period-1 of the same FYear. Example: a
                    ' previous EndBalance of 1000 and YtdDebit of 400, with this month's Debit 200
                    ' and Credit 50, gives Begin 1000, YtdDebit 600 and End 1150.
                    dtPer = SelectRecord("SELECT AccountID,ClsID,DetailNumber,CurrencyID,Base,FYear,Period,(Select top 1 EndBalance From Balance Where AccountID=a.AccountID And ClsID=a.ClsID And Base=a.Base And DetailNumber=a.DetailNumber And CurrencyID=a.CurrencyID And Period=a.Period-1 And FYear=a.FYear) AS BeginBalance1,Debit, Credit, Debit+(Select top 1 YtdDebit From Balance Where AccountID=a.AccountID And ClsID=a.ClsID And Base=a.Base And DetailNumber=a.DetailNumber And CurrencyID=a.CurrencyID And Period=a.Period-1 And FYear=a.FYear) AS YtdDebit1, Credit+(Select top 1 YtdCredit From Balance Where AccountID=a.AccountID And ClsID=a.ClsID And Base=a.Base And DetailNumber=a.DetailNumber And CurrencyID=a.CurrencyID And Period=a.Period-1 And FYear=a.FYear) AS YtdCredit1,BeginBalance1+Debit-Credit As EndBalance1 FROM Balance AS a Where  FYear=a.FYear And a.Period=" & iMonth & "").Tables(0)
                Else
                    ' Here the subqueries match Period-1 without a year condition, so when several
                    ' years are present, top 1 can take a row from any of them.
                    dtPer = SelectRecord("SELECT AccountID,ClsID,DetailNumber,CurrencyID,Base,FYear,Period,(Select top 1 EndBalance From Balance Where AccountID=a.AccountID And ClsID=a.ClsID And Base=a.Base And DetailNumber=a.DetailNumber And CurrencyID=a.CurrencyID And Period=a.Period-1) AS BeginBalance1,Debit, Credit, Debit+(Select top 1 YtdDebit From Balance Where AccountID=a.AccountID And ClsID=a.ClsID And Base=a.Base And DetailNumber=a.DetailNumber And CurrencyID=a.CurrencyID And Period=a.Period-1) AS YtdDebit1, Credit+(Select top 1 YtdCredit From Balance Where AccountID=a.AccountID And ClsID=a.ClsID And Base=a.Base And DetailNumber=a.DetailNumber And CurrencyID=a.CurrencyID And Period=a.Period-1) AS YtdCredit1,BeginBalance1+Debit-Credit As EndBalance1 FROM Balance AS a Where a.Period=" & iMonth & "").Tables(0)
                End If
                ' A missing table ends the whole routine, not just the current month.
                If dtPer Is Nothing Then Exit Sub
                For p As Integer = 0 To dtPer.Rows.Count - 1
                    ' The update is keyed on all seven columns. Base, FYear and Period go in as
                    ' bare numbers, and the text keys go in as quoted literals.
                    ExecuteAccess("Update Balance set BeginBalance=" & VIsDBNulls(dtPer.Rows(p)("BeginBalance1"), 1) & ",YtdDebit=" & VIsDBNulls(dtPer.Rows(p)("YtdDebit1"), 1) & _
                                 ",YtdCredit=" & VIsDBNulls(dtPer.Rows(p)("YtdCredit1"), 1) & ",EndBalance=" & VIsDBNulls(dtPer.Rows(p)("EndBalance1"), 1) & " where " & _
                                 " AccountID='" & SqlLiteralText(VIsDBNulls(dtPer.Rows(p)("AccountID"), 0)) & "' and CurrencyID='" & SqlLiteralText(VIsDBNulls(dtPer.Rows(p)("CurrencyID"), 0)) & "' and Base=" & VIsDBNulls(dtPer.Rows(p)("Base"), 1) & "  and ClsID='" & SqlLiteralText(VIsDBNulls(dtPer.Rows(p)("ClsID"), 0)) & "' and DetailNumber='" & SqlLiteralText(VIsDBNulls(dtPer.Rows(p)("DetailNumber"), 0)) & "'" & _
                                 " and FYear=" & VIsDBNulls(dtPer.Rows(p)("FYear"), 1) & " and Period=" & VIsDBNulls(dtPer.Rows(p)("Period"), 1) & "", True)
                Next
            Next
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "04010", "更新余额表失败。", "")
        End Try
    End Sub
    Private Sub UpdateQtyBalance()
        Try
            For iMonth As Integer = 2 To 12
                ' Same roll-forward as UpdateBalance, applied to QtyBal. It has no Base column and
                ' no year match in the subqueries. Example: previous EndQty 10 and YtdDebitQty 4,
                ' with DebitQty 3 and CreditQty 2, gives BeginQty 10, YtdDebitQty 7 and EndQty 11.
                Dim dtPer As DataTable = SelectRecord(" SELECT AccountID,ClsID,DetailNumber,CurrencyID,FYear,Period, (Select top 1 EndQty From QtyBal Where AccountID=a.AccountID And ClsID=a.ClsID And DetailNumber=a.DetailNumber And CurrencyID=a.CurrencyID And Period=a.Period-1) AS BeginQty1, DebitQty+(Select top 1 YtdDebitQty From QtyBal Where AccountID=a.AccountID And ClsID=a.ClsID and DetailNumber=a.DetailNumber And CurrencyID=a.CurrencyID And Period=a.Period-1) AS YtdDebitQty1,CreditQty+(Select top 1 YtdCreditQty From QtyBal Where AccountID=a.AccountID " & _
                " And ClsID=a.ClsID And DetailNumber=a.DetailNumber And CurrencyID=a.CurrencyID And Period=a.Period-1) AS YtdCreditQty1, BeginQty1+DebitQty-CreditQty As EndQty1 FROM QtyBal AS a Where a.Period=" & iMonth & "").Tables(0)
                If dtPer Is Nothing Then Exit Sub
                For p As Integer = 0 To dtPer.Rows.Count - 1
                    ExecuteAccess("Update QtyBal set BeginQty=" & VIsDBNulls(dtPer.Rows(p)("BeginQty1"), 1) & ",YtdDebitQty=" & VIsDBNulls(dtPer.Rows(p)("YtdDebitQty1"), 1) & _
                                  ",YtdCreditQty=" & VIsDBNulls(dtPer.Rows(p)("YtdCreditQty1"), 1) & ",EndQty=" & VIsDBNulls(dtPer.Rows(p)("EndQty1"), 1) & " where " & _
                                  " AccountID='" & SqlLiteralText(VIsDBNulls(dtPer.Rows(p)("AccountID"), 0)) & "' and CurrencyID='" & SqlLiteralText(VIsDBNulls(dtPer.Rows(p)("CurrencyID"), 0)) & "' and ClsID='" & SqlLiteralText(VIsDBNulls(dtPer.Rows(p)("ClsID"), 0)) & "' and DetailNumber='" & SqlLiteralText(VIsDBNulls(dtPer.Rows(p)("DetailNumber"), 0)) & "'" & _
                                  " and FYear=" & VIsDBNulls(dtPer.Rows(p)("FYear"), 1) & " and Period=" & VIsDBNulls(dtPer.Rows(p)("Period"), 1) & "", True)
                Next
            Next
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "04011", "更新数量余额表失败。", "")
        End Try
    End Sub
    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' SQL literal. For example, AB'C
    ''' becomes AB''C.
    ''' </summary>
    Private Function SqlLiteralText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function
    ''' <summary>
    ''' Returns the CurrencyID of the first glcy row with isBWB=0, or an empty string when there is
    ''' no such row or the query fails.
    ''' </summary>
    Private Function getnotBWBCy() As String
        Try
            Dim strVchDate As String = String.Empty
            Dim dt As DataTable = SelectRecord("select * from glcy where isBWB=0").Tables(0)
            If dt Is Nothing Then Return ""
            If dt.Rows.Count = 0 Then Return ""
            strVchDate = VIsDBNulls(dt.Rows(0)("CurrencyID"), 0)
            Return strVchDate
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return ""
        End Try
    End Function
    Private Sub UpdateCashBank()
        ' Matching is by prefix, so a code such as 1012 also matches '101%'. Both the cash and
        ' bank statements set Journal.
        ExecuteAccess("update Account set Journal='True',IsCash='True' where NumberID like '1001%' OR NumberID like '101%' ", True)
        ExecuteAccess("update Account set Journal='True',IsBank='True' where NumberID like '1002%' OR NumberID like '102%'", True)
    End Sub
    Private Sub UpdateAccountGroup()
        ' The first character of NumberID picks group x01 for digits 1 to 7; accounts starting
        ' with any other character keep their GroupID.
        ExecuteAccess("update Account set GroupID='101' where left(NumberID,1)=1", True)
        ExecuteAccess("update Account set GroupID='201' where left(NumberID,1)=2", True)
        ExecuteAccess("update Account set GroupID='301' where left(NumberID,1)=3", True)
        ExecuteAccess("update Account set GroupID='401' where left(NumberID,1)=4", True)
        ExecuteAccess("update Account set GroupID='501' where left(NumberID,1)=5", True)
        ExecuteAccess("update Account set GroupID='601' where left(NumberID,1)=6", True)
        ExecuteAccess("update Account set GroupID='701' where left(NumberID,1)=7", True)
    End Sub
    '更新凭证金额。
    Private Sub UpdateAmountFor()
        ' Only entries in the system currency (glCy) get Amountfor set to the sum of both sides;
        ' entries in other currencies are left alone.
        Dim strCy As String = glGetSysParam(SysParam.glCy)
        ExecuteAccess("update VoucherEntry set Amountfor=CreditTotal+DebitTotal where  CurrencyID='" & SqlLiteralText(strCy) & "'", True)
        ExecuteAccess("update cn_xj_yhrjz set Amountfor=CreditTotal+DebitTotal where  CurrencyID='" & SqlLiteralText(strCy) & "'", True)
    End Sub
    Private Sub UpdateCy()
        Try
            Dim strCy As String = glGetSysParam(SysParam.glCy)
            ' A Null CurrencyID turns into '' through iif, so such rows take the system currency.
            ' Rows that already hold a currency are not changed.
            ExecuteAccess("update QtyBal set CurrencyID='" & SqlLiteralText(strCy) & "' where iif(CurrencyID,CurrencyID,'')=''", True)
            ExecuteAccess("update Balance set CurrencyID='" & SqlLiteralText(strCy) & "' where iif(CurrencyID,CurrencyID,'')=''", True)
            ExecuteAccess("update VoucherEntry set CurrencyID='" & SqlLiteralText(strCy) & "' where iif(CurrencyID,CurrencyID,'')=''", True)
            ExecuteAccess("update cn_Balance set CurrencyID='" & SqlLiteralText(strCy) & "' where iif(CurrencyID,CurrencyID,'')=''", True)
            ExecuteAccess("update cn_xj_yhrjz set CurrencyID='" & SqlLiteralText(strCy) & "' where iif(CurrencyID,CurrencyID,'')=''", True)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "04003", "更新币别失败！", "")
        End Try
    End Sub
    Private Sub UpdateBalanceFYear()
        Try
            ' The year comes from the system parameter first, otherwise from the first row of the
            ' cached voucher-date table, which is loaded only if it is still Nothing. If neither
            ' yields a year, the SQL text ends after "Fyear=", and the resulting error goes to the
            ' catch block.
            Dim strFyear As String = glGetSysParam(SysParam.glYear)
            If strFyear = "" Then
                If dtVchDate Is Nothing Then dtVchDate = getdtVchDate()
                If dtVchDate.Rows.Count > 0 Then
                    strFyear = VIsDBNulls(dtVchDate.Rows(0)("Fyear"), 1)
                End If
            End If
            ' Every row of Balance and QtyBal gets the same year. This feeds the FYear matching
            ' used by the balance roll-forward queries.
            ExecuteAccess("update Balance set Fyear=" & strFyear, True)
            ExecuteAccess("update QtyBal set Fyear=" & strFyear, True)
            ' cn_Balance takes its year from a separate cached table and is changed only when that
            ' table has rows.
            If dtcn_date Is Nothing Then dtcn_date = getdtcn_Date()
            If dtcn_date.Rows.Count > 0 Then
                strFyear = VIsDBNulls(dtcn_date.Rows(0)("FYear"), 1)
                ExecuteAccess("update cn_Balance set Fyear=" & strFyear, True)
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "04004", "更新年度失败！", "")
        End Try
    End Sub
    ''' <summary>
    ''' Each voucherid that occurs more than once is renumbered, including its first occurrence.
    ''' Because the maximum is re-read for every row, each row gets a distinct ID. Example: ID 7
    ''' appears twice and the maximum is 20, so the rows become 21 and then 22.
    ''' </summary>
    Private Sub UpdateVoucherID()
        Dim strVchDate As String
        Try
            Dim dtVchCount As DataTable = SelectRecord("select count(voucherid)as vchcount,voucherid from voucher group by voucherid").Tables(0)
            If Not (dtVchCount Is Nothing OrElse dtVchCount.Rows.Count = 0) Then
                For i As Integer = 0 To dtVchCount.Rows.Count - 1
                    If VIsDBNulls(dtVchCount.Rows(i)("vchcount"), 0) > 1 Then
                        Dim lngVchID As Integer = VIsDBNulls(dtVchCount.Rows(i)("voucherid"), 0)
                        Dim dttmpDate As DataTable = SelectRecord("select * from voucher where voucherid='" & lngVchID & "'").Tables(0)
                        ' An empty result here ends the whole routine, so later duplicate IDs are
                        ' not processed.
                        If dttmpDate Is Nothing Then Exit Sub
                        If dttmpDate.Rows.Count = 0 Then Exit Sub
                        For j As Integer = 0 To dttmpDate.Rows.Count - 1
                            Dim dt As DataTable = SelectRecord("select max(CLng(voucherid))as maxvchid from voucher ").Tables(0)
                            If dt Is Nothing Then Exit Sub
                            Dim lngMaxVchid As Integer = VIsDBNulls(dt.Rows(0)("maxvchid"), 0)
                            Dim groupnumber As Integer
                            Dim groupname As String
                            ' The VB pattern yyyy-MM-dd and the Access pattern 'YYYY-mm-dd' both
                            ' produce year-month-day text, so the string comparison in the SQL
                            ' lines up.
                            strVchDate = VB.Format(CDate(dttmpDate.Rows(j)("dtdate")), "yyyy-MM-dd")
                            groupname = VB.Trim(VIsDBNulls(dttmpDate.Rows(j)("groupname"), 0))
                            groupnumber = dttmpDate.Rows(j)("groupnumber")
                            Dim strCmbUpdate As String
                            ' When g_SoftTag is 13, entry rows are matched on the group name
                            ' passed through GetAcctGroupID, while the voucher header below is
                            ' matched on the raw group name.
                            If g_SoftTag = 13 Then
                                strCmbUpdate = "update voucherentry set voucherid='" & lngMaxVchid + 1 & "' where voucherid='" & lngVchID & "' and format(dtdate,'YYYY-mm-dd')='" & strVchDate & "' and groupname='" & SqlLiteralText(GetAcctGroupID(groupname)) & "' and groupnumber=" & groupnumber
                            Else
                                strCmbUpdate = "update voucherentry set voucherid='" & lngMaxVchid + 1 & "' where voucherid='" & lngVchID & "' and format(dtdate,'YYYY-mm-dd')='" & strVchDate & "' and groupname='" & SqlLiteralText(groupname) & "' and groupnumber=" & groupnumber
                            End If
                            ' Entries are moved before the header, and both statements still
                            ' select by the old ID plus date, group name and group number.
                            ExecuteAccess(strCmbUpdate, True)
                            ExecuteAccess("update voucher set voucherid='" & lngMaxVchid + 1 & "' where voucherid='" & lngVchID & "' and format(dtdate,'YYYY-mm-dd')='" & strVchDate & "' and groupname='" & SqlLiteralText(groupname) & "' and groupnumber=" & groupnumber, True)
                        Next
                    End If
                Next
            End If
            dtVchCount = Nothing

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "04009", "更新凭证ID失败。", "")
        End Try
    End Sub
End Module
