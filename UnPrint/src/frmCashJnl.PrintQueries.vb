' Answers the print component's callbacks for a multi-column cash journal: QueryRecordCounts
' reports how many entries each record prints, QueryDate supplies the date range, and QueryData
' returns one field's text per call. QueryRecordCounts stores the page size in mPerEntrys, and
' QueryData reads it to place "carried to next page" and "brought from previous page" rows at page
' boundaries. QueryData first fills header-style keys and then loads a row through
' GetDataRecordValue or GetAllDataRecordValue. It then chooses text for the opening-balance row, a
' detail row, or the period and year total rows. Running balances come from the shared FEndBal_B
' and FEndBal fields.
Partial Public Class frmCashJnl
    Inherits UnPrint.frmCommon

#Region "多栏发生额---回调函数开始"
    Private Sub CJnlNPrint_QueryData(ByVal szKey As String, ByVal nRecordNo As Long, ByVal nEntryNo As Long, ByRef szText As String, ByVal nRcdNo As Integer) Handles CJnlNPrint.QueryData
        'szKey -- 指定要获得的数据对象名称
        'nRecordNo -- 指定数据记录索引, 从1开始 
        'nEntryNo -- 指定分录索引, 从1开始
        'szText -- 返回数据字符串
        Try
            ' These header keys are filled before any row is loaded, so they have a value even
            ' when a later loader call returns False. The row-specific Select blocks below may
            ' overwrite them.
            Select Case szKey
                Case "Year"
                    szText = UnPrint.g_DataV.mYear '传会计年度
                Case "PeriodRange", "Period"
                    szText = LabelValue(strYearPeriod)
                Case "CyName"
                    szText = GetCyIDFromList("", g_DataV.mCyID)
                Case "AcctName"
                    szText = g_DataV.mFullName
                Case "AcctNameNoItem"
                    szText = g_DataV.mAcctName
                Case "GenAcctName"
                    szText = g_DataV.mFullName
                    ' For accounts below level 1, only the text before the first "_" is kept. For
                    ' example, "Cash_Petty" gives "Cash". A name without "_" is returned whole.
                    If getAcctLevenl(g_DataV.mAcctID) > 1 Then
                        Dim ArrStr As String() = g_DataV.mFullName.Split("_")
                        szText = ArrStr(0).ToString
                    End If
                ' ItemInfo matches but assigns nothing, so szText keeps the value the caller
                ' passed in.
                Case "ItemInfo"
                Case "SubAcctName"
                    szText = UnPrint.g_DataV.mAcctName
                Case "AcctNumber"
                    szText = UnPrint.g_DataV.mAcctID
                Case "Acct"
                    szText = StrmAcctFullName()
                Case "AcctNoItem"
                    szText = StrmAcctFullName()
            End Select

            ' Turns the 1-based entry index into a 0-based row index. Index 0 is the
            ' opening-balance row handled below.
            Dim lngTmpEntryNo As Long = nEntryNo - 1
            If CheckedPrevNext Then
                ' Page-break rows are only checked once the entry reaches the first page's end and
                ' the data exceeds one page. VB's And and Or evaluate both sides here.
                If nEntryNo >= mPerEntrys And (CCounts > mPerEntrys Or AllSubEntryCount > mPerEntrys) Then
                    If nRcdNo = 0 Then Exit Sub '没有数据时，不用加过次页承前页
                    For i As Integer = 1 To nRcdNo - 1
                        ' With mPerEntrys = 10 and nRcdNo = 3, i = 1 matches row indexes 9 and 10,
                        ' and i = 2 matches 19 and 20. The first index of each pair is the
                        ' "carried to next page" row and the second is the "brought from previous
                        ' page" row.
                        If lngTmpEntryNo = mPerEntrys * i - 1 Or lngTmpEntryNo = mPerEntrys * i Then
                            '显示承前页 or 过次页
                            If szKey = "Exp" Or szKey = "ExpExt" Then
                                szText = IIf(lngTmpEntryNo = mPerEntrys * i - 1, "   过次页", "   承前页")
                            End If
                            ' These rows return here, so no data record is loaded for them.
                            getPrevNextQueryData(szKey, szText)
                            Exit Sub
                        End If
                    Next i
                    ' For any other entry past the first page, getCounts maps the printed position
                    ' back to a data row index that skips the inserted page-break rows.
                    lngTmpEntryNo = getCounts(nEntryNo, mPerEntrys, nRcdNo)
                End If
            End If
            If ChkNotePrintViewNext Then
                ' In the all-records mode, the 1-based nRecordNo is passed as a 0-based record
                ' index. If either loader returns False, szText keeps what the first Select set.
                If Not GetAllDataRecordValue(lngTmpEntryNo, nRecordNo - 1) Then Exit Sub
            Else
                If Not GetDataRecordValue(lngTmpEntryNo) Then Exit Sub
            End If

            ' Row 0 prints opening balances. Whenever iCyMode differs from glTypeForCy, the
            ' base-currency columns show the foreign-currency figures instead.
            If lngTmpEntryNo = 0 Then
                Select Case szKey
                    Case "Year"
                        szText = UnPrint.g_DataV.mYear
                    Case "Date"
                        szText = g_DataV.mdtDate
                    Case "Month"
                        szText = g_DataV.mdtDate.Month
                    Case "Day"
                        szText = g_DataV.mdtDate.Day
                    Case "Acct", "VchNo", "Acct2", "AcctNumber2", "AcctNumber", "AcctName2", "AcctNameNoItem", "AcctNoItem"
                        szText = ""
                    Case "Debit"
                        szText = gBegDeBal
                        If iCyMode <> glTypeForCy Then szText = gBegDeBalFor
                    Case "DebitFor"
                        szText = gBegDeBalFor
                    Case "Credit"
                        szText = gBegCrBal
                        If iCyMode <> glTypeForCy Then szText = gBegCrBalFor
                    Case "CreditFor"
                        szText = gBegCrBalFor
                    Case "Exp", "ExpExt"
                        szText = "   期 初 余 额"
                    Case "DC"
                        szText = getstrBalanceFDC(cn_BegBal)
                    Case "Balance"
                        szText = Nes(cn_BegBal)
                        If iCyMode <> glTypeForCy Then szText = Nes(cn_BegBalFor)

                    Case "BalanceFor"
                        szText = Nes(cn_BegBalFor)
                End Select
                Exit Sub
            Else
                ' Detail rows take their values from g_DataV as filled by the loader above.
                Select Case szKey
                    Case "Year"
                        szText = UnPrint.g_DataV.mYear
                    Case "Date"
                        szText = UnPrint.g_DataV.mdtDate
                    Case "Month"
                        szText = UnPrint.g_DataV.mdtDate.Month
                    Case "Day"
                        szText = UnPrint.g_DataV.mdtDate.Day
                    Case "VchNo"
                        szText = GetGroupNameNumber()
                    Case "Exp", "ExpExt"
                        szText = UnPrint.g_DataV.mExp
                    Case "GenAcctName"
                        szText = g_DataV.mFullName
                        If getAcctLevenl(g_DataV.mAcctID) > 1 Then
                            Dim ArrStr As String() = g_DataV.mFullName.Split("_")
                            szText = ArrStr(0).ToString
                        End If
                    Case "GenAcct2"
                        szText = ""
                        ' GenAcct2 prints the counter account number only when that account is
                        ' level 1; otherwise the text is empty.
                        If getAcctLevenl(g_DataV.mAcctID2) = 1 Then
                            szText = g_DataV.mAcctID2
                        End If
                    Case "SubAcctName"
                        szText = UnPrint.g_DataV.mAcctName
                    Case "ItemInfo"
                    Case "AcctNumber"
                        szText = UnPrint.g_DataV.mAcctID
                    Case "AcctNumber2"
                        szText = UnPrint.g_DataV.mAcctID2
                    Case "Acct"
                        szText = StrmAcctFullName()
                    Case "AcctNoItem"
                        szText = StrmAcctFullName()

                    Case "Acct2", "RelAcct"
                        szText = AcctName2
                    Case "AcctName2"
                        szText = AcctName2
                    Case "CyName"
                        szText = GetCyIDFromList("", g_DataV.mCyID)
                    Case "CyRate"
                        ' A zero exchange rate leaves szText unchanged rather than printing 0.
                        If UnPrint.g_DataV.mExchangeRate <> 0 Then
                            szText = UnPrint.g_DataV.mExchangeRate
                        End If
                    Case "Debit"
                        szText = UnPrint.g_DataV.mDebit
                    Case "Credit"
                        szText = UnPrint.g_DataV.mCredit
                    Case "DebitFor"
                        szText = UnPrint.g_DataV.mDebit
                        ' DebitFor shows mDebit when it is zero and otherwise the foreign amount.
                        ' CreditFor below follows the same rule.
                        If UnPrint.g_DataV.mDebit <> 0 Then szText = UnPrint.g_DataV.mAmountFor
                    Case "CreditFor"
                        szText = UnPrint.g_DataV.mCredit
                        If UnPrint.g_DataV.mCredit <> 0 Then szText = UnPrint.g_DataV.mAmountFor
                End Select
            End If
            ' Rows that are not daily-total rows show running balances only when schkDisplayMoney
            ' is set; otherwise Balance prints 0 and DC is blank. Daily-total rows always show the
            ' balance.
            If InStr(UnPrint.g_DataV.mExp, "   本 日 合 计") = 0 Then
                If CJnlFltTemp.schkDisplayMoney Then
                    If szKey = "DC" Then szText = getstrBalanceFDC(FEndBal_B)
                    If szKey = "Balance" Then
                        szText = Nes(FEndBal_B)
                        If iCyMode <> glTypeForCy Then szText = Nes(FEndBal)
                    End If
                    If szKey = "BalanceFor" Then szText = Nes(FEndBal)
                Else
                    If szKey = "Balance" Or szKey = "BalanceFor" Then szText = 0
                    If szKey = "DC" Then szText = ""
                End If
            Else
                If szKey = "DC" Then szText = getstrBalanceFDC(FEndBal_B)
                If szKey = "Balance" Then
                    szText = Nes(FEndBal_B)
                    If iCyMode <> glTypeForCy Then szText = Nes(FEndBal)
                End If
                If szKey = "BalanceFor" Then szText = Nes(FEndBal)
            End If
            '增加“本期合计”“本年累计”
            If g_DataV.mExp = "   本 期 合 计" Then
                ' The period-total row replaces the amounts with the period sums cn_DeBal and
                ' cn_CrBal. This runs after the balance step above, so its values win for this
                ' row.
                Select Case szKey
                    Case "Year"
                        szText = UnPrint.g_DataV.mYear
                    Case "Date"
                        szText = UnPrint.g_DataV.mdtDate
                    Case "Month"
                        szText = UnPrint.g_DataV.mdtDate.Month
                    Case "Day"
                        szText = UnPrint.g_DataV.mdtDate.Day
                    Case "VchNo", "Acct2", "AcctNumber2", "AcctName2"
                        szText = ""
                    Case "Exp", "ExpExt"
                        szText = "   本 期 合 计"
                    Case "Debit"
                        szText = cn_DeBal
                    Case "Credit"
                        szText = cn_CrBal
                    Case "DebitFor"
                        szText = cn_DeBalFor
                        If iCyMode <> glTypeForCy Then szText = cn_DeBal

                    Case "CreditFor"
                        szText = cn_CrBalFor
                        If iCyMode <> glTypeForCy Then szText = cn_CrBal

                    Case "DC"
                        szText = getstrBalanceFDC(FEndBal_B)
                    Case "Balance"
                        ' The balance prints 0 when either the base or the foreign sums are equal
                        ' and the direction text for FEndBal_B is "平". Otherwise it shows the
                        ' running balance.
                        If (cn_DeBal = cn_CrBal Or cn_DeBalFor = cn_CrBalFor) And getstrBalanceFDC(FEndBal_B) = "平" Then
                            szText = 0
                        Else
                            szText = Nes(FEndBal_B)
                            If iCyMode <> glTypeForCy Then szText = Nes(FEndBal)
                        End If
                    Case "BalanceFor"
                        If (cn_DeBal = cn_CrBal Or cn_DeBalFor = cn_CrBalFor) And getstrBalanceFDC(FEndBal) = "平" Then
                            szText = 0
                        Else
                            szText = Nes(FEndBal)
                        End If
                End Select
            ElseIf g_DataV.mExp = "   本 年 累 计" Then
                ' The year-to-date row uses the cn_Ytd sums with the same zero-balance rule as the
                ' period-total row.
                Select Case szKey
                    Case "Year"
                        szText = UnPrint.g_DataV.mYear
                    Case "Date"
                        szText = UnPrint.g_DataV.mdtDate
                    Case "Month"
                        szText = UnPrint.g_DataV.mdtDate.Month
                    Case "Day"
                        szText = UnPrint.g_DataV.mdtDate.Day
                    Case "VchNo", "Acct2", "AcctNumber2", "AcctName2"
                        szText = ""
                    Case "Exp", "ExpExt"
                        szText = "   本 年 累 计"
                    Case "Debit"
                        szText = cn_YtdDeBal
                    Case "Credit"
                        szText = cn_YtdCrBal
                    Case "DebitFor"
                        szText = cn_YtdDeBalFor
                        If iCyMode <> glTypeForCy Then szText = cn_YtdDeBal

                    Case "CreditFor"
                        szText = cn_YtdCrBalFor
                        If iCyMode <> glTypeForCy Then szText = cn_YtdCrBal

                    Case "DC"
                        szText = getstrBalanceFDC(FEndBal_B)
                    Case "Balance"
                        If (cn_YtdDeBal = cn_YtdCrBal Or cn_YtdDeBalFor = cn_YtdCrBalFor) And getstrBalanceFDC(FEndBal_B) = "平" Then
                            szText = 0
                        Else
                            szText = Nes(FEndBal_B)
                            If iCyMode <> glTypeForCy Then szText = Nes(FEndBal)
                        End If


                    Case "BalanceFor"
                        If (cn_YtdDeBal = cn_YtdCrBal Or cn_YtdDeBalFor = cn_YtdCrBalFor) And getstrBalanceFDC(FEndBal) = "平" Then
                            szText = 0
                        Else
                            szText = Nes(FEndBal)
                        End If
                End Select
            End If
            Exit Sub
        Catch ex As Exception
            ' After an exception, the error is logged and shown, and szText keeps whatever was
            ' assigned before the failure.
            Call WriteErrorLogs(ex.ToString)
            MsgShow(ex, "33009", "套打请求数据出错。", "")
            Exit Sub
        End Try
    End Sub
    Private Sub CJnlNPrint_QueryDate(ByRef BeginDate As Date, ByRef EndDate As Date) Handles CJnlNPrint.QueryDate
        ' With no rows, BeginDate and EndDate are left as the caller passed them.
        If CCounts = 0 Then Exit Sub
        If Not dtCash Is Nothing Then
            ' The range is taken from the first row and row CCounts - 1 of dtCash, so CCounts must
            ' not exceed dtCash's row count.
            BeginDate = dtCash.Rows(0).Item("dtdate")
            EndDate = dtCash.Rows(CCounts - 1).Item("dtdate")
        End If
    End Sub

    Private Sub CJnlNPrint_QueryRecordCounts(ByRef rCounts() As Long, ByVal PerEntrys As Integer) Handles CJnlNPrint.QueryRecordCounts
        ' QueryData's page-break test reads mPerEntrys, so it depends on the value stored here.
        mPerEntrys = PerEntrys
        If ChkNotePrintViewNext Then
            ' In the all-records mode, gedtAllCsAcctRecord supplies one count per record.
            ' Otherwise there is a single record whose count includes the inserted page-break
            ' rows.
            rCounts = gedtAllCsAcctRecord()

        Else
            ReDim rCounts(0)
            rCounts(0) = getPrevNextEntrys(CCounts, PerEntrys) '等于frmPrintView的nRcdNo
        End If
    End Sub

#End Region

End Class
