' Builds the text and background colour of one row in the bank journal grid. LoadCnLdgFillRow maps
' a grid row to a data record and writes the row into strRowData, and it may change the row's
' background through clrBack. The layout is picked first by iCyMode, which selects
' glTypeAllCyMoreCol, glTypeBaseCy or glTypeAllCy, or glTypeForCy. Within each mode it is picked
' by the record's mExp label: opening balance (期 初 余 额), ordinary entry, daily total (本 日 合 计),
' period total (本 期 合 计) or year-to-date total (本 年 累 计). Balance values come from form state such
' as cn_BegBal, FEndBal, FEndBal_B and the cn_ period and year sums, and CJnlFltTemp flags switch
' sub-rows, money display and zero balances. Exceptions are logged and reported, not raised.
Partial Public Class frmBankJnl
	Inherits frmCommon
	
	''' <summary>
	''' Only strRowData and clrBack are written; lRow is read but never changed. strRowData comes
	''' back as received in three cases: a guard exits, the record is a plain entry while
	''' schkShowSub is off, or iCyMode matches none of the three modes. In those cases the caller's
	''' text stands.
	''' </summary>
	Private Sub LoadCnLdgFillRow(ByRef lRow As Integer, ByRef strRowData As String, ByRef clrBack As UInteger)
		' Holds the balance direction from getstrBalanceFDC. It starts from cn_BegBal and is
		' recomputed from FEndBal only on entry and daily-total rows, so opening, period and year
		' rows show the direction of the opening balance.
		Dim strCnLeft As String
		' Background given to period-total rows.
		Dim colSetDeBal As UInteger
		' Background given to year-to-date rows.
		Dim colSetCrBal As UInteger
		
		Try
			' Data rows begin at grid row 3, so the last row filled is CCounts + 2. For example,
			' CCounts = 10 allows rows 3 to 12, and row 13 exits at once.
			If lRow > CCounts + 2 Then Exit Sub
			' Grid row 3 maps to record 0 through lRow - 3, and row 12 maps to record 9. When the
			' lookup returns False, nothing is written for this row.
			If Not GetDataRecordValue((lRow - 3)) Then Exit Sub
			' Pads iStartPeriod to two characters, so "3" becomes "03" and an empty value becomes
			' "0". This runs on every call and alters shared form state rather than the row.
			If iStartPeriod.Length < 2 Then
                iStartPeriod = "0" & iStartPeriod
            End If
			' InStr finds the daily-total label anywhere in mExp, not only as an exact match, and
			' this check runs in every mode. The daily-total blocks below never set clrBack, so
			' this colour stands for them. Opening, period and year rows replace it.
			If InStr(g_DataV.mExp, "   本 日 合 计") > 0 Then
				clrBack = CUInt(16642801)
			End If
            ' The RGB result is turned into a string and then back into a UInteger by CUInt.
            colSetDeBal = CUInt(RGB(230, 230, 230).ToString)
            colSetCrBal = CUInt(RGB(221, 216, 170).ToString)
			' This is the default direction, taken from the opening balance.
			strCnLeft = UnPrint.Utility.getstrBalanceFDC(cn_BegBal)
			' This mode has the widest layout: entry rows add currency, exchange-rate and
			' foreign-amount places, and four Z_ pieces follow the total labels.
			If iCyMode = Utility.glTypeAllCyMoreCol Then
				' This is an exact comparison that includes the three leading spaces, so a label
				' spaced differently falls to the Else branch.
				If g_DataV.mExp = "   期 初 余 额" Then
					' The opening row carries the date, the label, the foreign opening debit and
					' credit, the direction and cn_BegBalFor.
					strRowData = UnPrint.Utility.FormatFDate & Utility.Z_ & Utility.Z_
					strRowData = strRowData & "   期 初 余 额" & Utility.Z_ & Utility.Z_ & Utility.Z_ & Utility.Z_ & Utility.Z_ & Utility.Z_
					strRowData = strRowData & Utility.Z_
					strRowData = strRowData & VIsZero(Nes(gBegDeBalFor), 0)
					strRowData = strRowData & VIsZero(Nes(gBegCrBalFor), 0)
					strRowData = strRowData & strCnLeft & Utility.Z_
					' With schkShowBal0 set, the balance goes through gFormat. Otherwise it goes
					' through VIsZero, like the debit and credit amounts.
					If CJnlFltTemp.schkShowBal0 Then
						strRowData = strRowData & gFormat(Nes(cn_BegBalFor)) & Utility.Z_
					Else
                        strRowData = strRowData & VIsZero(Nes(cn_BegBalFor), 0)
                    End If
                    ' SetDCLdgColor overrides any colour set earlier for this row.
                    clrBack = CUInt(SetDCLdgColor)
				Else
					' The entry layout is built only when schkShowSub is on. The total-row blocks
					' below build their own text whatever this flag says.
					If CJnlFltTemp.schkShowSub Then
						strRowData = UnPrint.Utility.FormatFDate() & Utility.Z_
						strRowData = strRowData & GetGroupNameNumber() & Utility.Z_
						' Entry rows take their direction from FEndBal instead of the opening
						' balance.
						strCnLeft = UnPrint.Utility.getstrBalanceFDC(FEndBal)
						strRowData = strRowData & g_DataV.mExp & Utility.Z_
						strRowData = strRowData & AcctName2 & Utility.Z_
						strRowData = strRowData & g_DataV.mSettleType & Utility.Z_
						strRowData = strRowData & g_DataV.mSettleNo & Utility.Z_
						' A daily-total row leaves the currency place empty. GetCyIDFromList is
						' called only for other rows.
						If InStr(g_DataV.mExp, "   本 日 合 计") = 0 Then
							strRowData = strRowData & GLApp.GetCyIDFromList("", g_DataV.mCyID) & Utility.Z_
						Else
                            strRowData = strRowData & Utility.Z_
                        End If
                        ' The exchange rate passes 1 as VIsZero's second argument, while the
                        ' amounts pass 0.
                        strRowData = strRowData & VIsZero(g_DataV.mExchangeRate, 1)
						' Daily-total rows get an empty piece instead of mAmountFor.
						If InStr(g_DataV.mExp, "   本 日 合 计") = 0 Then
							strRowData = strRowData & VIsZero(g_DataV.mAmountFor, 0)
						Else
                            strRowData = strRowData & Utility.Z_
                        End If
						strRowData = strRowData & VIsZero(g_DataV.mDebit, 0)
						strRowData = strRowData & VIsZero(g_DataV.mCredit, 0)
						' For ordinary entries, schkDisplayMoney decides whether the direction and
						' balance appear. When it is off, three Z_ pieces take their place.
						' Daily-total rows always show them.
						If InStr(g_DataV.mExp, "   本 日 合 计") = 0 Then
							If CJnlFltTemp.schkDisplayMoney Then
								strRowData = strRowData & strCnLeft & Utility.Z_
								If CJnlFltTemp.schkShowBal0 Then
									strRowData = strRowData & gFormat(Nes(FEndBal)) & Utility.Z_
								Else
                                    strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                                End If
                            Else
                                strRowData = strRowData & Utility.Z_ & Utility.Z_ & Utility.Z_
                            End If
                        Else
                            strRowData = strRowData & strCnLeft & Utility.Z_
                            If CJnlFltTemp.schkShowBal0 Then
                                strRowData = strRowData & gFormat(Nes(FEndBal)) & Utility.Z_
                            Else
                                strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                            End If
                        End If
                    End If
					' A daily-total row is rebuilt from its start here, replacing any text the
					' entry block produced for it. The group, account, settle-type and
					' settle-number places become idsEmpty, and the currency and foreign-amount
					' places stay empty.
					If g_DataV.mExp = "   本 日 合 计" Then
						strRowData = UnPrint.Utility.FormatFDate() & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strCnLeft = UnPrint.Utility.getstrBalanceFDC(FEndBal)
						strRowData = strRowData & g_DataV.mExp & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & Utility.Z_
                        strRowData = strRowData & VIsZero(g_DataV.mExchangeRate, 1)
						strRowData = strRowData & Utility.Z_
						strRowData = strRowData & VIsZero(g_DataV.mDebit, 0)
						strRowData = strRowData & VIsZero(g_DataV.mCredit, 0)
						strRowData = strRowData & strCnLeft & Utility.Z_
						If CJnlFltTemp.schkShowBal0 Then
							strRowData = strRowData & gFormat(Nes(FEndBal)) & Utility.Z_
                        Else
                            strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                        End If
                    End If
                    ' The period-total row uses the period sums cn_DeBal and cn_CrBal. Its
                    ' direction is still the opening one computed before the mode checks.
                    If g_DataV.mExp = "   本 期 合 计" Then
						strRowData = UnPrint.Utility.FormatFDate & Utility.Z_ & Utility.Z_ & "   本 期 合 计" & Utility.Z_ & Utility.Z_ & Utility.Z_ & Utility.Z_
						strRowData = strRowData & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & VIsZero(cn_DeBal, 0)
                        strRowData = strRowData & VIsZero(cn_CrBal, 0)
                        strRowData = strRowData & strCnLeft & Utility.Z_

                        ' The balance is left blank unless schkShowBal0 asks for it. For example,
                        ' cn_DeBal = cn_CrBal = 500 with direction "平" gives two empty pieces. A
                        ' difference of 500 against 300 always prints FEndBal.
                        If (cn_DeBal = cn_CrBal) And strCnLeft = "平" Then
                            If CJnlFltTemp.schkShowBal0 Then
                                strRowData = strRowData & gFormat(Nes(FEndBal)) & Utility.Z_
                            Else
                                strRowData = strRowData & Utility.Z_ & Utility.Z_
                            End If
                        Else
                            strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                        End If
                        ' This overrides the daily-total colour if mExp also contained that label.
                        clrBack = colSetDeBal
                    End If
					' The year-to-date row follows the period pattern but uses the cn_Ytd sums and
					' the second colour.
					If g_DataV.mExp = "   本 年 累 计" Then
						strRowData = UnPrint.Utility.FormatFDate & Utility.Z_ & Utility.Z_ & "   本 年 累 计" & Utility.Z_ & Utility.Z_ & Utility.Z_ & Utility.Z_
						strRowData = strRowData & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & VIsZero(cn_YtdDeBal, 0)
                        strRowData = strRowData & VIsZero(cn_YtdCrBal, 0)
                        strRowData = strRowData & strCnLeft & Utility.Z_

                        ' A balanced year, such as cn_YtdDeBal = cn_YtdCrBal = 1200 with direction
                        ' "平", blanks the balance unless schkShowBal0 is set.
                        If (cn_YtdDeBal = cn_YtdCrBal) And strCnLeft = "平" Then
                            If CJnlFltTemp.schkShowBal0 Then
                                strRowData = strRowData & gFormat(Nes(FEndBal)) & Utility.Z_
                            Else
                                strRowData = strRowData & Utility.Z_ & Utility.Z_
                            End If
                        Else
                            strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                        End If
                        clrBack = colSetCrBal
                    End If
				End If
				' Leaving here keeps the base-currency and foreign-currency blocks from rewriting
				' the row.
				Exit Sub
			End If
			' This mode covers the base-currency and all-currency modes. It has no currency,
			' exchange-rate or foreign-amount places, and one Z_ piece follows the total labels
			' instead of four.
			If iCyMode = glTypeBaseCy Or iCyMode = glTypeAllCy Then
				' The opening row still shows the foreign opening debit and credit and
				' cn_BegBalFor, with one fewer Z_ piece before them than the wide layout.
				If g_DataV.mExp = "   期 初 余 额" Then
                    strRowData = UnPrint.Utility.FormatFDate() & Utility.Z_ & Utility.Z_
                    strRowData = strRowData & "   期 初 余 额" & Utility.Z_ & Utility.Z_ & Utility.Z_
                    strRowData = strRowData & Utility.Z_
					strRowData = strRowData & VIsZero(Nes(gBegDeBalFor), 0)
                    strRowData = strRowData & VIsZero(Nes(gBegCrBalFor), 0)
                    strRowData = strRowData & strCnLeft & Utility.Z_
					If CJnlFltTemp.schkShowBal0 Then
						strRowData = strRowData & gFormat(Nes(cn_BegBalFor)) & Utility.Z_
					Else
                        strRowData = strRowData & VIsZero(Nes(cn_BegBalFor), 0)
                    End If
                    clrBack = CUInt(SetDCLdgColor)
				Else
					' The entry layout goes from settle number straight to debit and credit.
					If CJnlFltTemp.schkShowSub Then
						strRowData = UnPrint.Utility.FormatFDate() & Utility.Z_
						strRowData = strRowData & GetGroupNameNumber() & Utility.Z_
						strCnLeft = UnPrint.Utility.getstrBalanceFDC(FEndBal)
						strRowData = strRowData & g_DataV.mExp & Utility.Z_
						strRowData = strRowData & AcctName2 & Utility.Z_
						strRowData = strRowData & g_DataV.mSettleType & Utility.Z_
						strRowData = strRowData & g_DataV.mSettleNo & Utility.Z_
                        strRowData = strRowData & VIsZero(g_DataV.mDebit, 0)
                        strRowData = strRowData & VIsZero(g_DataV.mCredit, 0)
                        ' The schkDisplayMoney rule matches the wide layout: three Z_ pieces when
                        ' it is off, and daily totals always show the direction and balance.
                        If InStr(g_DataV.mExp, "   本 日 合 计") = 0 Then
							If CJnlFltTemp.schkDisplayMoney Then
								strRowData = strRowData & strCnLeft & Utility.Z_
								If CJnlFltTemp.schkShowBal0 Then
									strRowData = strRowData & gFormat(Nes(FEndBal)) & Utility.Z_
                                Else
                                    strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                                End If
                            Else
                                strRowData = strRowData & Utility.Z_ & Utility.Z_ & Utility.Z_
                            End If
                        Else
                            strRowData = strRowData & strCnLeft & Utility.Z_
                            If CJnlFltTemp.schkShowBal0 Then
                                strRowData = strRowData & gFormat(Nes(FEndBal)) & Utility.Z_
                            Else
                                strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                            End If
                        End If
                    End If
					' The daily-total row is rebuilt here as in the wide layout. Debit and credit
					' follow the idsEmpty places directly.
					If g_DataV.mExp = "   本 日 合 计" Then
						strRowData = UnPrint.Utility.FormatFDate & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strCnLeft = UnPrint.Utility.getstrBalanceFDC(FEndBal)
						strRowData = strRowData & g_DataV.mExp & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
                        strRowData = strRowData & VIsZero(g_DataV.mDebit, 0)
                        strRowData = strRowData & VIsZero(g_DataV.mCredit, 0)
                        strRowData = strRowData & strCnLeft & Utility.Z_
						If CJnlFltTemp.schkShowBal0 Then
							strRowData = strRowData & gFormat(Nes(FEndBal)) & Utility.Z_
                        Else
                            strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                        End If
                    End If
                    ' The period total uses the same balanced test as the wide layout. It blanks
                    ' to two pieces unless schkShowBal0 is set, then takes colSetDeBal.
                    If g_DataV.mExp = "   本 期 合 计" Then
						strRowData = UnPrint.Utility.FormatFDate & Utility.Z_ & Utility.Z_ & "   本 期 合 计" & Utility.Z_
						strRowData = strRowData & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & VIsZero(cn_DeBal, 0)
                        strRowData = strRowData & VIsZero(cn_CrBal, 0)
                        strRowData = strRowData & strCnLeft & Utility.Z_

                        If (cn_DeBal = cn_CrBal) And strCnLeft = "平" Then
                            If CJnlFltTemp.schkShowBal0 Then
                                strRowData = strRowData & gFormat(Nes(FEndBal)) & Utility.Z_
                            Else
                                strRowData = strRowData & Utility.Z_ & Utility.Z_
                            End If
                        Else
                            strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                        End If
                        clrBack = colSetDeBal
                    End If
					' The year-to-date row uses the cn_Ytd sums and colSetCrBal, with the same
					' balanced-direction test.
					If g_DataV.mExp = "   本 年 累 计" Then
						strRowData = UnPrint.Utility.FormatFDate & Utility.Z_ & Utility.Z_ & "   本 年 累 计" & Utility.Z_
						strRowData = strRowData & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & VIsZero(cn_YtdDeBal, 0)
                        strRowData = strRowData & VIsZero(cn_YtdCrBal, 0)
                        strRowData = strRowData & strCnLeft & Utility.Z_

                        If (cn_YtdDeBal = cn_YtdCrBal) And strCnLeft = "平" Then
                            If CJnlFltTemp.schkShowBal0 Then
                                strRowData = strRowData & gFormat(Nes(FEndBal)) & Utility.Z_
                            Else
                                strRowData = strRowData & Utility.Z_ & Utility.Z_
                            End If
                        Else
                            strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                        End If
                        clrBack = colSetCrBal
                    End If
				End If
				' Leaving here stops the foreign-currency check from running on this row.
				Exit Sub
			End If
			' The foreign-currency layout pairs a foreign value with a base value for each amount.
			' It shows two balances, FEndBal and FEndBal_B.
			If iCyMode = glTypeForCy Then
				If g_DataV.mExp = "   期 初 余 额" Then
                    strRowData = UnPrint.Utility.FormatFDate() & Utility.Z_ & Utility.Z_
                    strRowData = strRowData & "   期 初 余 额" & Utility.Z_ & Utility.Z_ & Utility.Z_ & Utility.Z_ & Utility.Z_
                    strRowData = strRowData & VIsZero(Nes(gBegDeBalFor), 0)
                    ' The opening row interleaves values: foreign debit, base debit, foreign
                    ' credit, base credit.
                    strRowData = strRowData & VIsZero(Nes(gBegDeBal), 0)
                    strRowData = strRowData & VIsZero(Nes(gBegCrBalFor), 0)
                    strRowData = strRowData & VIsZero(Nes(gBegCrBal), 0)
                    strRowData = strRowData & strCnLeft & Utility.Z_
					If CJnlFltTemp.schkShowBal0 Then
						strRowData = strRowData & gFormat(Nes(cn_BegBalFor)) & Utility.Z_
                        ' The base opening balance cn_BegBal follows the foreign cn_BegBalFor.
                        strRowData = strRowData & gFormat(Nes(cn_BegBal)) & Utility.Z_
                    Else
                        strRowData = strRowData & VIsZero(Nes(cn_BegBalFor), 0)
                        strRowData = strRowData & VIsZero(Nes(cn_BegBal), 0)
                    End If
                    clrBack = CUInt(SetDCLdgColor)
				Else
					' As in the other modes, the entry layout is built only when schkShowSub is
					' on.
					If CJnlFltTemp.schkShowSub Then
						strRowData = UnPrint.Utility.FormatFDate() & Utility.Z_
						strRowData = strRowData & GetGroupNameNumber() & Utility.Z_
						strCnLeft = UnPrint.Utility.getstrBalanceFDC(FEndBal)
						strRowData = strRowData & g_DataV.mExp & Utility.Z_
						strRowData = strRowData & AcctName2 & Utility.Z_
						strRowData = strRowData & g_DataV.mSettleType & Utility.Z_
						strRowData = strRowData & g_DataV.mSettleNo & Utility.Z_
                        strRowData = strRowData & VIsZero(g_DataV.mExchangeRate, 1)
                        ' mDebit picks the side on which mAmountFor is shown. For example, mDebit
                        ' = 0 and mCredit = 500 give two empty pieces and then the foreign amount
                        ' and 500 on the credit side. A nonzero mDebit fills the debit pair and
                        ' empties the credit pair.
                        If g_DataV.mDebit <> 0 Then
							strRowData = strRowData & VIsZero(g_DataV.mAmountFor, 0)
                            strRowData = strRowData & VIsZero(g_DataV.mDebit, 0)
                            strRowData = strRowData & Utility.Z_ & Utility.Z_
						Else
                            strRowData = strRowData & Utility.Z_ & Utility.Z_
                            strRowData = strRowData & VIsZero(g_DataV.mAmountFor, 0)
                            strRowData = strRowData & VIsZero(g_DataV.mCredit, 0)
                        End If
                        ' When schkDisplayMoney is off, four Z_ pieces replace the direction and
                        ' both balances.
                        If InStr(g_DataV.mExp, "   本 日 合 计") = 0 Then
							If CJnlFltTemp.schkDisplayMoney Then
								strRowData = strRowData & strCnLeft & Utility.Z_
								If CJnlFltTemp.schkShowBal0 Then
									strRowData = strRowData & gFormat(Nes(FEndBal)) & Utility.Z_
                                    strRowData = strRowData & gFormat(Nes(FEndBal_B)) & Utility.Z_
                                Else
                                    strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                                    strRowData = strRowData & VIsZero(Nes(FEndBal_B), 0)
                                End If
                            Else
                                strRowData = strRowData & Utility.Z_ & Utility.Z_ & Utility.Z_ & Utility.Z_
                            End If
                        Else
                            strRowData = strRowData & strCnLeft & Utility.Z_
                            If CJnlFltTemp.schkShowBal0 Then
                                strRowData = strRowData & gFormat(Nes(FEndBal)) & Utility.Z_
                                strRowData = strRowData & gFormat(Nes(FEndBal_B)) & Utility.Z_
                            Else
                                strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                                strRowData = strRowData & VIsZero(Nes(FEndBal_B), 0)
                            End If
                        End If
                    End If
					' The daily-total row is rebuilt with the same debit-or-credit split as entry
					' rows, driven by mDebit.
					If g_DataV.mExp = "   本 日 合 计" Then
						strRowData = UnPrint.Utility.FormatFDate & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strCnLeft = UnPrint.Utility.getstrBalanceFDC(FEndBal)
						strRowData = strRowData & g_DataV.mExp & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
                        strRowData = strRowData & VIsZero(g_DataV.mExchangeRate, 1)
                        If g_DataV.mDebit <> 0 Then
							strRowData = strRowData & VIsZero(g_DataV.mAmountFor, 0)
                            strRowData = strRowData & VIsZero(g_DataV.mDebit, 0)
                            strRowData = strRowData & Utility.Z_ & Utility.Z_
						Else
                            strRowData = strRowData & Utility.Z_ & Utility.Z_
                            strRowData = strRowData & VIsZero(g_DataV.mAmountFor, 0)
                            strRowData = strRowData & VIsZero(g_DataV.mCredit, 0)
                        End If
                        strRowData = strRowData & strCnLeft & Utility.Z_
						If CJnlFltTemp.schkShowBal0 Then
							strRowData = strRowData & gFormat(Nes(FEndBal)) & Utility.Z_
                            strRowData = strRowData & gFormat(Nes(FEndBal_B)) & Utility.Z_
                        Else
                            strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                            strRowData = strRowData & VIsZero(Nes(FEndBal_B), 0)
                        End If
                    End If
                    ' Both currencies' period sums appear as foreign and base pairs.
                    If g_DataV.mExp = "   本 期 合 计" Then
						strRowData = UnPrint.Utility.FormatFDate & Utility.Z_ & Utility.Z_ & "   本 期 合 计" & Utility.Z_ & Utility.Z_
						strRowData = strRowData & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & VIsZero(cn_DeBalFor, 0)
						strRowData = strRowData & VIsZero(cn_DeBal, 0)
                        strRowData = strRowData & VIsZero(cn_CrBalFor, 0)
                        strRowData = strRowData & VIsZero(cn_CrBal, 0)
                        strRowData = strRowData & strCnLeft & Utility.Z_

                        ' Both the base totals and the foreign totals cn_DeBalFor and cn_CrBalFor
                        ' must balance before the balance is blanked.
                        If (cn_DeBal = cn_CrBal) And (cn_DeBalFor = cn_CrBalFor) And strCnLeft = "平" Then
                            If CJnlFltTemp.schkShowBal0 Then
                                strRowData = strRowData & gFormat(Nes(FEndBal)) & Utility.Z_
                                strRowData = strRowData & gFormat(Nes(FEndBal_B)) & Utility.Z_
                            Else
                                ' Three Z_ pieces stand in for both blanked balances.
                                strRowData = strRowData & Utility.Z_ & Utility.Z_ & Utility.Z_
                            End If
                        Else
                            strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                            strRowData = strRowData & VIsZero(Nes(FEndBal_B), 0)
                        End If
                        clrBack = colSetDeBal
                    End If
					' The year-to-date row takes both currencies' sums in the same paired order as
					' the period row, then colSetCrBal.
					If g_DataV.mExp = "   本 年 累 计" Then
						strRowData = UnPrint.Utility.FormatFDate & Utility.Z_ & Utility.Z_ & "   本 年 累 计" & Utility.Z_ & Utility.Z_
						strRowData = strRowData & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & Utility.idsEmpty & Utility.Z_
						strRowData = strRowData & VIsZero(cn_YtdDeBalFor, 0)
						strRowData = strRowData & VIsZero(cn_YtdDeBal, 0)
                        strRowData = strRowData & VIsZero(cn_YtdCrBalFor, 0)
                        strRowData = strRowData & VIsZero(cn_YtdCrBal, 0)
                        strRowData = strRowData & strCnLeft & Utility.Z_

                        ' As with the period row, both the base and the foreign year-to-date
                        ' totals must balance before the balance is blanked.
                        If (cn_YtdDeBal = cn_YtdCrBal) And (cn_YtdDeBalFor = cn_YtdCrBalFor) And strCnLeft = "平" Then
                            If CJnlFltTemp.schkShowBal0 Then
                                strRowData = strRowData & gFormat(Nes(FEndBal)) & Utility.Z_
                                strRowData = strRowData & gFormat(Nes(FEndBal_B)) & Utility.Z_
                            Else
                                strRowData = strRowData & Utility.Z_ & Utility.Z_ & Utility.Z_
                            End If
                        Else
                            strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                            strRowData = strRowData & VIsZero(Nes(FEndBal_B), 0)
                        End If
                        clrBack = colSetCrBal
                    End If
				End If
			End If
		Catch exc As Exception
			' The full exception text is logged, then a message with code "34012" ("读取数据失败。") is
			' shown. The exception is not rethrown, so the caller keeps whatever strRowData held
			' when the failure happened.
			PubModel.WriteErrorLogs(exc.ToString)
			PubModel.MsgShow(exc, "34012", "读取数据失败。", "")
		End Try
	End Sub
End Class
