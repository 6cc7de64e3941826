' Maintains the cashier ledger tables and the balance table in the accounting database. One
' routine rolls cn_Balance forward period by period from the prior period's closing figures. A
' second either rebuilds cn_Account from the cash and bank accounts or renumbers its rows. A third
' totals voucher amounts into the top-level rows of balance. Reads go through SelectRecord or the
' cached dtBal and dtVoucher tables, writes go through ExecuteAccess or a batched
' ExecuteNonQuerys, and any exception is logged and shown with its own message code.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Data
Imports Microsoft.VisualBasic.ControlChars
Imports System.Data.SqlClient
Imports Wisdom
Imports VBA.Constants
Imports VBA.FileSystem
Imports VBA.Information
Imports VBA.Interaction
Imports UnPrint.modUnitsDataBase

Partial Module ModDTS
	
	''' <summary>
	''' Recomputes opening, year-to-date and closing figures for periods 2 to 12, in both the base
	''' and the foreign amounts. Each period takes these from the period-1 row with the same
	''' account, currency and year. Period 1 is only read and never rewritten.
	''' </summary>
	Private Sub UpdateCn_Balance()
		
		Dim iRow As Integer
		
		Dim objDr As DataTable
		Dim lPeriod As Integer
		
		Try
			
			' Without a cashier account setting there is nothing to roll forward.
			If g_GetDataSQL.cn_Account = "" Then Exit Sub
			
			' Periods go in ascending order so that each one reads a predecessor that has already
			' been handled in this pass.
			For lPeriod = 2 To 12
				
				' Each correlated subquery picks the period-1 row. EndBalance1 and EndBalanceFor1
				' reuse the computed opening aliases. For example, an opening of 100 with Debit 30
				' and Credit 10 gives a closing of 120.
				objDr = SelectRecord("SELECT AccountID,CurrencyID,FYear,Period,(Select top 1 EndBal From V_cn_Bal Where AccountID=a.AccountID And CurrencyID=a.CurrencyID And FYear=a.FYear And Period=a.Period-1) AS BeginBalance1,Debit, Credit, Debit+(Select top 1 YtdDebit From V_cn_Bal Where AccountID=a.AccountID And FYear=a.FYear And CurrencyID=a.CurrencyID And Period=a.Period-1) AS YtdDebit1,Credit+(Select top 1 YtdCredit From V_cn_Bal Where AccountID=a.AccountID And CurrencyID=a.CurrencyID And FYear=a.FYear And Period=a.Period-1) AS YtdCredit1,BeginBalance1+Debit-Credit As EndBalance1,(Select top 1 YtdDebit From V_cn_Bal Where AccountID=a.AccountID And CurrencyID=a.CurrencyID And FYear=a.FYear And Period=a.Period-1) AS BegDebit1,(Select top 1 YtdCredit From V_cn_Bal Where AccountID=a.AccountID And CurrencyID=a.CurrencyID And FYear=a.FYear And Period=a.Period-1) AS BegCredit1,(Select top 1 YtdDebitFor From V_cn_Bal Where AccountID=a.AccountID And CurrencyID=a.CurrencyID And FYear=a.FYear And Period=a.Period-1) AS BegDebitFor1,(Select top 1 YtdCreditFor From V_cn_Bal Where AccountID=a.AccountID And CurrencyID=a.CurrencyID And FYear=a.FYear And Period=a.Period-1) AS BegCreditFor1,DebitFor+(Select top 1 YtdDebitFor From V_cn_Bal Where AccountID=a.AccountID And FYear=a.FYear And CurrencyID=a.CurrencyID And Period=a.Period-1) AS YtdDebitFor1,CreditFor+(Select top 1 YtdCreditFor From V_cn_Bal Where AccountID=a.AccountID And CurrencyID=a.CurrencyID And FYear=a.FYear And Period=a.Period-1) AS YtdCreditFor1, (Select top 1 EndBalFor From V_cn_Bal Where AccountID=a.AccountID And CurrencyID=a.CurrencyID And FYear=a.FYear And Period=a.Period-1) AS BeginBalanceFor1,BeginBalanceFor1+DebitFor-CreditFor As EndBalanceFor1 FROM V_cn_Bal AS a Where a.Period=" & lPeriod).Tables(0)
				If objDr Is Nothing Then Exit Sub
				' An empty period ends the whole routine, so the later periods are left unchanged.
				If objDr.Rows.Count = 0 Then Exit Sub
				
				For iRow = 0 To objDr.Rows.Count - 1
					
					' Writes the computed figures back to the cn_Balance row that matches on
					' account, currency, year and period.
					Call ExecuteAccess("Update cn_Balance set BeginBal=" & VIsDBNulls(objDr.Rows(iRow).Item("BeginBalance1"), 1) & ",YtdDebit=" & VIsDBNulls(objDr.Rows(iRow).Item("YtdDebit1"), 1) & ",YtdCredit=" & VIsDBNulls(objDr.Rows(iRow).Item("YtdCredit1"), 1) & ",BegDebit=" & VIsDBNulls(objDr.Rows(iRow).Item("BegDebit1"), 1) & "," & "BegCredit=" & VIsDBNulls(objDr.Rows(iRow).Item("BegCredit1"), 1) & ",BeginBalFor=" & VIsDBNulls(objDr.Rows(iRow).Item("BeginBalanceFor1"), 1) & ",EndBalFor=" & VIsDBNulls(objDr.Rows(iRow).Item("EndBalanceFor1"), 1) & ",EndBal=" & VIsDBNulls(objDr.Rows(iRow).Item("EndBalance1"), 1) & "," & "YtdDebitFor=" & VIsDBNulls(objDr.Rows(iRow).Item("YtdDebitFor1"), 1) & ",BegDebitFor=" & VIsDBNulls(objDr.Rows(iRow).Item("BegDebitFor1"), 1) & ",BegCreditFor=" & VIsDBNulls(objDr.Rows(iRow).Item("BegCreditFor1"), 1) & ",YtdCreditFor=" & VIsDBNulls(objDr.Rows(iRow).Item("YtdCreditFor1"), 1) & " where " & " AccountID='" & VIsDBNulls(objDr.Rows(iRow).Item("AccountID"), 0) & "' and CurrencyID='" & VIsDBNulls(objDr.Rows(iRow).Item("CurrencyID"), 0) & "' and FYear=" & VIsDBNulls(objDr.Rows(iRow).Item("FYear"), 1) & " and Period=" & VIsDBNulls(objDr.Rows(iRow).Item("Period"), 1) & "", True)
					
				Next 
			Next 
			
		Catch Ex As Exception
			Call WriteErrorLogs(Ex.ToString())
			MsgShow(Ex, "04032", "更新出纳余额表失败。", "")
			
		End Try
		
	End Sub
	
	
	''' <summary>
	''' Rebuilds or renumbers the cashier account list. When cn_Account holds exactly one row, it is
	''' cleared and refilled from the cash and bank accounts. When it holds more rows, the existing
	''' rows get fresh FID and FNo sequences.
	''' </summary>
	Private Sub gInsertCn_Acct()
		
		Dim iRow As Integer
		
		Dim strtmp1 As String
		Dim strtmp2 As String
		Dim strtmp3 As String
		
		Dim iIsCash As Integer
		
		Dim objSourceDr As DataTable
		Dim objDTDr As DataTable
		Dim objCyDr As DataTable
		Dim objCashRows() As DataRow
		Dim lMaxId As Integer
		
		Dim iCy As Integer
		
		Try
			
			If g_GetDataSQL.cn_Account = "" Then Exit Sub
			
			objDTDr = SelectRecord("Select * from Cn_Account").Tables(0)
			If objDTDr Is Nothing Then Exit Sub
			
			' Exactly one existing row is the case that triggers a full rebuild.
			If objDTDr.Rows.Count = 1 Then
				
				Call ExecuteAccess("Delete from CN_Account", True)
				
				' Takes accounts that appear in subacct and are flagged cash or bank. A blank
				' currency falls back to the first currency flagged isbwb=-1, and the cash flag
				' becomes -1 or 0.
				objSourceDr = SelectRecord("select numberid,name,iif(currencyid<>'',currencyid,(select top 1 currencyid from glcy where isbwb=-1)) as FCyID,iif(iscash='True',-1,0) as FIsCash from account where numberid in(select accountid from subacct) and (IsCash='True' or IsBank='True') order by NumberID").Tables(0)
				If objSourceDr Is Nothing Then Exit Sub
				If objSourceDr.Rows.Count = 0 Then Exit Sub
				
				For iRow = 0 To objSourceDr.Rows.Count - 1
					strtmp1 = VIsDBNulls(objSourceDr.Rows(iRow).Item("NumberID"), 0)
					strtmp2 = VIsDBNulls(objSourceDr.Rows(iRow).Item("Name"), 0)
					strtmp3 = VIsDBNulls(objSourceDr.Rows(iRow).Item("FCyID"), 0)
					iIsCash = VIsDBNulls(objSourceDr.Rows(iRow).Item("FIsCash"), 1)
					
					' The maximum FID is read again for each source account so that every insert
					' continues after the previous one.
					objDTDr = SelectRecord("Select Max(FID) as MaxID from cn_Account").Tables(0)
					If objDTDr Is Nothing Then Exit Sub
					
					lMaxId = VIsDBNulls(objDTDr.Rows(0).Item("MaxID"), 1)
					
					' An account whose currency equals idsDummy is expanded into one row per real
					' currency in GLCy.
					If strtmp3 = idsDummy Then
						
						objCyDr = SelectRecord("Select * from GLCy Where CurrencyID<>'" & idsDummy & "' Order By ISBWB").Tables(0)
						If objCyDr Is Nothing Then Exit Sub
						If objCyDr.Rows.Count = 0 Then Exit Sub
						
						For iCy = 0 To objCyDr.Rows.Count - 1
							strtmp3 = VIsDBNulls(objCyDr.Rows(iCy).Item("CurrencyID"), 0)
							' FIDs run from lMaxId+1 upward. For example, with a maximum of 5 and
							' three currencies the FIDs are 6, 7 and 8, and the next account reads
							' 8 as its maximum. Quotes are doubled so that names containing
							' apostrophes stay valid SQL.
							Call ExecuteAccess("Insert into cn_Account Values(" & lMaxId + iCy + 1 & ",'" & Replace(strtmp1, "'", "''") & "','" & Replace(strtmp2, "'", "''") & "','" & Replace(strtmp3, "'", "''") & "','',''," & iIsCash & ",0)", True)
						Next 
						
					Else
						
						' Here FID is lMaxId plus one.
						Call ExecuteAccess("Insert into cn_Account Values(" & lMaxId + 1 & ",'" & Replace(strtmp1, "'", "''") & "','" & Replace(strtmp2, "'", "''") & "','" & Replace(strtmp3, "'", "''") & "','',''," & iIsCash & ",0)", True)
						
					End If
				Next 
				
			Else
				
				' An empty table has nothing to renumber.
				If objDTDr.Rows.Count = 0 Then Exit Sub
				
				For iRow = 0 To objDTDr.Rows.Count - 1
					' Assigns FID 0, 1, 2… in the order the rows were read. Rows that share
					' account, currency and cash flag end up with the last index.
					Call ExecuteAccess("UPDate cn_Account set FID=" & iRow & " where AccountID='" & VIsDBNulls(objDTDr.Rows(iRow).Item("AccountID"), 0) & "' and CurrencyID='" & VIsDBNulls(objDTDr.Rows(iRow).Item("CurrencyID"), 0) & "' And FIsCash=" & VIsDBNulls(objDTDr.Rows(iRow).Item("FIsCash"), 1) & "", True)
				Next 
				
				' FNo is numbered separately within the cash rows (-1) and within the non-cash
				' rows (0), so each group starts at 0.
				objCashRows = objDTDr.Select("FIsCash=" & -1)
				If objCashRows Is Nothing Then Exit Sub
				' When there are no cash rows, only the non-cash rows are numbered.
				If objCashRows.Length <> 0 Then
				
				For iRow = 0 To objCashRows.Length - 1
					Call ExecuteAccess("UPDate cn_Account set FNo=" & iRow & " where AccountID='" & VIsDBNulls(objCashRows(iRow).Item("AccountID"), 0) & "' and CurrencyID='" & VIsDBNulls(objCashRows(iRow).Item("CurrencyID"), 0) & "' ", True)
					
				Next 
				End If
				
				' Non-cash rows restart FNo at 0. The update matches only on account and currency.
				objCashRows = objDTDr.Select("FIsCash=" & 0)
				If objCashRows Is Nothing Then Exit Sub
				If objCashRows.Length = 0 Then Exit Sub
				
				For iRow = 0 To objCashRows.Length - 1
					Call ExecuteAccess("UPDate cn_Account set FNo=" & iRow & " where AccountID='" & VIsDBNulls(objCashRows(iRow).Item("AccountID"), 0) & "' and CurrencyID='" & VIsDBNulls(objCashRows(iRow).Item("CurrencyID"), 0) & "' ", True)
					
				Next 
				
			End If
			
		Catch Ex As Exception
			Call WriteErrorLogs(Ex.ToString())
			MsgShow(Ex, "04033", "统计出纳科目表失败。", "")
			
		End Try
		
	End Sub
	
	''' <summary>
	''' Fills debit and credit on the top-level balance rows by summing matching voucher totals. It
	''' then derives the year-to-date and closing figures for the whole table.
	''' </summary>
	Private Sub updateUFBalance()
		
		Dim strDN As String
		Dim strSql As String
		Dim drBal() As DataRow
		Dim strAccountId As String
		Dim strCurrency As String
		Dim strDetailNumber As String
		Dim iPeriod As Integer
		Dim iYear As Integer
		Dim i As Integer
		Dim debittotal As Double
		Dim creditTotal As Double
		Dim coll As Collection
		Try
			' Both tables are loaded once and then reused on later calls.
			If dtBal Is Nothing Then
				dtBal = getdtBal()
			End If
			If dtVoucher Is Nothing Then
				dtVoucher = getdtVoucher()
			End If
			coll = New Collection
			' Only level-1 rows are recalculated. The column name is used exactly as it stands in
			' the table.
			drBal = dtBal.Select("levenl='1'")
			If drBal Is Nothing Then Exit Sub
			For i = 0 To drBal.Length - 1
				strAccountId = VIsDBNulls(drBal(i).Item("AccountID"), 0)
				strCurrency = VIsDBNulls(drBal(i).Item("CurrencyID"), 0)
				strDetailNumber = VIsDBNulls(drBal(i).Item("DetailNumber"), 0)
				iYear = VIsDBNulls(drBal(i).Item("FYear"), 1)
				iPeriod = VIsDBNulls(drBal(i).Item("Period"), 1)
				' A detail number other than "*" gets a trailing comma so the pattern matches
				' whole entries. For example, "3" becomes "%3,%", which does not match "13,".
				strDN = strDetailNumber
				If strDetailNumber <> "*" Then
					strDN = strDetailNumber & ","
				End If
				
				' AccountID uses a prefix match, so vouchers posted to sub-accounts roll up into
				' the level-1 account.
				strSql = "DetailNumber like '%" & strDN & "%' And FYear=" & iYear & " and Period=" & iPeriod & _
				" and AccountID like '" & strAccountId & "%' and CurrencyID='" & strCurrency & "'"
				debittotal = VIsDBNulls(dtVoucher.Compute("sum(debittotal)", strSql), 1)
				creditTotal = VIsDBNulls(dtVoucher.Compute("sum(Credittotal)", strSql), 1)
				' Rows with no voucher activity are left unchanged.
				If debittotal <> 0 Or creditTotal <> 0 Then
					' A comma-separated detail number is matched by pattern, and a single one is
					' matched exactly.
					If InStr(strDetailNumber, ",") > 0 Then
						coll.Add("update balance set debit=" & debittotal & ",credit=" & creditTotal & " " & " where DetailNumber like '%" & strDN & "%' And FYear=" & iYear & " and Period=" & iPeriod & _
						" and AccountID='" & strAccountId & "' and CurrencyID='" & strCurrency & "'")
					Else
						coll.Add("update balance set debit=" & debittotal & ",credit=" & creditTotal & " " & " where DetailNumber='" & strDetailNumber & "'" & " And FYear=" & iYear & " and Period=" & iPeriod & _
						" and AccountID='" & strAccountId & "' and CurrencyID='" & strCurrency & "'")
					End If
				End If
			Next i
			' All queued updates run as one batch on oOlecon. A result of -1 stops the routine
			' before the derived totals are written.
			If ExecuteNonQuerys(coll, oOlecon) = -1 Then Exit Sub
			' Applies to every balance row, not only the ones updated above. Year-to-date is set
			' equal to the period amounts, and the closing balance is the opening balance plus
			' debit minus credit.
			ExecuteAccess("update balance set ytddebit=debit,ytdcredit=credit,endbalance=beginbalance+debit-credit", True)
			
		Catch ex As Exception
			WriteErrorLogs(ex.ToString)
			MsgShow(ex, "04034", "", "")
			
		End Try
		
	End Sub
	
End Module
