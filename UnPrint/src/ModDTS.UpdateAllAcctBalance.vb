' Fills in missing Balance rows for the current fiscal year, taken as the Acc_Year of the first
' SystemAcc row, and then tidies the table. Period 1 is seeded from the previous year's period 12
' end balances. Periods 2 to 12 are seeded in ascending order from the period before, so each pass
' depends on the rows the previous pass wrote. After each period's leaf rows are written, accounts
' absent from SubAcct receive summed rows for that period, unless a matching row already shows in
' v_Balance. Finally nulls are zeroed, all-zero rows are dropped, a case for g_SoftTag 15 is
' handled, and end and year-to-date values are recomputed where needed.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Reflection

Partial Module ModDTS

	''' <summary>
	''' Takes no arguments and returns nothing. All work goes through ExecuteAccess and SelectRecord
	''' against Balance, SubAcct, Account, GLCy and SystemAcc, and failures are logged rather than
	''' raised.
	''' </summary>
	Private Sub UpdateAllAcctBalance()

		' These hold the key and amounts of one grouped roll-up row between reading it, checking
		' whether it exists and inserting it. Both phases reuse them.
		Dim tAccount, tDetail As String, tBase, tFYear, tPeriod As Integer
		Dim tCurrency, tClsID As String
		Dim BeginBalance, Debit, Credit, YtdDebit, YtdCredit, EndBalance As Double
		Dim i, j As Integer
		Dim oDt, pDt As DataTable

		' The first branch of the insert below writes the '*' currency row with Base 0. The second
		' writes a Base 0 row in the account's own currency. The third writes a Base -1 row, but
		' only for accounts whose GLCy currency has IsBWB = 0. Each branch covers SubAcct accounts
		' with no period 1 row this year. Each takes the prior year's period 12 EndBalance as both
		' begin and end, or 0 when no such row exists.
		Try
			''生成 基础本位币余额=0的数据
			Call ExecuteAccess("INSERT INTO Balance ( AccountID, ClsID, DetailNumber, CurrencyID, Base, FYear, Period, " & _
								"BeginBalance, Debit, Credit, YtdDebit, YtdCredit, EndBalance ) " & _
							   "SELECT AccountID1, ClsID1, DetailNumber1, CurrencyID1, Base1, FYear1, Period1, " & _
								"BeginBalance1, Debit1, Credit1, YtdDebit1, yc, EndBalance1 " & _
							   "FROM (" & _
								   "SELECT s.AccountID As AccountID1, IIf(IsNull(ClsID),'*',ClsID) As ClsID1, IIf(IsNull(DetailNumber),'*',DetailNumber) As DetailNumber1, '*' As CurrencyID1," & _
									  "0 As Base1," & _
									  "(Select Top 1 Acc_Year From SystemAcc) As FYear1," & _
									   "'1' As Period1," & _
									  "IIf(IsNull(EndBalance),0.00,EndBalance) As BeginBalance1," & _
									  "0.00 As Debit1," & _
									  "0.00 As Credit1," & _
									  "0.00 As YtdDebit1," & _
									  "0.00 As yc," & _
									  "IIf(IsNull(EndBalance),0.00,EndBalance)As EndBalance1 " & _
									  "FROM [SELECT SubAcct.AccountID FROM SubAcct LEFT JOIN (Select * From Balance Where Period=1 And FYear=(Select Top 1 Acc_Year From SystemAcc)) Balance ON SubAcct.AccountID = Balance.AccountID WHERE Balance.AccountID Is Null]. AS s " & _
									  "LEFT JOIN (Select * From Balance Where Period=12 And FYear=(Select Top 1 Acc_Year From SystemAcc)-1 And CurrencyID='*') AS b ON s.AccountID = b.AccountID " & _
								  "Union All " & _
									  "SELECT s.AccountID As AccountID1, IIf(IsNull(ClsID),'*',ClsID) As ClsID1, IIf(IsNull(b.DetailNumber),'*',b.DetailNumber) As DetailNumber1, a.CurrencyID As CurrencyID1," & _
										"0 As Base1," & _
										"(Select Top 1 Acc_Year From SystemAcc) As FYear1," & _
										 "'1' As Period1," & _
										"IIf(IsNull(EndBalance),0.00,EndBalance) As BeginBalance1," & _
										"0.00 As Debit1," & _
										"0.00 As Credit1," & _
										"0.00 As YtdDebit1," & _
										"0.00 As yc," & _
										"IIf(IsNull(EndBalance),0.00,EndBalance)As EndBalance1 " & _
										"FROM ((SELECT SubAcct.AccountID FROM SubAcct LEFT JOIN (Select * From Balance Where Period=1 And FYear=(Select Top 1 Acc_Year From SystemAcc)) Balance ON SubAcct.AccountID = Balance.AccountID WHERE Balance.AccountID Is Null ) AS s " & _
										"LEFT JOIN (Select * From Balance Where Period=12 And FYear=(Select Top 1 Acc_Year From SystemAcc)-1 And Base=0 And CurrencyID<>'*') AS b ON s.AccountID = b.AccountID) Left Join Account a On a.NumberID=s.AccountID " & _
								  "Union All " & _
									  "SELECT s.AccountID As AccountID1, IIf(IsNull(ClsID),'*',ClsID) As ClsID1, IIf(IsNull(b.DetailNumber),'*',b.DetailNumber) As DetailNumber1, a.CurrencyID As CurrencyID1," & _
										"-1 As Base1," & _
										"(Select Top 1 Acc_Year From SystemAcc) As FYear1," & _
										 "'1' As Period1," & _
										"IIf(IsNull(EndBalance),0.00,EndBalance) As BeginBalance1," & _
										"0.00 As Debit1," & _
										"0.00 As Credit1," & _
										"0.00 As YtdDebit1," & _
										"0.00 As yc," & _
										"IIf(IsNull(EndBalance),0.00,EndBalance)As EndBalance1 " & _
										"FROM (SELECT c.AccountID,a.CurrencyID FROM ((SubAcct c LEFT JOIN (Select * From Balance Where Period=1 And FYear=(Select Top 1 Acc_Year From SystemAcc)) b ON c.AccountID = b.AccountID) Left Join Account a On a.NumberID=c.AccountID) Left Join GLCy g On a.CurrencyID=g.CurrencyID WHERE (b.AccountID Is Null And g.IsBWB = 0)) AS s " & _
									   "LEFT JOIN (Select * From Balance Where Period=12 And FYear=(Select Top 1 Acc_Year From SystemAcc)-1 And Base=-1 And CurrencyID<>'*') AS b ON s.AccountID = b.AccountID" & _
							   ")", True)

			' A failure anywhere in this Try is logged at the Catch, and the period 2–12 phase
			' still runs.
			Dim strSql As String
			' Parent roll-up. Accounts absent from SubAcct get the sums of every SubAcct Balance row whose
			' AccountID starts with their NumberID, grouped per ClsID, DetailNumber, CurrencyID,
			' Base and FYear. FYear is not filtered, so period 1 of every year is summed.
			strSql = "SELECT Numberid, ClsID, DetailNumber, CurrencyID, Base, FYear, Period, Sum(BeginBalance) AS BeginBalance1, " & _
				"Sum(Debit) AS Debit1, Sum(Credit) AS Credit1, Sum(YtdDebit) AS YtdDebit1, Sum(YtdCredit) AS YtdCredit1, " & _
				"Sum(EndBalance) AS EndBalance1 FROM balance AS b, [SELECT numberid FROM account WHERE numberid not in(select accountid from subacct)]. AS a " & _
				"WHERE(Left(b.accountid, Len(a.numberid)) = a.numberid And Period =1 And b.accountid in (select accountid from subacct)) GROUP BY Numberid, ClsID, " & _
				"DetailNumber, CurrencyID, Base, FYear, Period"
			oDt = SelectRecord(strSql).Tables(0)
			' A missing or empty roll-up result ends period 1 work without inserting any parent
			' rows.
			If oDt Is Nothing Then Exit Try
			If oDt.Rows.Count = 0 Then Exit Try
			For i = 0 To oDt.Rows.Count - 1
				' Text columns are read with flag 0 and numeric columns with flag 1. Base, FYear
				' and Period land in Integer variables.
				tDetail = GLApp.VIsDBNulls(oDt.Rows(i)("Detailnumber"), 0)
				tAccount = GLApp.VIsDBNulls(oDt.Rows(i)("Numberid"), 0)
				tCurrency = GLApp.VIsDBNulls(oDt.Rows(i)("CurrencyID"), 0)
				tBase = GLApp.VIsDBNulls(oDt.Rows(i)("Base"), 1)
				tFYear = GLApp.VIsDBNulls(oDt.Rows(i)("FYear"), 1)
				tPeriod = GLApp.VIsDBNulls(oDt.Rows(i)("Period"), 1)
				tClsID = GLApp.VIsDBNulls(oDt.Rows(i)("ClsID"), 0)
				BeginBalance = GLApp.VIsDBNulls(oDt.Rows(i)("BeginBalance1"), 1)
				Debit = GLApp.VIsDBNulls(oDt.Rows(i)("Debit1"), 1)
				Credit = GLApp.VIsDBNulls(oDt.Rows(i)("Credit1"), 1)
				YtdDebit = GLApp.VIsDBNulls(oDt.Rows(i)("YtdDebit1"), 1)
				YtdCredit = GLApp.VIsDBNulls(oDt.Rows(i)("YtdCredit1"), 1)
				EndBalance = GLApp.VIsDBNulls(oDt.Rows(i)("EndBalance1"), 1)

				' The existence check goes through v_Balance joined to V_VchDate on start and end
				' dates. A Balance row counts as present only if its period's dates match a
				' V_VchDate row. Single quotes are doubled so key text cannot break the literal.
				pDt = SelectRecord("SELECT top 1 * FROM v_Balance AS a, V_VchDate AS b WHERE a.Fstartdate=b.startdate and a.Fenddate=b.enddate and AccountID='" & Replace(tAccount, "'", "''") & "' and CurrencyID='" & Replace(tCurrency, "'", "''") & "' and Base=" & tBase & "  " & _
					  "and ClsID='" & Replace(tClsID, "'", "''") & "' and DetailNumber='" & Replace(tDetail, "'", "''") & "' and a.FYear=" & tFYear & " and a.Period=" & tPeriod & "").Tables(0)
				' A missing result table abandons the remaining roll-up rows for period 1, not
				' just this one.
				If pDt Is Nothing Then Exit Try
				If pDt.Rows.Count = 0 Then
					' The insert is positional, so Balance's column order must be AccountID,
					' ClsID, DetailNumber, CurrencyID, Base, FYear, Period, then the six amounts,
					' as in the explicit list above.
					Call ExecuteAccess("insert into Balance Values('" & Replace(tAccount, "'", "''") & "','" & Replace(tClsID, "'", "''") & "','" & Replace(tDetail, "'", "''") & "','" & Replace(tCurrency, "'", "''") & "'," _
									& tBase & "," & tFYear & "," & tPeriod & "," & BeginBalance & "," & Debit & "," & Credit & "," & YtdDebit & "," & YtdCredit & "," & EndBalance & ")", True)
				End If
			Next
		Catch ex As Exception
			' The error is only logged, so the method continues with whatever period 1 rows were
			' written.
			WriteErrorLogs(ex.ToString)
		End Try
		Try
			' Ascending order is required because period j reads period j-1 of the same year,
			' which the previous iteration may have just inserted.
			For j = 2 To 12
				' The same three branches as period 1 are used here. BeginBalance and EndBalance
				' come from period j-1's EndBalance, and YtdDebit and YtdCredit are copied from
				' that row. For example, if an account ends period 3 at 500 with YTD 800/300 and
				' has no period 4 row, j=4 inserts begin 500, debit 0, credit 0, YTD 800/300, end
				' 500. Without a prior row the YTD columns come through as Null.
				Call ExecuteAccess("INSERT INTO Balance ( AccountID, ClsID, DetailNumber, CurrencyID, Base, FYear, Period, " & _
							   "BeginBalance, Debit, Credit, YtdDebit, YtdCredit, EndBalance ) " & _
							   "SELECT AccountID1, ClsID1, DetailNumber1, CurrencyID1, Base1, FYear1, Period1, " & _
								"BeginBalance1, Debit1, Credit1, YtdDebit1, yc, EndBalance1 " & _
							   "FROM (" & _
									"SELECT s.AccountID As AccountID1, IIf(IsNull(ClsID),'*',ClsID) As ClsID1, IIf(IsNull(DetailNumber),'*',DetailNumber) As DetailNumber1, '*' As CurrencyID1," & _
									   "0 As Base1," & _
									   "(Select Top 1 Acc_Year From SystemAcc) As FYear1," & _
										j & " As Period1," & _
									   "IIf(IsNull(EndBalance),0.00,EndBalance) As BeginBalance1," & _
									   "0.00 As Debit1," & _
									   "0.00 As Credit1," & _
									   "YtdDebit As YtdDebit1," & _
									   "YtdCredit As yc," & _
									   "IIf(IsNull(EndBalance),0.00,EndBalance)As EndBalance1 " & _
									   "FROM [SELECT SubAcct.AccountID FROM SubAcct LEFT JOIN (Select * From Balance Where Period=" & j & " And FYear=(Select Top 1 Acc_Year From SystemAcc)) Balance ON SubAcct.AccountID = Balance.AccountID WHERE Balance.AccountID Is Null]. AS s " & _
									   "LEFT JOIN (Select * From Balance Where Period=" & j - 1 & " And FYear=(Select Top 1 Acc_Year From SystemAcc) And CurrencyID='*') AS b ON s.AccountID = b.AccountID " & _
								   "Union All " & _
										"SELECT s.AccountID As AccountID1, IIf(IsNull(ClsID),'*',ClsID) As ClsID1, IIf(IsNull(b.DetailNumber),'*',b.DetailNumber) As DetailNumber1, a.CurrencyID As CurrencyID1," & _
										   "0 As Base1," & _
										   "(Select Top 1 Acc_Year From SystemAcc) As FYear1," & _
											j & " As Period1," & _
										   "IIf(IsNull(EndBalance),0.00,EndBalance) As BeginBalance1," & _
										   "0.00 As Debit1," & _
										   "0.00 As Credit1," & _
										   "YtdDebit As YtdDebit1," & _
										   "YtdCredit As yc," & _
										   "IIf(IsNull(EndBalance),0.00,EndBalance)As EndBalance1 " & _
										   "FROM ((SELECT SubAcct.AccountID FROM SubAcct LEFT JOIN (Select * From Balance Where Period=" & j & " And FYear=(Select Top 1 Acc_Year From SystemAcc)) Balance ON SubAcct.AccountID = Balance.AccountID WHERE Balance.AccountID Is Null ) AS s " & _
										   "LEFT JOIN (Select * From Balance Where Period=" & j - 1 & " And FYear=(Select Top 1 Acc_Year From SystemAcc) And Base=0 And CurrencyID<>'*') AS b ON s.AccountID = b.AccountID) Left Join Account a On a.NumberID=s.AccountID " & _
									"Union All " & _
										"SELECT s.AccountID As AccountID1, IIf(IsNull(ClsID),'*',ClsID) As ClsID1, IIf(IsNull(b.DetailNumber),'*',b.DetailNumber) As DetailNumber1, a.CurrencyID As CurrencyID1," & _
										  "-1 As Base1," & _
										  "(Select Top 1 Acc_Year From SystemAcc) As FYear1," & _
										  j & " As Period1," & _
										  "IIf(IsNull(EndBalance),0.00,EndBalance) As BeginBalance1," & _
										  "0.00 As Debit1," & _
										  "0.00 As Credit1," & _
										  "YtdDebit As YtdDebit1," & _
										  "YtdCredit As yc," & _
										  "IIf(IsNull(EndBalance),0.00,EndBalance)As EndBalance1 " & _
										  "FROM (SELECT c.AccountID,a.CurrencyID FROM ((SubAcct c LEFT JOIN (Select * From Balance Where Period=" & j & " And FYear=(Select Top 1 Acc_Year From SystemAcc)) b ON c.AccountID = b.AccountID) Left Join Account a On a.NumberID=c.AccountID) Left Join GLCy g On a.CurrencyID=g.CurrencyID WHERE (b.AccountID Is Null And g.IsBWB = 0)) AS s " & _
										 "LEFT JOIN (Select * From Balance Where Period=" & j - 1 & " And FYear=(Select Top 1 Acc_Year From SystemAcc) And Base=-1 And CurrencyID<>'*') AS b ON s.AccountID = b.AccountID" & _
								   ")", True)
				Dim strSql As String
				' As at period 1, FYear is not filtered, so every year's period j rows are summed.
				' The query runs after this period's leaf rows were inserted, so those rows are
				' included in the sums.
				strSql = "SELECT Numberid, ClsID, DetailNumber, CurrencyID, Base, FYear, Period, Sum(BeginBalance) AS BeginBalance1, " & _
					"Sum(Debit) AS Debit1, Sum(Credit) AS Credit1, Sum(YtdDebit) AS YtdDebit1, Sum(YtdCredit) AS YtdCredit1, " & _
					"Sum(EndBalance) AS EndBalance1 FROM balance AS b, [SELECT numberid FROM account WHERE numberid not in(select accountid from subacct)]. AS a " & _
					"WHERE(Left(b.accountid, Len(a.numberid)) = a.numberid And Period = " & j & " And b.accountid in (select accountid from subacct)) GROUP BY Numberid, ClsID, " & _
					"DetailNumber, CurrencyID, Base, FYear, Period"
				oDt = SelectRecord(strSql).Tables(0)
				' A missing result table stops all remaining periods. An empty one only skips to
				' the next period.
				If oDt Is Nothing Then Exit Try
				' An empty result moves on to the next period.
				If oDt.Rows.Count = 0 Then Continue For
				For i = 0 To oDt.Rows.Count - 1
					tDetail = GLApp.VIsDBNulls(oDt.Rows(i)("Detailnumber"), 0)
					tAccount = GLApp.VIsDBNulls(oDt.Rows(i)("Numberid"), 0)
					tCurrency = GLApp.VIsDBNulls(oDt.Rows(i)("CurrencyID"), 0)
					tBase = GLApp.VIsDBNulls(oDt.Rows(i)("Base"), 1)
					tFYear = GLApp.VIsDBNulls(oDt.Rows(i)("FYear"), 1)
					tPeriod = GLApp.VIsDBNulls(oDt.Rows(i)("Period"), 1)
					tClsID = GLApp.VIsDBNulls(oDt.Rows(i)("ClsID"), 0)
					BeginBalance = GLApp.VIsDBNulls(oDt.Rows(i)("BeginBalance1"), 1)
					Debit = GLApp.VIsDBNulls(oDt.Rows(i)("Debit1"), 1)
					Credit = GLApp.VIsDBNulls(oDt.Rows(i)("Credit1"), 1)
					YtdDebit = GLApp.VIsDBNulls(oDt.Rows(i)("YtdDebit1"), 1)
					YtdCredit = GLApp.VIsDBNulls(oDt.Rows(i)("YtdCredit1"), 1)
					EndBalance = GLApp.VIsDBNulls(oDt.Rows(i)("EndBalance1"), 1)

					' This is the same date-matched existence check used for period 1, applied to
					' period j's key.
					pDt = SelectRecord("SELECT top 1 * FROM v_Balance AS a, V_VchDate AS b WHERE a.Fstartdate=b.startdate and a.Fenddate=b.enddate and AccountID='" & Replace(tAccount, "'", "''") & "' and CurrencyID='" & Replace(tCurrency, "'", "''") & "' and Base=" & tBase & "  " & _
						"and ClsID='" & Replace(tClsID, "'", "''") & "' and DetailNumber='" & Replace(tDetail, "'", "''") & "' and a.FYear=" & tFYear & " and a.Period=" & tPeriod & "").Tables(0)
					' This exits the whole period loop, so later periods get neither carry-forward
					' nor roll-up rows.
					If pDt Is Nothing Then Exit Try
					If pDt.Rows.Count = 0 Then
						' The values are positional, in the same column order as the period 1
						' insert.
						Call ExecuteAccess("insert into Balance Values('" & Replace(tAccount, "'", "''") & "','" & Replace(tClsID, "'", "''") & "','" & Replace(tDetail, "'", "''") & "','" & Replace(tCurrency, "'", "''") & "'," _
										 & tBase & "," & tFYear & "," & tPeriod & "," & BeginBalance & "," & Debit & "," & Credit & "," & YtdDebit & "," & YtdCredit & "," & EndBalance & ")", True)
					End If
				Next
			Next
		Catch ex As Exception
			' The error is logged, and the cleanup steps below still run on whatever was written.
			WriteErrorLogs(ex.ToString)
		End Try

		' In Access, IIf treats Null and 0 as false, so Null amounts in these five columns become
		' 0 and non-zero values stay. EndBalance is left out, and every year in Balance is
		' affected.
		Call ExecuteAccess("update balance set beginbalance=iif(beginbalance,beginbalance,0),Debit=iif(Debit,Debit,0),Credit=iif(Credit,Credit,0),YtdDebit=iif(YtdDebit,YtdDebit,0),YtdCredit=iif(YtdCredit,YtdCredit,0)", True)
		' Absolute values are summed, so only rows whose values are all zero are removed.
		Call ExecuteAccess("delete from balance where abs(beginbalance)+abs(debit)+abs(credit)+abs(ytddebit)+abs(ytdcredit)+abs(endbalance)=0", True)

		' The selected rows are those where movement equals the begin balance and the end balance
		' is twice it. For example, begin 100, debit 60, credit 40, YTD 70/30, end 200 matches.
		' That row then gets its four movement columns set to 0, leaving begin 100 and end 200.
		If g_SoftTag = 15 Then  '如果是长沙，需要特殊处理～～～～～～～～～～～～～～～～～～
			Dim DtGs As DataTable
			DtGs = SelectRecord("select * from balance where beginbalance=debit+credit and debit+credit=ytddebit+ytdcredit and beginbalance*2=endbalance").Tables(0)
			If DtGs IsNot Nothing Then
				If DtGs.Rows.Count > 0 Then
					For i = 0 To DtGs.Rows.Count - 1
						' Each update targets one row by its full key: account, currency, base,
						' class, detail, year and period.
						ExecuteAccess("Update Balance set debit=0,credit=0,ytddebit=0,ytdcredit=0 where  AccountID='" & Replace(CStr(GLApp.VIsDBNulls(DtGs.Rows(i)("AccountID"), 0)), "'", "''") & "' and CurrencyID='" & Replace(CStr(GLApp.VIsDBNulls(DtGs.Rows(i)("CurrencyID"), 0)), "'", "''") & "' and Base=" & GLApp.VIsDBNulls(DtGs.Rows(i)("Base"), 1) & "  " & _
						 "and ClsID='" & Replace(CStr(GLApp.VIsDBNulls(DtGs.Rows(i)("ClsID"), 0)), "'", "''") & "' and DetailNumber='" & Replace(CStr(GLApp.VIsDBNulls(DtGs.Rows(i)("DetailNumber"), 0)), "'", "''") & "' and FYear=" & GLApp.VIsDBNulls(DtGs.Rows(i)("FYear"), 1) & " " & _
						 "and Period=" & GLApp.VIsDBNulls(DtGs.Rows(i)("Period"), 1) & "", True)

					Next
				End If
			End If
		End If

		' These two calls run after nulls are cleared and zero rows are removed, and before the
		' final recompute below.
		Call UpdateBalance()
		Call UpdateeAbax6Tag()
		' This applies only to rows that have movement but zero YTD totals. End becomes begin plus
		' debit minus credit, and the YTD columns take the period amounts. For example, begin 100,
		' debit 30, credit 10 gives end 120 and YTD 30/10. Rows zeroed in the block above have no
		' movement, so they are untouched.
		ExecuteAccess("update balance set endbalance=beginbalance+Debit-Credit,ytdcredit=credit,ytddebit=debit where credit+debit<>0 and ytddebit+ytdcredit=0", True)
	End Sub

End Module
