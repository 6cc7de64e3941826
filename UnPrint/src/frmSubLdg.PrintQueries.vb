' Answers three events of the SubNotePrint template-printing control.
' SubNotePrint_QueryRecordCounts stores the per-page entry count in mPerEntrys and returns the
' entry counts. SubNotePrint_QueryDate returns the first and last dtdate of tSub.
' SubNotePrint_QueryData is raised per field key and entry: it loads that entry into g_DataV, then
' writes szText from it or from opening, period and year-to-date totals. QueryData's page-break
' tests read mPerEntrys, so the record counts must be queried before data.
#Region "Option and imports"

Option Strict Off
Option Explicit On

#End Region

Partial Public Class frmSubLdg
	Inherits UnPrint.frmCommon
#Region "private variable"

	'查看次记录标志
	'套打每页分录条数

	'凭证本位币币符

#End Region

	''' <summary>
	''' Fills szText for one field key of one printed entry; keys that match no case leave szText
	''' unchanged. Header keys are answered first, so they keep their text even when the entry fetch
	''' below fails and the sub exits early.
	''' </summary>
	Private Sub SubNotePrint_QueryData(ByVal szKey As String, ByVal nRecordNo As Long, ByVal nEntryNo As Long, ByRef szText As String, ByVal nRcdNo As Integer) Handles SubNotePrint.QueryData
		Try
			Dim i As Long
			Dim strAcctName As String
			Dim g As Integer
			Dim Temp() As String
			strAcctName = String.Empty
			Select Case szKey
				Case "Year" '年度
					szText = CStr(g_DataV.mYear)
				Case "PeriodRange", "Period"
					szText = LabelValue(strYearPeriod)
				Case "CyName"
					szText = LabelValue(strCy)
				Case "AcctName" '科目名称
					'  -----------------------插入
					strAcctName = getmDetailNumber("")
					' Appends the detail number in parentheses only when getmDetailNumber returns
					' text, e.g. "X" with "12" gives "X (12)".
					If strAcctName <> "" Then
						strAcctName = " (" & Trim(strAcctName) & ")"
					End If
					'  -----------------------插入
					szText = g_DataV.mFullName & strAcctName
				Case "AcctNameNoItem" '科目名称
					szText = g_DataV.mAcctName
				Case "GenAcctName" '一级科目名称
					szText = g_DataV.mFullName
					' Below level 1, only the text before the first "_" of the full name is shown,
					' e.g. "A_B_C" gives "A".
					If getAcctLevenl(g_DataV.mAcctID) > 1 Then
						Temp = g_DataV.mFullName.Split(New [Char]() {"_"c})
						szText = Temp(0).ToString()
					End If
				Case "ItemInfo" '项目信息
					Dim strSub As String
					strSub = GetVchAcctItem(g_DataV.mDetailID, 0)
					' Blanks the first character of the item text and then trims it, so a leading
					' character is dropped from the printed value.
					Mid(strSub, 1, 1) = " "
					szText = Trim(strSub)
				Case "SubAcctName"
					'  -----------------------插入
					strAcctName = getmDetailNumber("")
					If strAcctName <> "" Then
						strAcctName = " (" & Trim(strAcctName) & ")"
					End If
					'  -----------------------插入
					szText = g_DataV.mAcctName & strAcctName
				Case "AcctNumber" '科目代码
					szText = g_DataV.mAcctID
				Case "Acct" '科目
					'  -----------------------插入
					strAcctName = getmDetailNumber("")
					If strAcctName <> "" Then
						strAcctName = " (" & Trim(strAcctName) & ")"
					End If
					'  -----------------------插入
					szText = StrmAcctFullName() & strAcctName
				Case "AcctNoItem" '科目
					szText = StrmAcctFullName()

			End Select

			' Entry numbers arrive 1-based; i is the 0-based row index used by the record fetch.
			i = nEntryNo - 1
			'查看上一页与下一页下网格视图显示(包括上一条与下一条数据时)
			If CheckedPrevNext AndAlso (nEntryNo >= mPerEntrys And (SubCounts > mPerEntrys Or AllSubEntryCount > mPerEntrys)) Then
				' With no record number there is nothing to page, so no field is filled.
				If nRcdNo = 0 Then
					Exit Sub
				End If
				For g = 1 To nRcdNo - 1
					' Example: mPerEntrys = 10 and nRcdNo = 3 give g = 1 and 2, so i = 9, 10, 19
					' and 20 are page-boundary lines. i = 9 is the last line of a page and gets
					' "过次页"; i = 10 opens the next page and gets "承前页".
					If i = mPerEntrys * g - 1 Or i = mPerEntrys * g Then
						If szKey = "Exp" Or szKey = "ExpExt" Then
							'关键摘要下跳转提示
							szText = IIf(i = mPerEntrys * g - 1, "   过次页", "   承前页")
						End If
						' Boundary lines take their other fields from getPrevNextQueryData and
						' skip the normal record fetch.
						getPrevNextQueryData(szKey, szText)
						Return
					End If
				Next
				' Non-boundary lines get a row index recomputed by getCounts from the entry
				' number, page size and record number.
				i = getCounts(nEntryNo, mPerEntrys, nRcdNo)
			End If

			' Picks the record-aware fetch when ChkNotePrintViewNext is set; otherwise only the
			' row index is used.
			If ChkNotePrintViewNext Then
				If GetAllDataRecordValue(i, nRecordNo - 1) = False Then
					Exit Sub
				End If
			Else
				If GetDataRecordValue(i) = False Then
					Exit Sub
				End If
			End If
			' Row 0 is printed as the opening-balance line, with no voucher, account or amount
			' text.
			If i = 0 Then
				Select Case szKey '-----------------------插入
					Case "Year" '年度
						szText = CStr(g_DataV.mYear)
					Case "Date" '日期
						szText = CStr(g_DataV.mdtDate)
					Case "Month" '月
						szText = CStr(g_DataV.mdtDate.Month)
					Case "Day" '日
						szText = CStr(g_DataV.mdtDate.Day)
					Case "Acct", "VchNo", "Acct2", "AcctNumber2", "AcctNumber", "AcctName2", "AcctNameNoItem", "AcctNoItem" '科目、凭证号
						'  -----------------------插入
						szText = ""
					Case "Debit", "Credit", "DebitFor", "CreditFor"
						szText = CStr(0)
					Case "Exp", "ExpExt" '摘要
						szText = "   期 初 余 额"
					Case "DC" '余额方向
						szText = getstrBalanceFDC(g_BegBal)
					Case "Balance" '余额
						szText = CStr(Nes(g_BegBal))
						' In the glTypeForCy currency mode, Balance shows the g_BegBalB value
						' instead of g_BegBal.
						If iCyMode = glTypeForCy Then
							szText = CStr(Nes(g_BegBalB))
						End If
					Case "BalanceFor"
						szText = CStr(Nes(g_BegBal))
				End Select
				' Exiting here keeps the balance overrides below from replacing the
				' opening-balance text.
				Exit Sub

			Else
				Select Case szKey '-----------------------插入
					Case "Year" '年度
						szText = CStr(g_DataV.mYear)
					Case "Date" '日期
						szText = CStr(g_DataV.mdtDate)
					Case "Month" '月
						szText = CStr(g_DataV.mdtDate.Month)
					Case "Day" '日
						szText = CStr(g_DataV.mdtDate.Day)
					Case "VchNo" '凭证号
						szText = GetGroupNameNumber()
					Case "Exp" '摘要
						szText = g_DataV.mExp
					Case "ExpExt" '摘要'  -----------------------插入
						szText = g_DataV.mExp
					Case "GenAcctName" '一级科目名称
						szText = g_DataV.mFullName
						If getAcctLevenl(g_DataV.mAcctID) > 1 Then
							Temp = g_DataV.mFullName.Split(New [Char]() {"_"c})
							szText = Temp(0).ToString()
						End If
					Case "GenAcct2"
						szText = ""
						If getAcctLevenl(g_DataV.mAcctID2) = 1 Then
							szText = g_DataV.mAcctID2
						End If
						'  -----------------------插入
					Case "SubAcctName"
						'  -----------------------插入
						strAcctName = getmDetailNumber("")
						If strAcctName <> "" Then
							strAcctName = " (" & Trim(strAcctName) & ")"
						End If
						'  -----------------------插入
						szText = g_DataV.mAcctName & strAcctName
					Case "ItemInfo" '项目信息
						Dim strSub As String
						strSub = GetVchAcctItem(g_DataV.mDetailID, 0)
						Mid(strSub, 1, 1) = " "
						szText = Trim(strSub)
					Case "AcctNumber" '科目代码
						szText = g_DataV.mAcctID
					Case "AcctNumber2"
						szText = g_DataV.mAcctID2
					Case "Acct" '科目
						'  -----------------------插入
						strAcctName = getmDetailNumber("")
						If strAcctName <> "" Then
							strAcctName = " (" & Trim(strAcctName) & ")"
						End If
						'  -----------------------插入
						szText = StrmAcctFullName() & strAcctName
					Case "AcctNoItem"
						'-----------------------插入
						szText = StrmAcctFullName()

					Case "Acct2", "RelAcct" '对方科目
						szText = g_DataV.mAcctID2 & " " & AcctName2
					Case "AcctName2"
						szText = AcctName2
					Case "CyName" '币名
						'  -----------------------插入
						szText = GetCyIDFromList("", g_DataV.mCyID)
					Case "CyRate"
						' A zero exchange rate leaves CyRate with whatever text it already had.
						If g_DataV.mExchangeRate <> 0 Then
							szText = CStr(g_DataV.mExchangeRate)
						End If
					Case "Debit"
						szText = CStr(g_DataV.mDebit)
					Case "Credit"
						szText = CStr(g_DataV.mCredit)
					Case "DebitFor"
						szText = CStr(g_DataV.mDebit)
						' The foreign amount is shown on the side whose base amount is nonzero.
						' Example: mDebit = 0, mCredit = 500 and mAmountFor = 80 give DebitFor "0"
						' and CreditFor "80".
						If g_DataV.mDebit <> 0 Then
							szText = CStr(g_DataV.mAmountFor)
						End If
					Case "CreditFor"
						szText = CStr(g_DataV.mCredit)
						If g_DataV.mCredit <> 0 Then
							szText = CStr(g_DataV.mAmountFor)
						End If
				End Select
			End If
			'在合计行没时,余额的存取
			If InStr(g_DataV.mExp, "   本 日 合 计") = 0 Then

				' On rows other than the daily-total row, balances print only when
				' schkDisplayMoney is set; otherwise Balance and BalanceFor print 0 and DC prints
				' blank.
				If SlFilterTemp.schkDisplayMoney Then
					If szKey = "DC" Then
						szText = getstrBalanceFDC(FEndBal_B)
					End If
					If szKey = "Balance" Then
						szText = CStr(Nes(FEndBal_B))
					End If
					If szKey = "BalanceFor" Then
						szText = CStr(Nes(FEndBal))
					End If
				Else
					If szKey = "Balance" Or szKey = "BalanceFor" Then
						szText = CStr(0)
					End If
					If szKey = "DC" Then
						szText = ""
					End If
				End If

			Else
				' The daily-total row always prints the running balance and its direction.
				If szKey = "DC" Then
					szText = getstrBalanceFDC(FEndBal_B)
				End If
				If szKey = "Balance" Then
					szText = CStr(Nes(FEndBal_B))
				End If
				If szKey = "BalanceFor" Then
					szText = CStr(Nes(FEndBal))
				End If

			End If
			' The period-total row replaces the per-entry amounts with the period debit and credit
			' totals; glTypeForCy mode uses the B-suffixed totals for Debit and Credit.
			If g_DataV.mExp = "   本 期 合 计" Then
				Select Case szKey '-----------------------插入
					Case "Year" '年度
						szText = CStr(g_DataV.mYear)
					Case "Date" '日期
						szText = CStr(g_DataV.mdtDate)
					Case "Month" '月
						szText = CStr(g_DataV.mdtDate.Month)
					Case "Day" '日
						szText = CStr(g_DataV.mdtDate.Day)
					Case "VchNo", "Acct2", "AcctNumber2", "AcctName2" '凭证号
						szText = ""
					Case "Exp", "ExpExt" '摘要
						szText = "   本 期 合 计"
					Case "Debit"
						szText = CStr(g_DeBal)
						If iCyMode = glTypeForCy Then
							szText = CStr(g_DeBalB)
						End If
					Case "Credit"
						szText = CStr(g_CrBal)
						If iCyMode = glTypeForCy Then
							szText = CStr(g_CrBalB)
						End If
					Case "DebitFor"
						szText = CStr(g_DeBal)
					Case "CreditFor"
						szText = CStr(g_CrBal)
					Case "DC" '余额方向
						szText = getstrBalanceFDC(FEndBal_B)
					Case "Balance"
						' Balance prints 0 when debit and credit totals match in either currency
						' and the direction text is "平"; otherwise it prints Nes(FEndBal_B).
						If (g_DeBal = g_CrBal Or g_DeBalB = g_CrBalB) And getstrBalanceFDC(FEndBal_B) = "平" Then
							szText = CStr(0)
						Else

							szText = CStr(Nes(FEndBal_B))
						End If
					Case "BalanceFor"
						If (g_DeBal = g_CrBal Or g_DeBalB = g_CrBalB) And getstrBalanceFDC(FEndBal) = "平" Then
							szText = CStr(0)
						Else
							szText = CStr(Nes(FEndBal))

						End If
				End Select
			ElseIf g_DataV.mExp = "   本 年 累 计" Then
				' The year-to-date row follows the same rules as the period-total row, but uses
				' the g_Ytd totals.
				Select Case szKey '-----------------------插入
					Case "Year" '年度
						szText = CStr(g_DataV.mYear)
					Case "Date" '日期
						szText = CStr(g_DataV.mdtDate)
					Case "Month" '月
						szText = CStr(g_DataV.mdtDate.Month)
					Case "Day" '日
						szText = CStr(g_DataV.mdtDate.Day)
					Case "VchNo", "Acct2", "AcctNumber2", "AcctName2" '凭证号
						szText = ""
					Case "Exp", "ExpExt" '摘要
						szText = "   本 年 累 计"
					Case "Debit"
						szText = CStr(g_YtdDeBal)
						If iCyMode = glTypeForCy Then
							szText = CStr(g_YtdDeBalB)
						End If
					Case "Credit"
						szText = CStr(g_YtdCrBal)
						If iCyMode = glTypeForCy Then
							szText = CStr(g_YtdCrBalB)
						End If
					Case "DebitFor"
						szText = CStr(g_YtdDeBal)
					Case "CreditFor"
						szText = CStr(g_YtdCrBal)
					Case "DC" '余额方向
						szText = getstrBalanceFDC(FEndBal_B)
					Case "Balance" '余额
						If (g_YtdDeBal = g_YtdCrBal Or g_YtdDeBalB = g_YtdCrBalB) And getstrBalanceFDC(FEndBal_B) = "平" Then
							szText = CStr(0)
						Else
							szText = CStr(Nes(FEndBal_B))
						End If
					Case "BalanceFor"
						If (g_YtdDeBal = g_YtdCrBal Or g_YtdDeBalB = g_YtdCrBalB) And getstrBalanceFDC(FEndBal) = "平" Then
							szText = CStr(0)
						Else
							szText = CStr(Nes(FEndBal))
						End If
				End Select
			End If
		Catch SubEx As Exception
			' Errors are logged and shown with code 25009 rather than raised to the print control,
			' so szText keeps whatever was set before the failure.
			WriteErrorLogs(SubEx.ToString())
			MsgShow(SubEx, "25009", "套打请求数据出错。", "")
		End Try

	End Sub

	''' <summary>
	''' Leaves both dates unchanged when there are no rows or tSub is Nothing; otherwise uses the
	''' dtdate of the first row and of row SubCounts - 1.
	''' </summary>
	Private Sub SubNotePrint_QueryDate(ByRef BeginDate As Date, ByRef EndDate As Date) Handles SubNotePrint.QueryDate
		If SubCounts = 0 Then Exit Sub

		If tSub IsNot Nothing Then
			BeginDate = tSub.Rows(0)("dtdate")
			EndDate = tSub.Rows(SubCounts - 1)("dtdate")
		End If
	End Sub
	Private Sub SubNotePrint_QueryRecordCounts(ByRef rCounts() As Long, ByVal PerEntrys As Integer) Handles SubNotePrint.QueryRecordCounts
		' Stored for SubNotePrint_QueryData, whose page-boundary tests depend on it.
		mPerEntrys = PerEntrys
		If ChkNotePrintViewNext Then
			rCounts = getAllSubAcctRecord()
		Else
			' Outside the record-aware mode a single count is returned, computed by
			' getPrevNextEntrys from SubCounts and the page size.
			ReDim rCounts(0)
			rCounts(0) = getPrevNextEntrys(SubCounts, PerEntrys)
		End If
	End Sub

End Class
