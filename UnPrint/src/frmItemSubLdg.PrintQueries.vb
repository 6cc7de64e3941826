' Supplies field text to a template-printing component for the item sub-ledger through three
' handlers on ISubNotePrint: a date-range query, a per-page record-count query and a per-field
' data query keyed by szKey. QueryRecordCounts stores the page size in mPerEntrys, and QueryData
' then uses it to place carry-forward lines. In the all-items mode, getAllItemSubRecord rebuilds
' the AllItemSubTemp table and reloads tAllSub, which QueryData reads through
' GetAllDataRecordValue. Opening-balance, period-total and year-to-date rows are recognised only
' by the exact text in g_DataV.mExp, including the leading and inner spaces.
Partial Public Class frmItemSubLdg
    Inherits frmCommon

    ''' <summary>
    ''' Fills szText for one field (szKey) of one printed entry in stages. Header keys are answered
    ''' first from the current state, then carry-forward lines are handled, then row i is loaded
    ''' into g_DataV, and finally the value is chosen by the row's kind.
    ''' </summary>
    Private Sub ISubNotePrint_QueryData(ByVal szKey As String, ByVal nRecordNo As Long, ByVal nEntryNo As Long, ByRef szText As String, ByVal nRcdNo As Integer) Handles ISubNotePrint.QueryData
        Dim i As Long, strItemName As String
        Try
            strItemName = String.Empty
            ' Header keys are set before any record is loaded, so they still have text when a
            ' later step exits early. A loaded row can overwrite them in the Selects below.
            Select Case szKey
                Case "Year"
                    szText = CStr(g_DataV.mYear)
                Case "PeriodRange", "Period"
                    szText = LabelValue(strYearPeriod)
                Case "CyName"
                    szText = LabelValue(strCy)
                Case "AcctName"
                    strItemName = GetItemName2(mItemID)
                    If strItemName = "" Then
                        szText = g_DataV.mFullName
                    Else
                        szText = g_DataV.mFullName & " - " & strItemName
                    End If
                Case "AcctNameNoItem"
                    szText = g_DataV.mAcctName
                Case "GenAcctName"
                    szText = g_DataV.mFullName
                    ' Below level 1, only the text before the first underscore of the full name is
                    ' printed. For example, "Cash_Petty" prints as "Cash".
                    If getAcctLevenl(g_DataV.mAcctID) > 1 Then
                        Dim temArr() As String = g_DataV.mFullName.Split("_"c)
                        szText = temArr(0).ToString
                    End If
                Case "ItemInfo"
                    szText = mItemClsName & " - " & "[" & mItemID & "] " & GetItemName2(mItemID)
                Case "SubAcctName"
                    strItemName = GetItemName2(mItemID)
                    If strItemName = "" Then
                        szText = g_DataV.mAcctName
                    Else
                        szText = g_DataV.mAcctName & " - " & strItemName
                    End If
                Case "AcctNumber"
                    szText = g_DataV.mAcctID
                Case "Acct"
                    strItemName = GetItemName2(mItemID)
                    If strItemName = "" Then
                        szText = StrmAcctFullName()
                    Else
                        szText = StrmAcctFullName() & " - " & GetItemName2(mItemID)
                    End If
                Case "AcctNoItem"
                    szText = StrmAcctFullName()
            End Select

            ' Entry numbers start at 1 and row indexes start at 0, so entry 1 reads row 0.
            i = nEntryNo - 1
            If CheckedPrevNext Then
                ' Carry-forward lines apply only from the last line of the first page onward, and
                ' only when either the single-item count or the all-items count is larger than one
                ' page.
                If (nEntryNo >= mPerEntrys) And ((ItemSubCount > mPerEntrys) Or (AllSubEntryCount > mPerEntrys)) Then
                    ' With nRcdNo at 0 no page is checked, and only the header text set above is
                    ' returned.
                    If nRcdNo = 0 Then
                        Exit Sub
                    End If
                    Dim PageNo As Integer
                    For PageNo = 1 To nRcdNo - 1
                        ' With mPerEntrys = 10 and PageNo = 1, i = 9 (entry 10) gets "过次页"
                        ' (carried to next page) and i = 10 (entry 11) gets "承前页" (brought
                        ' forward). These lines take their other fields from getPrevNextQueryData
                        ' and never load a ledger row.
                        If (i = mPerEntrys * PageNo - 1) Or (i = mPerEntrys * PageNo) Then
                            If (szKey = "Exp") Or (szKey = "ExpExt") Then
                                szText = IIf(i = mPerEntrys * PageNo - 1, "   过次页", "   承前页")
                            End If
                            getPrevNextQueryData(szKey, szText)
                            Exit Sub
                        End If
                    Next
                    ' Lines that are not carry-forward lines have their row index replaced by
                    ' getCounts' result from the entry number, page size and nRcdNo before the
                    ' record is loaded.
                    i = getCounts(nEntryNo, mPerEntrys, nRcdNo)
                End If
            End If
            ' Loads row i into g_DataV: through the all-items table with the zero-based record
            ' number, or through the single-item list otherwise. If loading fails, the method
            ' exits and szText keeps what was set so far.
            If ChkNotePrintViewNext Then
                If GetAllDataRecordValue(i, nRecordNo - 1) Then
                Else
                    Exit Sub
                End If
            Else
                If GetDataRecordValue(i) Then
                Else
                    Exit Sub
                End If
            End If

            ' Opening-balance row: amounts print as 0 and reference fields print blank. The
            ' balance comes from g_BegBal, or from g_BegBalB when iCyMode equals glTypeForCy. The
            ' method exits here so the general row Select below never overwrites these values.
            If g_DataV.mExp = "   期 初 余 额" Then
                Select Case szKey
                    Case "Year"
                        szText = CStr(g_DataV.mYear)
                    Case "Date"
                        szText = CStr(g_DataV.mdtDate)
                    Case "Month"
                        szText = CStr(g_DataV.mdtDate.Month)
                    Case "Day"
                        szText = CStr(g_DataV.mdtDate.Day)
                    Case "Acct", "VchNo", "Acct2", "AcctNumber2", "AcctNumber", "AcctName2", "AcctNameNoItem", "AcctNoItem"
                        szText = ""
                    Case "Debit", "Credit", "DebitFor", "CreditFor"
                        szText = CStr(0)
                    Case "Exp", "ExpExt"
                        szText = "   期 初 余 额"
                    Case "DC"
                        szText = getstrBalanceFDC(g_BegBal)
                    Case "Balance"
                        szText = CStr(Nes(g_BegBal))
                        If iCyMode = glTypeForCy Then
                            szText = CStr(Nes(g_BegBalB))
                        End If
                    Case "BalanceFor"
                        szText = CStr(Nes(g_BegBal))
                End Select
                Exit Sub
            End If
            ' General detail row. It runs for total rows too, which are then overridden below;
            ' keys the total blocks do not list keep these values.
            Select Case szKey
                Case "Year"
                    szText = CStr(g_DataV.mYear)
                Case "Date"
                    szText = CStr(g_DataV.mdtDate)
                Case "Month"
                    szText = CStr(g_DataV.mdtDate.Month)
                Case "Day"
                    szText = CStr(g_DataV.mdtDate.Day)
                Case "VchNo"
                    szText = GetGroupNameNumber()
                Case "Exp", "ExpExt"
                    szText = g_DataV.mExp
                Case "GenAcctName"
                    szText = g_DataV.mFullName
                    If getAcctLevenl(g_DataV.mAcctID) > 1 Then
                        Dim temArr() As String = g_DataV.mFullName.Split("_"c)
                        szText = temArr(0).ToString
                    End If
                Case "GenAcct2"
                    szText = ""
                    ' The second account number is printed only when it is a level-1 account;
                    ' otherwise the field stays blank.
                    If getAcctLevenl(g_DataV.mAcctID2) = 1 Then
                        szText = g_DataV.mAcctID2
                    End If
                Case "SubAcctName"
                    strItemName = GetItemName2(mItemID)
                    If strItemName = "" Then
                        szText = g_DataV.mAcctName
                    Else
                        szText = g_DataV.mAcctName & " - " & strItemName
                    End If
                Case "ItemInfo"
                    szText = mItemClsName & " - " & "[" & mItemID & "] " & GetItemName2(mItemID)
                Case "AcctNumber"
                    szText = g_DataV.mAcctID
                Case "AcctNumber2"
                    szText = g_DataV.mAcctID2
                Case "Acct"
                    strItemName = GetItemName2(mItemID)
                    If strItemName = "" Then
                        szText = StrmAcctFullName()
                    Else
                        szText = StrmAcctFullName() & " - " & strItemName
                    End If
                Case "AcctNoItem"
                    szText = StrmAcctFullName()
                Case "Acct2", "RelAcct"
                    szText = g_DataV.mAcctID2 & " " & AcctName2
                Case "AcctName2"
                    szText = AcctName2
                Case "CyName"
                    szText = GetCyIDFromList("", g_DataV.mCyID)
                Case "CyRate"
                    ' With a zero rate, szText is not assigned here, so it keeps any value it had
                    ' on entry.
                    If g_DataV.mExchangeRate <> 0 Then
                        szText = CStr(g_DataV.mExchangeRate)
                    End If
                Case "Debit"
                    szText = CStr(g_DataV.mDebit)
                Case "Credit"
                    szText = CStr(g_DataV.mCredit)
                Case "DebitFor"
                    szText = CStr(g_DataV.mDebit)
                    ' The single foreign amount mAmountFor lands on the side whose base amount is
                    ' non-zero. For example, debit 100 and credit 0 print mAmountFor under
                    ' DebitFor and 0 under CreditFor.
                    If g_DataV.mDebit <> 0 Then
                        szText = CStr(g_DataV.mAmountFor)
                    End If
                Case "CreditFor"
                    szText = CStr(g_DataV.mCredit)
                    If g_DataV.mCredit <> 0 Then
                        szText = CStr(g_DataV.mAmountFor)
                    End If
                Case "DC"
                    szText = getstrBalanceFDC(FEndBal_B)
                Case "Balance"
                    szText = CStr(Nes(FEndBal_B))
                Case "BalanceFor"
                    szText = CStr(Nes(FEndBal))
            End Select
            ' Period-total row: the values set above for the listed keys are replaced with the
            ' period accumulators. Debit and Credit use the B accumulators in the glTypeForCy
            ' mode.
            If g_DataV.mExp = "   本 期 合 计" Then
                Select Case szKey
                    Case "Year"
                        szText = CStr(g_DataV.mYear)
                    Case "Date"
                        szText = CStr(g_DataV.mdtDate)
                    Case "Month"
                        szText = CStr(g_DataV.mdtDate.Month)
                    Case "Day"
                        szText = CStr(g_DataV.mdtDate.Day)
                    Case "VchNo", "Acct2", "AcctNumber2", "AcctName2"
                        szText = ""
                    Case "Exp", "ExpExt"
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
                    Case "DC"
                        szText = getstrBalanceFDC(FEndBal_B)
                    Case "Balance"
                        ' The balance prints 0 when debit and credit totals match (either pair)
                        ' and the direction text from getstrBalanceFDC is "平" (balanced).
                        ' Otherwise it prints FEndBal_B through Nes.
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
            End If
            ' Year-to-date row: same rules as the period total, but using the g_Ytd accumulators.
            If g_DataV.mExp = "   本 年 累 计" Then
                Select Case szKey
                    Case "Year"
                        szText = CStr(g_DataV.mYear)
                    Case "Date"
                        szText = CStr(g_DataV.mdtDate)
                    Case "Month"
                        szText = CStr(g_DataV.mdtDate.Month)
                    Case "Day"
                        szText = CStr(g_DataV.mdtDate.Day)
                    Case "VchNo", "Acct2", "AcctNumber2", "AcctName2"
                        szText = ""
                    Case "Exp", "ExpExt"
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
                    Case "DC"
                        szText = getstrBalanceFDC(FEndBal_B)
                    Case "Balance"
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
        Catch ex As Exception
            ' The error is logged and shown, and szText keeps whatever was assigned before the
            ' exception.
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "31009", "套打请求数据出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Reports the dates of the first and last of the first ItemSubCount rows of tSub, so these are
    ''' the range's ends only when tSub is in date order. With ItemSubCount at 0 both dates are left
    ''' unchanged.
    ''' </summary>
    Private Sub SubNotePrint_QueryDate(ByRef BeginDate As Date, ByRef EndDate As Date) Handles ISubNotePrint.QueryDate
        If ItemSubCount = 0 Then
            Exit Sub
        End If
        If tSub Is Nothing = False Then
            BeginDate = CType(tSub.Rows(0).Item("dtdate"), Date)
            EndDate = CType(tSub.Rows(ItemSubCount - 1).Item("dtdate"), Date)
        End If
    End Sub

    Private Sub SubNotePrint_QueryRecordCounts(ByRef rCounts() As Long, ByVal PerEntrys As Integer) Handles ISubNotePrint.QueryRecordCounts
        ' This must come before getAllItemSubRecord, which reads mPerEntrys to count each item's
        ' lines.
        mPerEntrys = PerEntrys
        If ChkNotePrintViewNext Then
            rCounts = getAllItemSubRecord()
        Else
            ' Single-item mode reports one count: getPrevNextEntrys' result for ItemSubCount
            ' entries at PerEntrys per page.
            ReDim rCounts(0)
            rCounts(0) = getPrevNextEntrys(ItemSubCount, PerEntrys)
        End If
    End Sub

    ''' <summary>
    ''' Returns one line count per sub-account, from getPrevNextEntrys for each item's rows. It also
    ''' rewrites AllItemSubTemp and reloads tAllSub and SubAllCount for QueryData. With no dtItemSub
    ''' or a SubAcctCount of 0, it returns a single 0.
    ''' </summary>
    Private Function getAllItemSubRecord() As Long()
        Dim rowCount As Long()
        Dim k As Integer
        Dim ItemSubs As DataRow()
        Dim idx As Integer
        Try
            ReDim rowCount(0)
            rowCount(0) = 0
            k = 0
            SubAllCount = 0
            If dtItemSub Is Nothing Then Return rowCount
            If SubAcctCount = 0 Then Return rowCount

            ReDim rowCount(SubAcctCount - 1)
            ' If the temp table cannot be cleared, it returns an all-zero array with one slot per
            ' sub-account.
            If ExecuteAccess("delete from AllItemSubTemp", True) = False Then
                Return rowCount
            End If
            For idx = 0 To SubAcctCount - 1
                ' k is the start value passed to SaveAllItemSub and grows by SubAllCount + 1 per
                ' item. The first item gets k = 1, because SubAllCount was set to 0 above.
                k = k + SubAllCount + 1
                ' mItemID is a field, so after the loop it holds the last item's ID, which
                ' QueryData's header keys then use.
                mItemID = VIsDBNulls(dtItemSub.Rows(idx)("ItemID"), 0)
                SaveAllItemSub(mItemID, k)
                ' The matched rows' count is stored in AllSubEntryCount, which QueryData's
                ' carry-forward test also reads. An item with no rows gets getPrevNextEntrys(0,
                ' mPerEntrys).
                ItemSubs = tAllSub.Select("ItemID='" & mItemID & "'")
                If ItemSubs Is Nothing Then
                    Return rowCount
                End If
                AllSubEntryCount = ItemSubs.Length
                rowCount(idx) = getPrevNextEntrys(AllSubEntryCount, mPerEntrys)
                SetMsgString("正在生成，请稍候...")
            Next
            ' Reloads the combined rows from the temp table ordered by UID; QueryData reads from
            ' this table in the all-items mode.
            tAllSub = SelectRecord("select * from AllItemSubTemp order by UID").Tables(0)
            SubAllCount = tAllSub.Rows.Count
            SetMsgString("")
            Return rowCount
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            ' On error it returns Nothing, which QueryRecordCounts passes straight back as
            ' rCounts.
            getAllItemSubRecord = Nothing
        End Try
    End Function

End Class
