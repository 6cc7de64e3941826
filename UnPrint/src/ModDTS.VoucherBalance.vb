Imports System.Data.OracleClient
Imports System.Data.SqlClient
Partial Module ModDTS


    ''' <summary>
    ''' 由凭证统计到余额表
    ''' </summary>
    Private Sub gInsertVchToBalance()
        Try
            ' Fetching only the top row is enough here, since the only use of oBal is to test
            ' whether V_Balance holds any row.
            Dim oBal As DataTable = ModDTSCall.SelectRecord("Select top 1 * from V_Balance").Tables(0)
            ' oDate gives the current year and period, oV holds the grouped voucher totals, and o
            ' is reused for each foreign-amount sum.
            Dim oDate, oV, o As DataTable
            Dim bWB As Boolean
            Dim mPeriod, mYear As Integer
            Dim mPr, mYr As Integer
            Dim AcctID, mCur As String
            Dim sqlAcct, sqlCur As String
            Dim Dmt, Crt, cdmt, ccrt As Double
            If oBal Is Nothing Then Exit Sub
            ' Runs only while Balance is empty, so existing balances are never rebuilt or added
            ' to.
            If oBal.Rows.Count = 0 Then
                ' Each result row is one account, currency, year and period, with the summed
                ' DebitTotal and CreditTotal of its vouchers; the loop below inserts rows for each
                ' one.
                oV = ModDTSCall.SelectRecord("SELECT distinct AccountID,CurrencyID,Fyear,Period,Sum(DebitTotal) AS sDebit,Sum(CreditTotal) AS sCredit FROM V_Voucher " & _
                        " GROUP BY Fyear,Period,AccountID,CurrencyID").Tables(0)
                If oV Is Nothing Then Exit Sub
                ' With no vouchers, nothing is written and the method ends without a message.
                If oV.Rows.Count = 0 Then Exit Sub
                oDate = ModDTSCall.SelectRecord("select top 1 * from V_VchDate").Tables(0)
                ' If V_VchDate has no row, mYr and mPr stay 0. Then no voucher period counts as
                ' current unless its year and period are 0.
                If Not oDate Is Nothing Then
                    If oDate.Rows.Count > 0 Then
                        '当期期间
                        mYr = VIsDBNulls(oDate.Rows(0)("FYear"), 1)
                        mPr = VIsDBNulls(oDate.Rows(0)("Period"), 1)
                    End If
                End If
                For i As Integer = 0 To oV.Rows.Count - 1
                    ' VIsDBNulls is called with 0 for the text columns and 1 for the numeric ones.
                    AcctID = VIsDBNulls(oV.Rows(i)("AccountID"), 0)
                    mCur = VIsDBNulls(oV.Rows(i)("CurrencyID"), 0)
                    mYear = VIsDBNulls(oV.Rows(i)("FYear"), 1)
                    mPeriod = VIsDBNulls(oV.Rows(i)("Period"), 1)
                    '-----------------------------
                    Dmt = VIsDBNulls(oV.Rows(i)("sDebit"), 1)
                    Crt = VIsDBNulls(oV.Rows(i)("sCredit"), 1)
                    ' The result decides whether the pair gets one Balance row or two, in both the
                    ' current-period and other-period branches.
                    If CheckCurrencyIsBWB(mCur) Then
                        bWB = True
                    Else
                        bWB = False
                    End If
                    ' Single quotes are doubled because these values are joined into SQL string
                    ' literals.
                    sqlAcct = Replace(AcctID, "'", "''")
                    sqlCur = Replace(mCur, "'", "''")
                    '外币分币种类别
                    o = ModDTSCall.SelectRecord("SELECT sum(AmountFor) AS sDebitFor FROM V_Voucher " & _
                            "WHERE debittotal<>0   " & _
                            " And FYear=" & mYear & " and Period=" & mPeriod & " and AccountID='" & sqlAcct & "' and CurrencyID='" & sqlCur & "'").Tables(0)
                    If Not o Is Nothing Then
                        ' An aggregate without GROUP BY returns one row even when nothing matches,
                        ' so Rows(0) exists here; only lines with a nonzero debit total count
                        ' toward sDebitFor.
                        cdmt = VIsDBNulls(o.Rows(0)("sDebitFor"), 1)
                    End If
                    ' Same sum as above, but over lines with a nonzero credit total, giving the
                    ' foreign credit amount for this account, currency and period.
                    o = ModDTSCall.SelectRecord("SELECT sum(AmountFor) AS sCreditFor FROM V_Voucher " & _
                            "WHERE Credittotal<>0  " & _
                            " And FYear=" & mYear & " and Period=" & mPeriod & " and AccountID='" & sqlAcct & "' and CurrencyID='" & sqlCur & "'").Tables(0)
                    If Not o Is Nothing Then
                        ccrt = VIsDBNulls(o.Rows(0)("sCreditFor"), 1)
                    End If
                    '-----------------------------
                    If mYear = mYr And mPeriod = mPr Then
                        ' Both branches write the same row marked 0; they differ only in the extra
                        ' row marked -1.
                        If bWB Then '本位币
                            ' In the current period, the debit and credit sums are written twice,
                            ' then their difference. For example, Dmt 500 and Crt 200 give the
                            ' values 500, 200, 500, 200, 300.
                            ModDTSCall.ExecuteAccess("INSERT INTO Balance values('" & sqlAcct & "','*','*','" & sqlCur & "',0," & mYear & "," & mPeriod & ",0," & Dmt & "," & Crt & "," & Dmt & "," & Crt & "," & (Dmt - Crt) & ")", True)
                        Else '外币
                            ModDTSCall.ExecuteAccess("INSERT INTO Balance values('" & sqlAcct & "','*','*','" & sqlCur & "',0," & mYear & "," & mPeriod & ",0," & Dmt & "," & Crt & "," & Dmt & "," & Crt & "," & (Dmt - Crt) & ")", True)
                            ' A foreign-currency account gets a second row, marked -1 instead of
                            ' 0, that holds the AmountFor totals. The row marked 0 holds the
                            ' DebitTotal and CreditTotal sums.
                            ModDTSCall.ExecuteAccess("INSERT INTO Balance values('" & sqlAcct & "','*','*','" & sqlCur & "',-1," & mYear & "," & mPeriod & ",0," & cdmt & "," & ccrt & "," & cdmt & "," & ccrt & "," & (cdmt - ccrt) & ")", True)

                        End If
                    Else
                        If bWB Then '本位币
                            ' Outside the current period, only the first debit and credit pair is
                            ' filled, and the last three values are 0. With Dmt 500 and Crt 200,
                            ' the row ends 500, 200, 0, 0, 0.
                            ModDTSCall.ExecuteAccess("INSERT INTO Balance values('" & sqlAcct & "','*','*','" & sqlCur & "',0," & mYear & "," & mPeriod & ",0," & Dmt & "," & Crt & ",0,0,0)", True)
                        Else
                            ModDTSCall.ExecuteAccess("INSERT INTO Balance values('" & sqlAcct & "','*','*','" & sqlCur & "',0," & mYear & "," & mPeriod & ",0," & Dmt & "," & Crt & ",0,0,0)", True)
                            ' The foreign row marked -1 follows the same layout, using cdmt and
                            ' ccrt in place of Dmt and Crt.
                            ModDTSCall.ExecuteAccess("INSERT INTO Balance values('" & sqlAcct & "','*','*','" & sqlCur & "',-1," & mYear & "," & mPeriod & ",0," & cdmt & "," & ccrt & ",0,0,0)", True)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' The full exception text is logged before the user sees the short message.
            WriteErrorLogs(ex.ToString)
            ' Any failure, whether in the first query or partway through the inserts, ends the
            ' method here, so rows inserted before the failure remain in Balance.
            MsgShow(ex, "04034", "统计到余额表失败。", "")

        End Try
    End Sub

End Module
