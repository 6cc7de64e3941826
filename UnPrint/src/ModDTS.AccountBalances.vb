' Fills the Balance table. One routine gives every account in SubAcct a carried-forward row for
' each of the twelve periods of the year held in the first SystemAcc row. Period 1 comes from the
' previous year's period 12, and each later period comes from the one before it. The other routine
' adds missing parent-account rows for levels 1 to 6 by summing leaf-account balances under each
' parent code with matching currency, base, class, detail number, year and period. Both build SQL
' text for ModDTSCall, change data only by inserting, and pass exceptions to
' PubModel.WriteErrorLogs.
Partial Module ModDTS
    ''' <summary>
    ''' Inserts rows only for accounts that have no Balance row at all for the target year and
    ''' period, in any currency. Rerunning therefore adds nothing for periods already filled, and an
    ''' account with any row in a period gets no more rows there. Each new row has BeginBalance and
    ''' EndBalance equal to the source row's EndBalance, or 0 when there is no source row, with
    ''' Debit and Credit set to zero.
    ''' </summary>
    Private Sub iAllAcctToBalance()
        Dim strSQL As String
        Try
            '先插入科目的当期
            strSQL = "INSERT INTO Balance ( AccountID, ClsID, DetailNumber, CurrencyID, Base, FYear, Period, BeginBalance, Debit, Credit, YtdDebit, YtdCredit, EndBalance )" & _
                     " SELECT AccountID1, ClsID1, DetailNumber1, CurrencyID1, Base1, FYear1, Period1, BeginBalance1, Debit1, Credit1, YtdDebit1, yc, EndBalance1 FROM " & _
                     "(SELECT s.AccountID As AccountID1, IIf(IsNull(ClsID),'*',ClsID) As ClsID1, IIf(IsNull(DetailNumber),'*',DetailNumber) As DetailNumber1, '*' As CurrencyID1,0 As Base1,(Select Top 1 Acc_Year From SystemAcc) As FYear1,'1' As Period1,IIf(IsNull(EndBalance),0.00,EndBalance) As BeginBalance1,0.00 As Debit1,0.00 As Credit1,0.00 As YtdDebit1,0.00 As yc,IIf(IsNull(EndBalance),0.00,EndBalance)As EndBalance1 FROM [SELECT SubAcct.AccountID FROM SubAcct LEFT JOIN " & _
                     "(Select * From Balance Where Period=1 And FYear=(Select Top 1 Acc_Year From SystemAcc)) Balance ON SubAcct.AccountID = Balance.AccountID WHERE Balance.AccountID Is Null]. AS s LEFT JOIN " & _
                     "(Select * From Balance Where Period=12 And FYear=(Select Top 1 Acc_Year From SystemAcc)-1 And CurrencyID='*') AS b ON s.AccountID = b.AccountID " & _
                     "Union All " & _
                     "SELECT s.AccountID As AccountID1, IIf(IsNull(ClsID),'*',ClsID) As ClsID1, IIf(IsNull(b.DetailNumber),'*',b.DetailNumber) As DetailNumber1, a.CurrencyID As CurrencyID1,0 As Base1,(Select Top 1 Acc_Year From SystemAcc) As FYear1,'1' As Period1,IIf(IsNull(EndBalance),0.00,EndBalance) As BeginBalance1,0.00 As Debit1,0.00 As Credit1,0.00 As YtdDebit1,0.00 As yc,IIf(IsNull(EndBalance),0.00,EndBalance)As EndBalance1 FROM " & _
                     "((SELECT SubAcct.AccountID FROM SubAcct LEFT JOIN " & _
                     "(Select * From Balance Where Period=1 And FYear=(Select Top 1 Acc_Year From SystemAcc)) Balance ON SubAcct.AccountID = Balance.AccountID WHERE Balance.AccountID Is Null ) AS s LEFT JOIN " & _
                     "(Select * From Balance Where Period=12 And FYear=(Select Top 1 Acc_Year From SystemAcc)-1 And Base=0 And CurrencyID<>'*') AS b ON s.AccountID = b.AccountID) Left Join Account a On a.NumberID=s.AccountID " & _
                     "Union All " & _
                     "SELECT s.AccountID As AccountID1, IIf(IsNull(ClsID),'*',ClsID) As ClsID1, IIf(IsNull(b.DetailNumber),'*',b.DetailNumber) As DetailNumber1, a.CurrencyID As CurrencyID1,-1 As Base1,(Select Top 1 Acc_Year From SystemAcc) As FYear1,'1' As Period1,IIf(IsNull(EndBalance),0.00,EndBalance) As BeginBalance1,0.00 As Debit1,0.00 As Credit1,0.00 As YtdDebit1,0.00 As yc,IIf(IsNull(EndBalance),0.00,EndBalance)As EndBalance1 FROM (SELECT c.AccountID,a.CurrencyID FROM ((SubAcct c LEFT JOIN (Select * From Balance Where Period=1 And FYear=(Select Top 1 Acc_Year From SystemAcc)) b ON c.AccountID = b.AccountID) Left Join Account a On a.NumberID=c.AccountID) Left Join GLCy g On a.CurrencyID=g.CurrencyID WHERE (b.AccountID Is Null And g.IsBWB = 0)) AS s LEFT JOIN " & _
                     "(Select * From Balance Where Period=12 And FYear=(Select Top 1 Acc_Year From SystemAcc)-1 And Base=-1 And CurrencyID<>'*') AS b ON s.AccountID = b.AccountID)"

            ' Period 1 must be inserted before the loop because period 2 reads it. The three
            ' unioned branches give a '*' currency row with Base 0, a Base 0 row in the account's
            ' own currency from Account, and a Base -1 row only where GLCy marks that currency
            ' IsBWB = 0. Example: a prior-year period 12 '*' row ending at 500 gives a period-1
            ' '*' row with BeginBalance 500, EndBalance 500 and year-to-date totals 0.
            ModDTSCall.ExecuteAccess(strSQL, True)

            '再插入科目的其他期
            For i_P As Integer = 2 To 12 Step 1
                ' Each period reads period i_P - 1 of the same year, including rows the previous
                ' pass just inserted, so the loop must run in ascending order. Because the source
                ' rows are left-joined, an account with several source rows gets one new row per
                ' source row, and a null class or detail becomes '*'. Unlike period 1, YtdDebit
                ' and YtdCredit are copied from the previous period's row, not reset.
                strSQL = "INSERT INTO Balance ( AccountID, ClsID, DetailNumber, CurrencyID, Base, FYear, Period, BeginBalance, Debit, Credit, YtdDebit, YtdCredit, EndBalance ) " & _
                       "SELECT AccountID1, ClsID1, DetailNumber1, CurrencyID1, Base1, FYear1, Period1, BeginBalance1, Debit1, Credit1, YtdDebit1, yc, EndBalance1 FROM " & _
                       "(SELECT s.AccountID As AccountID1, IIf(IsNull(ClsID),'*',ClsID) As ClsID1, IIf(IsNull(DetailNumber),'*',DetailNumber) As DetailNumber1, '*' As CurrencyID1,0 As Base1,(Select Top 1 Acc_Year From SystemAcc) As FYear1," & i_P & " As Period1,IIf(IsNull(EndBalance),0.00,EndBalance) As BeginBalance1,0.00 As Debit1,0.00 As Credit1,YtdDebit As YtdDebit1,YtdCredit As yc,IIf(IsNull(EndBalance),0.00,EndBalance)As EndBalance1 FROM [SELECT SubAcct.AccountID FROM SubAcct LEFT JOIN " & _
                       "(Select * From Balance Where Period=" & i_P & " And FYear=(Select Top 1 Acc_Year From SystemAcc)) Balance ON SubAcct.AccountID = Balance.AccountID WHERE Balance.AccountID Is Null]. AS s LEFT JOIN " & _
                       "(Select * From Balance Where Period=" & i_P - 1 & " And FYear=(Select Top 1 Acc_Year From SystemAcc) And CurrencyID='*') AS b ON s.AccountID = b.AccountID " & _
                       "Union All " & _
                       "SELECT s.AccountID As AccountID1, IIf(IsNull(ClsID),'*',ClsID) As ClsID1, IIf(IsNull(b.DetailNumber),'*',b.DetailNumber) As DetailNumber1, a.CurrencyID As CurrencyID1,0 As Base1,(Select Top 1 Acc_Year From SystemAcc) As FYear1," & i_P & " As Period1,IIf(IsNull(EndBalance),0.00,EndBalance) As BeginBalance1,0.00 As Debit1,0.00 As Credit1,YtdDebit As YtdDebit1,YtdCredit As yc,IIf(IsNull(EndBalance),0.00,EndBalance)As EndBalance1 FROM " & _
                       "((SELECT SubAcct.AccountID FROM SubAcct LEFT JOIN " & _
                       "(Select * From Balance Where Period=" & i_P & " And FYear=(Select Top 1 Acc_Year From SystemAcc)) Balance ON SubAcct.AccountID = Balance.AccountID WHERE Balance.AccountID Is Null ) AS s LEFT JOIN " & _
                       "(Select * From Balance Where Period=" & i_P - 1 & " And FYear=(Select Top 1 Acc_Year From SystemAcc) And Base=0 And CurrencyID<>'*') AS b ON s.AccountID = b.AccountID) Left Join Account a On a.NumberID=s.AccountID " & _
                       "Union All " & _
                       "SELECT s.AccountID As AccountID1, IIf(IsNull(ClsID),'*',ClsID) As ClsID1, IIf(IsNull(b.DetailNumber),'*',b.DetailNumber) As DetailNumber1, a.CurrencyID As CurrencyID1,-1 As Base1,(Select Top 1 Acc_Year From SystemAcc) As FYear1," & i_P & " As Period1,IIf(IsNull(EndBalance),0.00,EndBalance) As BeginBalance1,0.00 As Debit1,0.00 As Credit1,YtdDebit As YtdDebit1,YtdCredit As yc,IIf(IsNull(EndBalance),0.00,EndBalance)As EndBalance1 FROM " & _
                       "(SELECT c.AccountID,a.CurrencyID FROM ((SubAcct c LEFT JOIN (Select * From Balance Where Period=" & i_P & " And FYear=(Select Top 1 Acc_Year From SystemAcc)) b ON c.AccountID = b.AccountID) Left Join Account a On a.NumberID=c.AccountID) Left Join GLCy g On a.CurrencyID=g.CurrencyID WHERE (b.AccountID Is Null And g.IsBWB = 0)) AS s LEFT JOIN " & _
                       "(Select * From Balance Where Period=" & i_P - 1 & " And FYear=(Select Top 1 Acc_Year From SystemAcc) And Base=-1 And CurrencyID<>'*') AS b ON s.AccountID = b.AccountID)"
                ModDTSCall.ExecuteAccess(strSQL, True)
            Next

        Catch ex As Exception
            ' A failure skips the remaining periods. Inserts already executed are not undone here.
            PubModel.WriteErrorLogs(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Adds Balance rows for parent accounts that have no v_Balance row of their own. _IsDetail
    ''' chooses the source rows: false takes rows with ClsID and DetailNumber both '*', and true
    ''' takes rows where ClsID, DetailNumber and CurrencyID are all specific. Rows with '*' as
    ''' currency are not processed in either case.
    ''' </summary>
    Private Sub InsertNoAcctToBalance(Optional ByVal _IsDetail As Boolean = False)
        Dim strSQL As String = ""
        Dim dtable As DataTable
        Dim _FAccountID As String
        Dim iBase As Integer
        Dim _ClsID As String
        Dim _DetailNumber As String
        Dim lBeginBalance As Double
        Dim _CurrencyID As String
        Dim lDebitBalance As Double
        Dim lCreditBalance As Double
        Dim lYtdDebitBalance As Double
        Dim lYtdCreditBalance As Double
        Dim lEndBalance As Double
        Dim iFYear As Integer
        Dim iPeriod As Integer

        Try
            strSQL = ""

            ' FAccountID cuts each deeper account code to the length of one level-i_Level code
            ' from Account, so this relies on every code at a level having the same length.
            ' Example: with 4-character level-1 codes, account 10020101 at level 3 gives parent
            ' 1002 when i_Level is 1. The join to AcctPeriod keeps only rows whose start and end
            ' dates match a defined period.
            For i_Level As Integer = 1 To 6
                If _IsDetail Then
                    strSQL = "SELECT DISTINCT left(AccountID,(select top 1 len(NumberID) from Account where levenl=" & CStr(i_Level) & ")) AS FAccountID, ClsID, DetailNumber, CurrencyID, Base, a.FYear, a.Period FROM v_Balance AS a, AcctPeriod AS b WHERE a.Fstartdate=b.startdate and a.Fenddate=b.enddate and ClsID<>'*' and DetailNumber<>'*' and CurrencyID<>'*' and levenl>" & CStr(i_Level)
                Else
                    strSQL = "SELECT DISTINCT left(AccountID,(select top 1 len(NumberID) from Account where levenl=" & CStr(i_Level) & ")) AS FAccountID, ClsID, DetailNumber, CurrencyID, Base, a.FYear, a.Period FROM v_Balance AS a, AcctPeriod AS b WHERE a.Fstartdate=b.startdate and a.Fenddate=b.enddate and ClsID='*' and DetailNumber='*' and CurrencyID<>'*' and levenl>" & CStr(i_Level)
                End If
                dtable = ModDTSCall.SelectRecord(strSQL).Tables(0)
                ' A missing table ends the whole routine. The Nothing checks further down leave
                ' only the current level.
                If dtable Is Nothing Then Exit Sub

                Dim dt1 As DataTable
                For k As Integer = 0 To dtable.Rows.Count - 1

                    ' Single quotes are doubled because these values are placed inside SQL string
                    ' literals below.
                    _DetailNumber = Replace(GLApp.VIsDBNulls(dtable.Rows(k).Item("Detailnumber"), 0), "'", "''")
                    _FAccountID = Replace(GLApp.VIsDBNulls(dtable.Rows(k).Item("FAccountID"), 0), "'", "''")
                    _CurrencyID = Replace(GLApp.VIsDBNulls(dtable.Rows(k).Item("CurrencyID"), 0), "'", "''")
                    iBase = GLApp.VIsDBNulls(dtable.Rows(k).Item("Base"), 1)
                    iFYear = GLApp.VIsDBNulls(dtable.Rows(k).Item("FYear"), 1)
                    iPeriod = GLApp.VIsDBNulls(dtable.Rows(k).Item("Period"), 1)
                    _ClsID = Replace(GLApp.VIsDBNulls(dtable.Rows(k).Item("ClsID"), 0), "'", "''")
                    ' Looks for an existing row for the parent with exactly these keys. If one
                    ' exists, the parent is left unchanged, so rows are never overwritten and a
                    ' rerun adds no duplicates.
                    dt1 = ModDTSCall.SelectRecord("select top 1 * from v_Balance where AccountID='" & _FAccountID & "' and CurrencyID='" & _CurrencyID & "' and Base=" & iBase & " and ClsID='" & _ClsID & "' and DetailNumber='" & _DetailNumber & "' and FYear=" & iFYear & " and Period=" & iPeriod & "").Tables(0)
                    If dt1 Is Nothing Then Exit For
                    If dt1.Rows.Count = 0 Then

                        Dim dt2 As DataTable
                        ' The sum covers every account deeper than this level that starts with the
                        ' parent code and has no sub-accounts of its own.
                        dt2 = ModDTSCall.SelectRecord("select sum(beginbalance) as begBal,sum(debit) as Debitbal,sum(credit) as creditBal,sum(ytddebit) as ytddebal,sum(ytdcredit) as ytdcrbal,sum(endbalance) as endBal" & _
                                            " from v_Balance where Levenl> " & CStr(i_Level) & " And AccountID like '" & _FAccountID & "%' and not exists (select 1 from Account x where len(x.NumberID)>len(v_Balance.AccountID) and left(x.NumberID,len(v_Balance.AccountID))=v_Balance.AccountID) and CurrencyID='" & _CurrencyID & "' and Base=" & iBase & "  and ClsID='" & _ClsID & "' and DetailNumber='" & _DetailNumber & "' and FYear=" & iFYear & " and Period=" & iPeriod & "").Tables(0)
                        ' Summing only leaf accounts means an intermediate parent that already has
                        ' a row is not counted on top of its children.
                        If dt2 Is Nothing Then Exit For
                        ' An aggregate without GROUP BY returns one row even when no leaf matches.
                        ' In that case the sums arrive as DBNull and are passed through
                        ' GLApp.VIsDBNulls.
                        If dt2.Rows.Count > 0 Then
                            lBeginBalance = GLApp.VIsDBNulls(dt2.Rows(0).Item("begBal"), 1)
                            lDebitBalance = GLApp.VIsDBNulls(dt2.Rows(0).Item("Debitbal"), 1)
                            lCreditBalance = GLApp.VIsDBNulls(dt2.Rows(0).Item("creditBal"), 1)
                            lYtdDebitBalance = GLApp.VIsDBNulls(dt2.Rows(0).Item("ytddebal"), 1)
                            lYtdCreditBalance = GLApp.VIsDBNulls(dt2.Rows(0).Item("ytdcrbal"), 1)
                            lEndBalance = GLApp.VIsDBNulls(dt2.Rows(0).Item("endBal"), 1)

                            ' The insert names no columns, so the values follow the Balance column
                            ' order used in iAllAcctToBalance: AccountID, ClsID, DetailNumber,
                            ' CurrencyID, Base, FYear, Period, BeginBalance, Debit, Credit,
                            ' YtdDebit, YtdCredit, EndBalance.
                            ModDTSCall.ExecuteAccess("insert into Balance Values('" & _FAccountID & "','" & _ClsID & "','" & _DetailNumber & "','" & _CurrencyID & "'," & _
                                iBase & "," & iFYear & "," & iPeriod & "," & lBeginBalance & "," & lDebitBalance & "," & lCreditBalance & "," & _
                                lYtdDebitBalance & "," & lYtdCreditBalance & "," & lEndBalance & ")", True)
                        End If

                    End If
                Next
            Next
        Catch ex As Exception
            ' An exception ends all remaining levels, and rows inserted before it stay in Balance.
            PubModel.WriteErrorLogs(ex.ToString)
        End Try
    End Sub


End Module
