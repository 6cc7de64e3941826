' Builds the text of one ledger list row, and for some row kinds its background colour, from the
' data record behind a list row index. The caller passes the row index and gets the row text and
' colour back by reference. GetDataRecordValue is called first, and the rest reads g_DataV along
' with totals and balances kept on the form (cn_*, FEndBal, FEndBal_B, gBeg*). The currency mode
' iCyMode picks one of three column layouts. Within each layout, the record's explanation text
' picks the row kind: opening balance, detail, daily total, period total or year-to-date total.
' Flags on CJnlFltTemp decide whether detail rows are built and which formatter the balance
' columns use.
Option Strict Off
Option Explicit On

Partial Public Class frmCashJnl
	Inherits UnPrint.frmCommon
	
	'********************************************************************************
	'   Name:   LoadCnLdgFillRow
	'   Date:   08/26/1998
	'   Purpose: Fill LstFrm subitem with appropriate Accumulated Data
	'********************************************************************************
	Private Sub LoadCnLdgFillRow(ByRef lRow As Integer, ByRef strRowData As String, ByRef clrBack As UInteger)
		Dim strTemp1 As String
		Dim clrBalance As UInteger
		' Colours are kept as UInteger because clrBack is UInteger; they are parsed from the
		' Integer that RGB returns.
		Dim clrYtdBalance As UInteger
		
		' Any failure is logged and reported as message 33012. Because strRowData and clrBack are
		' ByRef, the caller then keeps whatever had already been assigned, which may be a partly
		' built row.
		Try
			' Record index is lRow - 3, so the highest accepted row is CCounts + 2. For example,
			' with CCounts = 10, row 12 reads record 9 and row 13 returns at once.
			If lRow > CCounts + 2 Then Exit Sub
			' When the record cannot be read, the method returns with strRowData and clrBack
			' exactly as the caller passed them.
			If Not GetDataRecordValue(lRow - 3) Then Exit Sub
			
			' Pads the form-level field in place, so the change persists across calls. Only one
			' zero is added: "5" becomes "05", while an empty value becomes just "0".
			If iStartPeriod.Length < 2 Then iStartPeriod = "0" & iStartPeriod
			
			' A substring test, so any explanation containing the daily-total marker gets this
			' fixed colour. The daily-total blocks below never reset clrBack, so this colour is
			' the one those rows keep.
			If InStr(g_DataV.mExp, "   本 日 合 计") > 0 Then
				clrBack = UInteger.Parse(CStr(16642801))
			End If
			
			' RGB packs R + G*256 + B*65536. For example, (230, 230, 230) gives 230 + 58880 +
			' 15073280 = 15132390, which is then parsed into a UInteger.
			clrBalance = UInteger.Parse(RGB(230, 230, 230).ToString())
			clrYtdBalance = UInteger.Parse(RGB(221, 216, 170).ToString()) '本年合计
			
			' strTemp1 starts from the opening balance. Only the detail and daily-total blocks
			' recompute it from FEndBal. So the period and year total rows use the FEndBal value
			' only when schkShowSub ran first, and the cn_BegBal value otherwise.
			strTemp1 = Utility.getstrBalanceFDC(cn_BegBal)
			
			' Three layouts follow: this one with currency, rate and foreign-amount columns; the
			' base-currency one without them; and the foreign-currency one with paired
			' foreign/base amounts. Any other iCyMode value builds no text.
			If iCyMode = glTypeAllCyMoreCol Then
				
				If g_DataV.mExp = "   期 初 余 额" Then
					strRowData = FormatFDate & Z_ & Z_
					strRowData = strRowData & "   期 初 余 额" & Z_ & Z_ & Z_ & Z_ & Z_
					' Only the foreign opening debit and credit are shown here, followed by the
					' debit/credit indicator that strTemp1 holds.
					strRowData = strRowData & GLApp.VIsZero(Nes(gBegDeBalFor)) & GLApp.VIsZero(Nes(gBegCrBalFor)) & strTemp1 & Z_
					
					' With schkShowBal0 set, the balance goes through gFormat and is followed by a
					' Z_. Otherwise it goes through GLApp.VIsZero with no trailing Z_. The same
					' split recurs in every balance column below.
					If CJnlFltTemp.schkShowBal0 Then
						strRowData = strRowData & gFormat(Nes(cn_BegBalFor)) & Z_
					Else
						strRowData = strRowData & GLApp.VIsZero(Nes(cn_BegBalFor))
					End If
					clrBack = SetDCLdgColor
					
				Else
					
					' The detail row is built for every non-opening record, total rows included.
					' The exact-match total blocks that follow replace strRowData for those rows,
					' so they must stay after this block.
					If CJnlFltTemp.schkShowSub Then
						
						strRowData = FormatFDate & Z_
						
						strRowData = strRowData & GetGroupNameNumber & Z_
						strTemp1 = Utility.getstrBalanceFDC(FEndBal)
						
						strRowData = strRowData & g_DataV.mExp & Z_
						strRowData = strRowData & AcctName2 & Z_
						
						' Currency ID and foreign amount are left out of any row whose explanation
						' contains the daily-total marker; a single Z_ stands in each position
						' instead.
						If InStr(g_DataV.mExp, "   本 日 合 计") = 0 Then
							strRowData = strRowData & GLApp.GetCyIDFromList("", g_DataV.mCyID) & Z_
						Else
							strRowData = strRowData & Z_
							
						End If
						
						strRowData = strRowData & GLApp.VIsZero(g_DataV.mExchangeRate, 1)
						
						If InStr(g_DataV.mExp, "   本 日 合 计") = 0 Then
							strRowData = strRowData & GLApp.VIsZero(g_DataV.mAmountFor)
						Else
							strRowData = strRowData & Z_
						End If
						
						strRowData = strRowData & GLApp.VIsZero(g_DataV.mDebit) & GLApp.VIsZero(g_DataV.mCredit)
						
						If InStr(g_DataV.mExp, "   本 日 合 计") = 0 Then
							' When schkDisplayMoney is off, three Z_ take the place of the
							' indicator and balance columns, so the row still ends at the same
							' column.
							If CJnlFltTemp.schkDisplayMoney Then
								strRowData = strRowData & strTemp1 & Z_
								If CJnlFltTemp.schkShowBal0 Then
									strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
								Else
									strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal))
								End If
							Else
								strRowData = strRowData & Z_ & Z_ & Z_
								
							End If
							
						Else
							
							strRowData = strRowData & strTemp1 & Z_
							If CJnlFltTemp.schkShowBal0 Then
								strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
							Else
								strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal))
							End If
						End If
						
					End If
					
					' An exact match, unlike the InStr tests above. A daily-total record therefore
					' always gets this layout, with idsEmpty in the group and account positions,
					' even when detail rows are off.
					If g_DataV.mExp = "   本 日 合 计" Then
						strRowData = FormatFDate & Z_
						strRowData = strRowData & idsEmpty & Z_
						strTemp1 = Utility.getstrBalanceFDC(FEndBal)
						strRowData = strRowData & g_DataV.mExp & Z_
						strRowData = strRowData & idsEmpty & Z_
						strRowData = strRowData & Z_
						strRowData = strRowData & GLApp.VIsZero(g_DataV.mExchangeRate, 1)
						strRowData = strRowData & Z_
						
						strRowData = strRowData & GLApp.VIsZero(g_DataV.mDebit) & GLApp.VIsZero(g_DataV.mCredit) & strTemp1 & Z_
						If CJnlFltTemp.schkShowBal0 Then
							strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
						Else
							strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal))
						End If
					End If
					
					' Period totals use the accumulated cn_DeBal/cn_CrBal, not the record's own
					' amounts.
					If g_DataV.mExp = "   本 期 合 计" Then
						strRowData = FormatFDate & Z_ & Z_ & "   本 期 合 计" & Z_ & Z_ & Z_ & Z_
						strRowData = strRowData & Z_ & GLApp.VIsZero(cn_DeBal) & GLApp.VIsZero(cn_CrBal) & strTemp1 & Z_
						' Equal debit and credit sums, together with an indicator of "平"
						' (balanced), count as a settled period. For example, with 500 against 500
						' and schkShowBal0 off, two Z_ are appended instead of a balance. Any
						' other case always shows FEndBal through VIsZero.
						If cn_DeBal = cn_CrBal And strTemp1 = "平" Then
							If CJnlFltTemp.schkShowBal0 Then
								strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_ '立计,余计
							Else
								strRowData = strRowData & Z_ & Z_
								
							End If
							
						Else
							strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal))
						End If
						
						clrBack = clrBalance
					End If
					
					' Same shape as the period total, but uses the year-to-date sums and the
					' year-total colour.
					If g_DataV.mExp = "   本 年 累 计" Then
						strRowData = FormatFDate & Z_ & Z_ & "   本 年 累 计" & Z_ & Z_ & Z_ & Z_
						strRowData = strRowData & Z_ & GLApp.VIsZero(cn_YtdDeBal) & GLApp.VIsZero(cn_YtdCrBal) & strTemp1 & Z_
						If cn_YtdDeBal = cn_YtdCrBal And strTemp1 = "平" Then
							If CJnlFltTemp.schkShowBal0 Then
								strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_ '立计,余计
							Else
								strRowData = strRowData & Z_ & Z_
								
							End If
							
						Else
							strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal))
						End If
						
						clrBack = clrYtdBalance '本年合计
					End If
					
				End If
				
			ElseIf iCyMode = glTypeBaseCy Or iCyMode = glTypeAllCy Then ' Base Currency
				
				' Same row kinds as above, but the opening row has two fewer Z_ pieces and the
				' detail row drops the currency, rate and foreign-amount columns.
				If g_DataV.mExp = "   期 初 余 额" Then
					strRowData = FormatFDate & Z_ & Z_
					strRowData = strRowData & "   期 初 余 额" & Z_ & Z_
					strRowData = strRowData & GLApp.VIsZero(Nes(gBegDeBalFor)) & GLApp.VIsZero(Nes(gBegCrBalFor)) & strTemp1 & Z_
					If CJnlFltTemp.schkShowBal0 Then
						strRowData = strRowData & gFormat(Nes(cn_BegBalFor)) & Z_
					Else
						strRowData = strRowData & GLApp.VIsZero(Nes(cn_BegBalFor))
					End If
					clrBack = SetDCLdgColor
					
				Else
					
					If CJnlFltTemp.schkShowSub Then
						
						strRowData = FormatFDate & Z_
						
						strRowData = strRowData & GetGroupNameNumber & Z_
						strTemp1 = Utility.getstrBalanceFDC(FEndBal)
						
						strRowData = strRowData & g_DataV.mExp & Z_
						strRowData = strRowData & AcctName2 & Z_
						
						' Debit and credit follow the account name directly; this layout has no
						' exchange-rate or foreign-amount columns.
						strRowData = strRowData & GLApp.VIsZero(g_DataV.mDebit) & GLApp.VIsZero(g_DataV.mCredit)
						
						If InStr(g_DataV.mExp, "   本 日 合 计") = 0 Then
							If CJnlFltTemp.schkDisplayMoney Then
								strRowData = strRowData & strTemp1 & Z_
								If CJnlFltTemp.schkShowBal0 Then
									strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
								Else
									strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal))
								End If
							Else
								strRowData = strRowData & Z_ & Z_ & Z_
								
							End If
							
						Else
							
							strRowData = strRowData & strTemp1 & Z_
							If CJnlFltTemp.schkShowBal0 Then
								strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
							Else
								strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal))
							End If
						End If
						
					End If
					
					If g_DataV.mExp = "   本 日 合 计" Then
						strRowData = FormatFDate & Z_
						strRowData = strRowData & idsEmpty & Z_
						strTemp1 = Utility.getstrBalanceFDC(FEndBal)
						strRowData = strRowData & g_DataV.mExp & Z_
						strRowData = strRowData & idsEmpty & Z_
						
						strRowData = strRowData & GLApp.VIsZero(g_DataV.mDebit) & GLApp.VIsZero(g_DataV.mCredit) & strTemp1 & Z_
						If CJnlFltTemp.schkShowBal0 Then
							strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
						Else
							strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal))
						End If
					End If
					
					If g_DataV.mExp = "   本 期 合 计" Then
						strRowData = FormatFDate & Z_ & Z_ & "   本 期 合 计" & Z_
						strRowData = strRowData & Z_ & GLApp.VIsZero(cn_DeBal) & GLApp.VIsZero(cn_CrBal) & strTemp1 & Z_
						If cn_DeBal = cn_CrBal And strTemp1 = "平" Then
							If CJnlFltTemp.schkShowBal0 Then
								strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_ '立计,余计
							Else
								strRowData = strRowData & Z_ & Z_
								
							End If
							
						Else
							strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal))
						End If
						
						clrBack = clrBalance
					End If
					
					If g_DataV.mExp = "   本 年 累 计" Then
						strRowData = FormatFDate & Z_ & Z_ & "   本 年 累 计" & Z_
						strRowData = strRowData & Z_ & GLApp.VIsZero(cn_YtdDeBal) & GLApp.VIsZero(cn_YtdCrBal) & strTemp1 & Z_
						If cn_YtdDeBal = cn_YtdCrBal And strTemp1 = "平" Then
							If CJnlFltTemp.schkShowBal0 Then
								strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_ '立计,余计
							Else
								strRowData = strRowData & Z_ & Z_
								
							End If
							
						Else
							strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal))
						End If
						
						clrBack = clrYtdBalance '本年合计
					End If
				End If
				
			ElseIf iCyMode = glTypeForCy Then
				
				' Foreign and base amounts are shown in pairs, debit pair first and then credit
				' pair. Each balance column is doubled: FEndBal, then FEndBal_B.
				If g_DataV.mExp = "   期 初 余 额" Then
					strRowData = FormatFDate & Z_ & Z_
					strRowData = strRowData & "   期 初 余 额" & Z_ & Z_ & Z_
					strRowData = strRowData & GLApp.VIsZero(Nes(gBegDeBalFor)) & GLApp.VIsZero(Nes(gBegDeBal)) & GLApp.VIsZero(Nes(gBegCrBalFor)) & GLApp.VIsZero(Nes(gBegCrBal)) & strTemp1 & Z_
					If CJnlFltTemp.schkShowBal0 Then
						strRowData = strRowData & gFormat(Nes(cn_BegBalFor)) & Z_
						strRowData = strRowData & gFormat(Nes(cn_BegBal)) & Z_
					Else
						strRowData = strRowData & GLApp.VIsZero(Nes(cn_BegBalFor))
						strRowData = strRowData & GLApp.VIsZero(Nes(cn_BegBal))
					End If
					clrBack = SetDCLdgColor
					
				Else
					
					If CJnlFltTemp.schkShowSub Then
						
						strRowData = FormatFDate & Z_
						
						strRowData = strRowData & GetGroupNameNumber & Z_
						strTemp1 = Utility.getstrBalanceFDC(FEndBal)
						
						strRowData = strRowData & g_DataV.mExp & Z_
						strRowData = strRowData & AcctName2 & Z_
						strRowData = strRowData & GLApp.VIsZero(g_DataV.mExchangeRate, 1)
						' A record fills only one side. A nonzero mDebit puts the foreign amount
						' and debit in the debit pair. Otherwise the two Z_ come first and the
						' credit pair is filled. For example, mDebit = 0 and mCredit = 200 lands
						' on the credit side, and a record with both zero does too.
						If g_DataV.mDebit <> 0 Then
							strRowData = strRowData & GLApp.VIsZero(g_DataV.mAmountFor) & GLApp.VIsZero(g_DataV.mDebit) & Z_ & Z_
						Else
							strRowData = strRowData & Z_ & Z_ & GLApp.VIsZero(g_DataV.mAmountFor) & GLApp.VIsZero(g_DataV.mCredit)
						End If
						
						If InStr(g_DataV.mExp, "   本 日 合 计") = 0 Then
							If CJnlFltTemp.schkDisplayMoney Then
								strRowData = strRowData & strTemp1 & Z_
								If CJnlFltTemp.schkShowBal0 Then
									strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
									strRowData = strRowData & gFormat(Nes(FEndBal_B)) & Z_
								Else
									strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal))
									strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal_B))
								End If
							Else
								' Four Z_ here, one more than the single-balance layouts, to cover
								' the extra base-currency balance column.
								strRowData = strRowData & Z_ & Z_ & Z_ & Z_
								
							End If
							
						Else
							
							strRowData = strRowData & strTemp1 & Z_
							If CJnlFltTemp.schkShowBal0 Then
								strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
								strRowData = strRowData & gFormat(Nes(FEndBal_B)) & Z_
							Else
								strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal))
								strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal_B))
							End If
						End If
						
					End If
					
					If g_DataV.mExp = "   本 日 合 计" Then
						strRowData = FormatFDate & Z_
						strRowData = strRowData & idsEmpty & Z_
						strTemp1 = Utility.getstrBalanceFDC(FEndBal)
						strRowData = strRowData & g_DataV.mExp & Z_
						strRowData = strRowData & idsEmpty & Z_
						
						strRowData = strRowData & GLApp.VIsZero(g_DataV.mExchangeRate, 1)
						If g_DataV.mDebit <> 0 Then
							strRowData = strRowData & GLApp.VIsZero(g_DataV.mAmountFor) & GLApp.VIsZero(g_DataV.mDebit) & Z_ & Z_
						Else
							strRowData = strRowData & Z_ & Z_ & GLApp.VIsZero(g_DataV.mAmountFor) & GLApp.VIsZero(g_DataV.mCredit)
						End If
						strRowData = strRowData & strTemp1 & Z_
						If CJnlFltTemp.schkShowBal0 Then
							strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
							strRowData = strRowData & gFormat(Nes(FEndBal_B)) & Z_
						Else
							strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal))
							strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal_B))
						End If
					End If
					
					If g_DataV.mExp = "   本 期 合 计" Then
						strRowData = FormatFDate & Z_ & Z_ & "   本 期 合 计" & Z_ & Z_
						strRowData = strRowData & Z_ & GLApp.VIsZero(cn_DeBalFor) & GLApp.VIsZero(cn_DeBal) & GLApp.VIsZero(cn_CrBalFor) & GLApp.VIsZero(cn_CrBal) & strTemp1 & Z_
						' The period counts as settled only when both the base and the foreign
						' sums match and the indicator is "平". If only one pair matches, both
						' balances are shown.
						If cn_DeBal = cn_CrBal And cn_DeBalFor = cn_CrBalFor And strTemp1 = "平" Then
							If CJnlFltTemp.schkShowBal0 Then
								strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_ '立计,余计
								strRowData = strRowData & gFormat(Nes(FEndBal_B)) & Z_
							Else
								' Three Z_ stand in for the two balance columns in this layout.
								strRowData = strRowData & Z_ & Z_ & Z_
								
							End If
							
						Else
							strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal))
							strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal_B))
						End If
						
						clrBack = clrBalance
					End If
					
					If g_DataV.mExp = "   本 年 累 计" Then
						strRowData = FormatFDate & Z_ & Z_ & "   本 年 累 计" & Z_ & Z_
						strRowData = strRowData & Z_ & GLApp.VIsZero(cn_YtdDeBalFor) & GLApp.VIsZero(cn_YtdDeBal) & GLApp.VIsZero(cn_YtdCrBalFor) & GLApp.VIsZero(cn_YtdCrBal) & strTemp1 & Z_
						' Same test as the period total, applied to the base and foreign
						' year-to-date sums.
						If cn_YtdDeBal = cn_YtdCrBal And cn_YtdDeBalFor = cn_YtdCrBalFor And strTemp1 = "平" Then
							If CJnlFltTemp.schkShowBal0 Then
								strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_ '立计,余计
								strRowData = strRowData & gFormat(Nes(FEndBal_B)) & Z_
							Else
								strRowData = strRowData & Z_ & Z_ & Z_
								
							End If
							
						Else
							strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal))
							strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal_B))
						End If
						
						clrBack = clrYtdBalance '本年合计
					End If
					
				End If
			End If
			
		Catch ex As Exception
			WriteErrorLogs(ex.ToString())
			
			' The error code and message text are passed to MsgShow unchanged. The full exception
			' is written to the log first.
			Call MsgShow(ex, "33012", "读取数据失败。", "")
		End Try
	End Sub

End Class
