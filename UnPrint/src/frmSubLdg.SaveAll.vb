Imports VB = Microsoft.VisualBasic

Partial Public Class frmSubLdg
	Inherits UnPrint.frmCommon

	'取数据
	Private Sub SaveAllSubAcct(ByVal SubAcctID As String, ByVal mDetailID As String, ByVal mUID As Integer)
		' SSQL is the detail query; SSQLS collects the shared date, currency, detail and account
		' conditions plus the ordering; SSQLVch lists the accounts that appear in each voucher.
		Dim SSQL As String
		Dim SSQLS As String
		Dim SSQLVch As String
		Dim sCy As String
		Dim dDate As Date
		Dim nPeriod As Integer
		Dim lBalance As Double
		Dim mVchDate As Date
		Dim rsTemp As DataTable			'会计期间临时表
		Dim tTrans As DataTable     '临时记录集
		Dim sSqlWhere As String

		Dim lRateDebit As Double    '汇率原币发生额借方、贷方()
		Dim lAmountFor As Double   '汇率本位币发生额
		Dim Explanation As String  '摘要
		Dim TheAcct As String
		Dim mnDate As Date
		Dim dblCredit As Double

		Dim Fyear As Integer
		Dim period As Integer
		' mUID1 is the UID the first detail row receives, and the running balance below uses it to
		' tell when to start from the opening balance.
		Dim mUID1 As Integer  '防止期初有数据，不能从0开始编号；

		Dim lbegbal As Double
		Dim lbegbalb As Double

		Try
			' For example, with mUID = 10, the opening row in the non-empty branch is written as
			' UID 10 and the first detail row as 11, which equals mUID1.
			mUID1 = mUID + 1

			If mDetailID = idsDummy Then mDetailID = ""
			' sSqlWhere keeps the detail ID as it was passed and is written into every inserted
			' row; mDetailID itself may later be cut to its first comma part.
			sSqlWhere = mDetailID

			'增加排序，不然会根据aa分子账的顺序排；
			If Not SlFilterTemp.schkShowSubAcct Then
				' The summarized view is read through its S-prefixed total columns; strSqlVch is
				' read through the unprefixed columns, matching the column choice made per row
				' further down.
				SSQL = "Select * From V_VchSum"
			Else
				SSQL = strSqlVch
			End If


			SSQLVch = "SELECT distinct voucherid,accountid from v_voucher"
			' The range runs from the first day of the start period to the last day of the end
			' period; for example, end period 2 of a non-leap year gives day 28. Dates are
			' compared as yyyy-MM-dd strings, so text order matches date order.
			SSQLS = " where format(dtdate,'YYYY-MM-dd')>='" & VB.Format(CDate(iStartYear & "-" & iStartPeriod & "-01"), "yyyy-MM-dd") & "' and " & " format(dtdate,'YYYY-MM-dd')<='" & VB.Format(CDate(iEndYear & "-" & iEndPeriod & "-" & DateTime.DaysInMonth(iEndYear, iEndPeriod)), "yyyy-MM-dd") & "'"
			' SSQLVch takes only the date filter, copied before the currency, detail and account
			' conditions are added. It therefore returns every account of each voucher, which the
			' contra-account lookup needs.
			SSQLVch = SSQLVch & SSQLS & "  "

			' Currency is filtered only when a single currency is selected.
			If iCyMode <> glTypeAllCyMoreCol And iCyMode <> glTypeAllCy Then
				SSQLS = SSQLS & " AND CurrencyID = '" & GetCyIDFromList(SlFilterTemp.cbCury.Text, "") & "'"
			End If
			If mDetailID <> idsDummy And mDetailID <> idsEmpty Then

				Select Case g_SoftTag
					Case 1, 25, 26, 27, 28
						' For these g_SoftTag values the detail number must match exactly; the
						' other branches match part of the text.
						SSQLS = SSQLS & " And DetailNumber='" & mDetailID & "'"
					Case Else

						If SlFilterTemp.cbItemStartID.Text.Trim <> "" Then
							SSQLS = SSQLS & " And DetailNumber like '%" & CheckSQL(SlFilterTemp.cbItemStartID.Text.Trim) & "%'"
						ElseIf SlFilterTemp.cbItemEndID.Text.Trim <> "" Then
							SSQLS = SSQLS & " And DetailNumber like '%" & CheckSQL(SlFilterTemp.cbItemEndID.Text.Trim) & "%'"
						Else

							' Only the first ID of a comma list is kept, and the pattern needs a
							' trailing comma, so "A1,B2" becomes like '%A1,%'.
							If InStr(mDetailID, ",") > 0 Then
								Dim Temp() As String = mDetailID.Split(CChar(","))
								mDetailID = Temp(0)
							End If

							SSQLS = SSQLS & " And DetailNumber like '%" & mDetailID & ",%'"

						End If

				End Select

			End If

			' The prefix match also picks up sub-accounts; for example, '1002' matches '100201'.
			SSQLS = SSQLS & "  AND AccountID like '" & SubAcctID & "%'    "
			If Not SlFilterTemp.schkShowSubAcct Then
				' Rows sort by date and then by voucher group and number. With sub-accounts shown,
				' entryID also keeps the entries of one voucher in order.
				SSQLS = SSQLS & "Order By Dtdate,groupname,groupnumber"
			Else
				SSQLS = SSQLS & "Order By Dtdate,groupname,groupnumber,entryID "
			End If

			SSQL = SSQL & SSQLS

			' The padding comes after the SQL is built, so it affects only the dates and period
			' values used in the inserts below.
			If iStartPeriod.Length < 2 Then
				iStartPeriod = "0" + iStartPeriod
			End If

			rsTemp = SelectRecord(SSQL).Tables(0)


			'取数据源
			tTrans = SelectRecord(SSQLVch).Tables(0)


			If Not (rsTemp Is Nothing) Then
				' With no detail rows, only three summary rows are written: opening balance,
				' period total and year-to-date. Their values come from the g_ balances that
				' GetAcctBalance fills.
				If rsTemp.Rows.Count = 0 Then

					'生成期初、本期合计、本年累计
					dDate = iStartYear & "-" & iStartPeriod & "-01"
					nPeriod = DateTime.DaysInMonth(iStartYear, iStartPeriod)
					mVchDate = iStartYear & "-" & iStartPeriod & "-" & nPeriod             '制单日期
					sCy = GetCyIDFromList(SlFilterTemp.cbCury.Text, "")

					If mDetailID = idsDummy Then
						GetAcctBalance(CInt(iStartYear), CInt(iStartPeriod), SubAcctID, sCy, "")
					Else
						GetAcctBalance(CInt(iStartYear), CInt(iStartPeriod), SubAcctID, sCy, mDetailID)
					End If

					' Closing balance equals opening plus debits minus credits; for example, 100 +
					' 30 - 20 = 110. Outside foreign-currency mode, the second figure is set equal
					' to the first.
					lbegbal = g_BegBal + g_DeBal - g_CrBal
					lbegbalb = g_BegBalB + g_DeBalB - g_CrBalB

					If iCyMode <> glTypeForCy Then lbegbalb = lbegbal

					'期初=本位币
					mUID = mUID + 1                         '赋序号

					' AllSubAcctTemp is filled by position, so every insert must list its values
					' in the same column order. If ExecuteAccess returns False, the method stops.
					If Not ExecuteAccess("insert into AllSubAcctTemp values(" & mUID & "," & iStartPeriod & ",'" & dDate & "','',0,'" & sCy & "',0,'   期 初 余 额','" & SubAcctID & "','',0," & g_BegBal & "," & g_BegBalB & ",'" & sSqlWhere & "','','','',0,0,0,0)", True) Then Exit Sub


					'本期合计
					mUID = mUID + 1
					If Not ExecuteAccess("insert into AllSubAcctTemp values(" & mUID & "," & iStartPeriod & ",'" & mVchDate & "','',0,'" & sCy & "',0,'   本 期 合 计','" & SubAcctID & "','',0," & g_DeBal & "," & g_CrBal & ",'" & sSqlWhere & "','','',''," & g_DeBalB & "," & g_CrBalB & "," & lbegbal & "," & lbegbalb & ")", True) Then Exit Sub

					'本年累计
					mUID = mUID + 1
					If Not ExecuteAccess("insert into AllSubAcctTemp values(" & mUID & "," & iStartPeriod & ",'" & mVchDate & "','',0,'" & sCy & "',0,'   本 年 累 计','" & SubAcctID & "','',0," & g_YtdDeBal & "," & g_YtdCrBal & ",'" & sSqlWhere & "','','',''," & _
							g_YtdDeBalB & "," & g_YtdCrBalB & "," & lbegbal & "," & lbegbalb & ")", True) Then Exit Sub

				Else
					' The opening balance is taken for the year and period of the earliest detail
					' row, and dDate is the first day of that month.
					period = CInt(VIsDBNulls(rsTemp.Rows(0).Item("Period"), 1))
					Fyear = CInt(VIsDBNulls(rsTemp.Rows(0).Item("Fyear"), 1))
					sCy = VIsDBNulls(rsTemp.Rows(0).Item("CurrencyID"), 0)

					dDate = Fyear & "-" & period & "-01"

					' In the all-currency modes, idsDummy asks for balances that are not limited
					' to one currency.
					If iCyMode = glTypeAllCyMoreCol Or iCyMode = glTypeAllCy Then
						mCyID = idsDummy
					Else
						mCyID = sCy
					End If

					If mDetailID = idsDummy Then
						GetAcctBalance(Fyear, period, SubAcctID, mCyID, "")
					Else
						GetAcctBalance(Fyear, period, SubAcctID, mCyID, mDetailID)
					End If

					' Unlike the empty branch, this opening row reuses mUID without incrementing
					' it, so detail numbering starts at mUID1.
					If Not ExecuteAccess("insert into AllSubAcctTemp values(" & mUID & "," & period & ",'" & dDate & "','',0,'" & sCy & "',0,'   期 初 余 额','" & SubAcctID & _
					"','',0," & g_BegBal & "," & g_BegBalB & ",'" & sSqlWhere & "','','','',0,0,0,0)", True) Then Exit Sub

					' When dtVchDate is missing or empty, the method leaves here, and tAllSub and
					' SubAllCount keep their earlier values.
					If dtVchDate Is Nothing Then Exit Sub

					If dtVchDate.Rows.Count = 0 Then Exit Sub

					TheAcct = String.Empty

					' Each year and period in dtVchDate picks out its own detail rows. A period
					' with no rows produces no output at all, not even totals.
					For mi As Integer = 0 To dtVchDate.Rows.Count - 1
						Dim iY As Integer = CInt(dtVchDate.Rows(mi).Item("FYear"))
						Dim iP As Integer = CInt(dtVchDate.Rows(mi).Item("Period"))
						Dim Rsrs() As DataRow = rsTemp.Select("FYear='" & iY & "' and Period='" & iP & "'")
						If Not (Rsrs Is Nothing) Then
							If Rsrs.Length > 0 Then
								For nj As Integer = 0 To Rsrs.Length - 1
									mUID = mUID + 1
									Dim Vch As String
									Explanation = VIsDBNulls(Rsrs(nj).Item("Explanation"), 0)
									If Explanation = "" Then
										Explanation = getExplanation(CStr(Rsrs(nj).Item("VoucherID")), SubAcctID)
									End If
									Vch = VIsDBNulls(Rsrs(nj).Item("VoucherID"), 0)
									'Vch中涉及多科目时，不显示辅助部门；
									Dim rswidth() As DataRow = tTrans.Select("voucherID='" & Vch & "' and AccountID not like '" & VB.Left(SubAcctID, IntLevenls()) & "%'")
									If Not rswidth Is Nothing Then
										If rswidth.Length = 0 Then
											rswidth = tTrans.Select("voucherID='" & Vch & "' and AccountID<>'" & SubAcctID & "'")
											If rswidth Is Nothing Then
												Exit For
											End If
										End If
										If rswidth.Length > 0 Then
											TheAcct = VIsDBNulls(rswidth(0).Item("AccountID"), 0)
										End If
									Else
										Exit For
									End If
									period = CInt(Rsrs(nj).Item("period"))
									Fyear = CInt(Rsrs(nj).Item("Fyear"))
									mnDate = CDate(Rsrs(nj).Item("dtdate"))
									sCy = VIsDBNulls(Rsrs(nj).Item("CurrencyID"), 0)

									If Not SlFilterTemp.schkShowSubAcct Then
										lAmountFor = CDbl(VIsDBNulls(Rsrs(nj).Item("SAmountFor"), 1))
										lRateDebit = CDbl(VIsDBNulls(Rsrs(nj).Item("SDebitTotal"), 1))
										dblCredit = CDbl(VIsDBNulls(Rsrs(nj).Item("SCreditTotal"), 1))
									Else
										lAmountFor = CDbl(VIsDBNulls(Rsrs(nj).Item("AmountFor"), 1))
										lRateDebit = CDbl(VIsDBNulls(Rsrs(nj).Item("DebitTotal"), 1))
										dblCredit = CDbl(VIsDBNulls(Rsrs(nj).Item("CreditTotal"), 1))
									End If


									' In foreign-currency mode, lBalance follows the foreign
									' amount, adding AmountFor on debit rows and subtracting it
									' otherwise; for example, opening 100 plus a debit of 20 gives
									' 120. lbegbalb follows the base amounts. In the other modes,
									' lBalance runs as opening + debit - credit and lbegbalb
									' copies it.
									If iCyMode = glTypeForCy Then
										If mUID = mUID1 Then
											If lRateDebit <> 0 Then
												lBalance = g_BegBal + lAmountFor
											Else
												lBalance = g_BegBal - lAmountFor
											End If
											lbegbalb = g_BegBalB + lRateDebit - dblCredit
										Else
											If lRateDebit <> 0 Then
												lBalance = lBalance + lAmountFor
												lbegbalb = lbegbalb + lRateDebit
											Else
												lBalance = lBalance - lAmountFor
												lbegbalb = lbegbalb - dblCredit
											End If
										End If
									Else
										If mUID = mUID1 Then
											lBalance = g_BegBal + lRateDebit - dblCredit
										Else
											lBalance += lRateDebit - dblCredit
										End If
										lbegbalb = lBalance
									End If

									' The last two values are the running balances. A failed
									' insert leaves only the row loop, so the period totals are
									' still written.
									If Not ExecuteAccess("insert into  AllSubAcctTemp values (" & mUID & "," & period & ",'" & mnDate & "','" & Rsrs(nj).Item("groupname") & "'," & Rsrs(nj).Item("groupnumber") & _
										",'" & sCy & "'," & VIsDBNulls(Rsrs(nj).Item("ExchangeRate"), 1) & ",'" & CheckSQL(Explanation) & "','" & SubAcctID & "','" & TheAcct & "'," & lAmountFor & "," & lRateDebit & "," & dblCredit & ",'" & sSqlWhere & "','" & Rsrs(nj).Item("SettleType") & "','" & Rsrs(nj).Item("SettleNo") & "','" & Rsrs(nj).Item("TransNo") & "',0,0," & lBalance & "," & lbegbalb & ")", True) Then Exit For

									nPeriod = DateTime.DaysInMonth(Fyear, period)
									' mVchDate becomes the last day of the row's period and dates
									' the period-total rows written after the loop.
									mVchDate = Fyear & "-" & period & "-" & nPeriod             '制单日期

									'如果是银行科目，生成本日合计
									If IsBankCashAcct(SubAcctID) Then
										If Not GetDaySumDebitCredit(SubAcctID, sCy, mnDate) Then Exit For

										If nj < Rsrs.Length - 1 Then    '不是最后一行
											If mnDate <> CDate(Rsrs(nj + 1).Item("dtdate")) Then
												mUID = mUID + 1
												If Not ExecuteAccess("insert into AllSubAcctTemp values(" & mUID & "," & period & ",'" & mnDate & "','',0,'" & sCy & "',0,'   本 日 合 计','" & SubAcctID & "',''," & lAmountFor & "," & g_DeBalST & "," & g_CrBalST & ",'" & sSqlWhere & "','','','',0,0," & lBalance & "," & lbegbalb & ")", True) Then Exit For
											End If

										Else
											mUID = mUID + 1
											If Not ExecuteAccess("insert into AllSubAcctTemp values(" & mUID & "," & period & ",'" & mnDate & "','',0,'" & sCy & "',0,'   本 日 合 计','" & SubAcctID & "',''," & lAmountFor & "," & g_DeBalST & "," & g_CrBalST & ",'" & sSqlWhere & "','','','',0,0," & lBalance & "," & lbegbalb & ")", True) Then Exit For
										End If

									End If

								Next nj

								'获取期初
								If iCyMode = glTypeAllCyMoreCol Or iCyMode = glTypeAllCy Then
									mCyID = idsDummy
								Else
									mCyID = sCy
								End If

								If mDetailID = idsDummy Then
									GetAcctBalance(Fyear, period, SubAcctID, mCyID, "")
								Else
									GetAcctBalance(Fyear, period, SubAcctID, mCyID, mDetailID)
								End If

								' The period-total and year-to-date rows carry the final running
								' balances of the period.
								mUID = mUID + 1
								'本期合计
								If Not ExecuteAccess("insert into AllSubAcctTemp values(" & mUID & "," & period & ",'" & mVchDate & "','',0,'" & sCy & "',0,'   本 期 合 计','" & SubAcctID & _
								"','',0," & g_DeBal & "," & g_CrBal & ",'" & sSqlWhere & "','','','',"& _
								 g_DeBalB & "," & g_CrBalB & "," & lBalance & "," & lbegbalb & ")", True) Then Exit Sub
								mUID = mUID + 1
								'本年累计
								If Not ExecuteAccess("insert into AllSubAcctTemp values(" & mUID & "," & period & ",'" & mVchDate & "','',0,'" & sCy & "',0,'   本 年 累 计','" & SubAcctID & _
								"','',0," & g_YtdDeBal & "," & g_YtdCrBal & ",'" & sSqlWhere & "','','','',"& _
								 g_YtdDeBalB & "," & g_YtdCrBalB & "," & lBalance & "," & lbegbalb & ")", True) Then Exit Sub
							End If
							Rsrs = Nothing
						End If
					Next mi

				End If
				rsTemp = Nothing

			End If

			' All rows for this account are reloaded in UID order, including rows written by
			' earlier calls with the same SubAcctID.
			tAllSub = SelectRecord("select * from AllSubAcctTemp where AccountID='" & SubAcctID & "' order by UID").Tables(0)


			If tAllSub Is Nothing Then Exit Sub

			SubAllCount = tAllSub.Rows.Count

		Catch ex As Exception
			' The error is logged and shown, and rows already inserted stay in AllSubAcctTemp.
			WriteErrorLogs(ex.ToString)
			MsgShow(ex, "25025", "生成数据失败。", "")
		End Try
	End Sub

End Class
