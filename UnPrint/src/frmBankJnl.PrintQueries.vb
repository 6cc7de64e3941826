' Supplies field text to the BJnlNPrint template-printing component for a bank journal, through
' three event handlers. QueryRecordCounts stores the per-page entry count in mPerEntrys and
' reports how many rows each record has. QueryDate reports the first and last dates in dtCash.
' QueryData is called once per field key and entry: it loads that entry's row into g_DataV, then
' writes szText. Special rows override normal values: the opening balance at index 0,
' carry-forward lines at page boundaries, and the period and year totals marked by their
' explanation text. QueryData's page-boundary arithmetic relies on the mPerEntrys value that
' QueryRecordCounts stores.
Option Strict Off
Option Explicit On

Partial Public Class frmBankJnl
	Inherits frmCommon

    '/* 调整套打时包含下页核对状态的相关代码 */
    '/* 本次月份 按照单据量


	Private Sub CJnlNPrint_QueryData(ByVal szKey As String, ByVal nRecordNo As Long, ByVal nEntryNo As Long, ByRef szText As String, ByVal nRcdNo As Integer) Handles BJnlNPrint.QueryData
        ' Zero-based row index to load; the page-boundary code may remap it through getCounts
        ' before any row is read.
        Dim jj As Long
        Dim subYHmc() As String, subYHzh() As String

        Try
            ' These header-type keys are filled from whatever g_DataV holds before this entry's
            ' row is loaded; later blocks may overwrite szText for the same key.
            Select Case szKey
                Case "Year"
                    szText = CStr(g_DataV.mYear)
                Case "PeriodRange", "Period"
                    szText = LabelValue(strYearPeriod)
                Case "CyName"
                    szText = GetCyIDFromList("", g_DataV.mCyID)
                Case "AcctName" '科目名称（不含辅助项名称）
                    szText = g_DataV.mFullName
                Case "AcctNameNoItem"
                    szText = g_DataV.mAcctName
                Case "GenAcctName" '总帐科目名称（不含辅助项名称）
                    szText = g_DataV.mFullName
                    ' Below level 1 the full name holds "_"-joined segments, and only the first is
                    ' kept, e.g. "A_B_C" prints "A".
                    If getAcctLevenl(g_DataV.mAcctID) > 1 Then
                        subYHmc = Split(g_DataV.mFullName, "_")
                        szText = subYHmc(0).ToString
                    End If
                Case "ItemInfo"

                Case "SubAcctName"
                    szText = g_DataV.mAcctName
                Case "AcctNumber"
                    szText = g_DataV.mAcctID
                Case "Acct"
                    szText = StrmAcctFullName()
                Case "AcctNoItem"
                    szText = StrmAcctFullName()
                Case "BankName"
                    szText = gYHmc
                Case "BankAcct"
                    szText = gYHzh
            End Select
            ' nEntryNo is one-based while row indexes are zero-based.
            jj = nEntryNo - 1

            If CheckedPrevNext Then
                ' Only entries at or beyond one page's worth, and only when the total count
                ' (CCounts or AllSubEntryCount) spans more than one page, can fall on a boundary
                ' row.
                If nEntryNo >= mPerEntrys And (CCounts > mPerEntrys Or (AllSubEntryCount > mPerEntrys)) Then
                    ' With nRcdNo 0 nothing is loaded, so szText keeps only what the first Select
                    ' set.
                    If (nRcdNo = 0) Then
                        Exit Sub
                    Else
                        ' For each boundary n, index mPerEntrys*n-1 is the last row of a page and
                        ' mPerEntrys*n the first row of the next; e.g. with mPerEntrys 10, jj 9
                        ' prints "过次页" and jj 10 prints "承前页", then 19 and 20 for n 2.
                        For n As Integer = 1 To nRcdNo - 1
                            If jj = (mPerEntrys * n - 1) Or jj = (mPerEntrys * n) Then
                                If szKey = "Exp" Or szKey = "ExpExt" Then
                                    szText = IIf(jj = (mPerEntrys * n - 1), "   过次页", "   承前页")
                                End If
                                ' The other fields of a boundary row come from
                                ' getPrevNextQueryData, and the early Return skips loading a data
                                ' row for it.
                                getPrevNextQueryData(szKey, szText)
                                Return
                            End If
                        Next
                        ' Non-boundary rows are mapped by getCounts to the data index that the
                        ' normal loaders below expect.
                        jj = getCounts(nEntryNo, mPerEntrys, nRcdNo)
                    End If
                End If
            End If

            ' In multi-record mode the zero-based record index nRecordNo-1 selects which record's
            ' rows to read; if loading fails, szText is left as set so far.
            If Me.ChkNotePrintViewNext Then
                If Not GetAllDataRecordValue(jj, nRecordNo - 1) Then Exit Sub
            Else
                If Not GetDataRecordValue(jj) Then Exit Sub
            End If

            ' Index 0 is the opening-balance row: amounts come from the beginning-balance fields,
            ' account and voucher columns are blanked, and the Exit Sub keeps the later total and
            ' balance logic from touching it.
            If jj = 0 Then
                Select Case szKey
                    Case "Year"
                        szText = CStr(g_DataV.mYear)
                    Case "Date"
                        szText = CStr(g_DataV.mdtDate)
                    Case "Month"
                        szText = CStr(g_DataV.mdtDate.Month)
                    Case "Day"
                        szText = CStr(g_DataV.mdtDate.Day)
                    Case "Acct"
                        szText = ""
                    Case "VchNo"
                        szText = ""
                    Case "Acct2"
                        szText = ""
                    Case "AcctNumber2"
                        szText = ""
                    Case "AcctNumber"
                        szText = ""

                    Case "AcctName2"
                        szText = ""
                    Case "AcctNameNoItem"
                        szText = ""
                    Case "AcctNoItem"
                        szText = ""
                    Case "SetMethod"
                        szText = ""
                    Case "SetNo"
                        szText = ""

                    Case "Debit"
                        szText = CStr(gBegDeBal)
                        ' When iCyMode differs from glTypeForCy, the Debit column shows the
                        ' foreign-currency opening amount instead.
                        If iCyMode <> glTypeForCy Then
                            szText = CStr(gBegDeBalFor)
                        End If
                    Case "DebitFor"
                        szText = CStr(gBegDeBalFor)
                    Case "Credit"
                        szText = CStr(gBegCrBal)
                        If iCyMode <> glTypeForCy Then
                            szText = CStr(gBegCrBalFor)
                        End If
                    Case "CreditFor"
                        szText = CStr(gBegCrBalFor)
                    Case "Exp", "ExpExt"
                        szText = "   期 初 余 额"
                    Case "DC"
                        szText = getstrBalanceFDC(cn_BegBal)
                    Case "Balance"
                        szText = CStr(Nes(cn_BegBal)) '原来是cn_endbal 改成cn_begbal 01-08-30
                        If iCyMode <> glTypeForCy Then
                            szText = CStr(Nes(cn_BegBalFor)) '原来是cn_endbalfor 改成cn_begbalfor 01-08-30
                        End If
                    Case "BalanceFor"
                        szText = CStr(Nes(cn_BegBalFor)) '原来是cn_endbalfor 改成cn_begbalfor 01-08-30
                End Select
                Exit Sub
            Else            '按月短打的数据是从月结转中取出,按笔短打的本月部分是一笔笔分录
                ' Every other row maps the loaded g_DataV fields directly; keys not listed keep
                ' the value from the first Select or from the caller.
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
                        szText = GetGroupNameNumber() '获取凭证号
                    Case "Exp", "ExpExt"
                        szText = g_DataV.mExp
                    Case "GenAcctName" '总帐科目名称（不含辅助项名称）
                        szText = g_DataV.mFullName
                        If getAcctLevenl(g_DataV.mAcctID) > 1 Then
                            subYHmc = Split(g_DataV.mFullName, "_")
                            szText = subYHmc(0).ToString
                        End If
                    Case "GenAcct2"
                        szText = ""
                        ' The counterpart account number is printed only when it is a level-1
                        ' account; otherwise the field is blank.
                        If getAcctLevenl(g_DataV.mAcctID2) = 1 Then
                            szText = g_DataV.mAcctID2
                        End If
                    Case "SubAcctName"
                        szText = g_DataV.mAcctName
                    Case "ItemInfo"

                    Case "SetMethod"
                        szText = g_DataV.mSettleType
                    Case "SetNo"
                        szText = g_DataV.mSettleNo
                    Case "AcctNumber"
                        szText = g_DataV.mAcctID
                    Case "AcctNumber2"
                        szText = g_DataV.mAcctID2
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
                        ' A zero rate leaves szText unchanged instead of printing 0.
                        If g_DataV.mExchangeRate <> 0 Then szText = CStr(g_DataV.mExchangeRate)
                    Case "Debit"
                        szText = CStr(g_DataV.mDebit)
                    Case "Credit"
                        szText = CStr(g_DataV.mCredit)
                    Case "DebitFor"
                        ' The foreign-amount column shows mAmountFor only on the side that has a
                        ' nonzero amount; a zero debit prints mDebit, which is 0.
                        szText = CStr(g_DataV.mDebit)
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
            ' Rows whose explanation lacks the daily-total marker show the running balance only
            ' when schkDisplayMoney is set, and otherwise print 0 with a blank direction;
            ' daily-total rows always show the balance.
            If InStr(g_DataV.mExp, "   本 日 合 计") = 0 Then
                If (CJnlFltTemp.schkDisplayMoney) Then
                    If szKey = "DC" Then
                        szText = getstrBalanceFDC(FEndBal_B)
                    End If
                    If szKey = "Balance" Then
                        szText = CStr(Nes(FEndBal_B))
                        ' Outside glTypeForCy mode the Balance column shows FEndBal instead of
                        ' FEndBal_B.
                        If iCyMode <> glTypeForCy Then
                            szText = CStr(Nes(FEndBal))
                        End If
                    End If
                    If szKey = "BalanceFor" Then
                        szText = CStr(Nes(FEndBal))
                    End If
                Else
                    If (szKey) = "Balance" Or (szKey) = "BalanceFor" Then
                        szText = CStr(0)
                    End If
                    If szKey = "DC" Then
                        szText = ""
                    End If
                End If
            Else
                If (szKey) = "DC" Then
                    szText = getstrBalanceFDC(FEndBal_B)
                End If
                If (szKey) = "Balance" Then
                    szText = CStr(Nes(FEndBal_B))
                    If iCyMode <> glTypeForCy Then
                        szText = CStr(Nes(FEndBal))
                    End If
                End If
                If szKey = "BalanceFor" Then
                    szText = CStr(Nes(FEndBal))
                End If
            End If
            ' The period-total row is recognised by an exact match on its explanation, leading
            ' spaces included, and its amounts come from the cn_ period sums rather than from the
            ' row.
            If (g_DataV.mExp) = "   本 期 合 计" Then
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
                        szText = CStr(cn_DeBal)
                    Case "Credit"
                        szText = CStr(cn_CrBal)
                    Case "DebitFor"
                        szText = CStr(cn_DeBalFor)
                        ' In the other currency mode the foreign columns repeat the base-currency
                        ' period sums.
                        If iCyMode <> glTypeForCy Then
                            szText = CStr(cn_DeBal)
                        End If
                    Case "CreditFor"
                        szText = CStr(cn_CrBalFor)
                        If iCyMode <> glTypeForCy Then
                            szText = CStr(cn_CrBal)
                        End If
                    Case "DC"
                        szText = getstrBalanceFDC(FEndBal_B)
                    Case "Balance"
                        ' When either pair of sums is equal and the direction text is "平", the
                        ' balance prints 0; otherwise it prints the ending balance as in the
                        ' running-balance block above.
                        If (cn_DeBal = cn_CrBal Or cn_DeBalFor = cn_CrBalFor) And getstrBalanceFDC(FEndBal_B) = "平" Then
                            szText = CStr(0)
                        Else
                            szText = CStr(Nes(FEndBal_B))
                            If iCyMode <> glTypeForCy Then
                                szText = CStr(Nes(FEndBal))
                            End If
                        End If
                    Case "BalanceFor"
                        If (cn_DeBal = cn_CrBal Or cn_DeBalFor = cn_CrBalFor) And getstrBalanceFDC(FEndBal) = "平" Then
                            szText = CStr(0)
                        Else
                            szText = CStr(Nes(FEndBal))
                        End If
                End Select
            End If
            '/* 年累计 */
            If (g_DataV.mExp) = "   本 年 累 计" Then
                ' The year-to-date row mirrors the period-total row but draws on the cn_Ytd
                ' accumulators, with the same zero-balance rule.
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
                        szText = CStr(cn_YtdDeBal)
                    Case "Credit"
                        szText = CStr(cn_YtdCrBal)
                    Case "DebitFor"
                        szText = CStr(cn_YtdDeBalFor)
                        If iCyMode <> glTypeForCy Then
                            szText = CStr(cn_YtdDeBal)
                        End If
                    Case "CreditFor"
                        szText = CStr(cn_YtdCrBalFor)
                        If iCyMode <> glTypeForCy Then
                            szText = CStr(cn_YtdCrBal)
                        End If
                    Case "DC"
                        szText = getstrBalanceFDC(FEndBal_B)
                    Case "Balance"
                        If (cn_YtdDeBal = cn_YtdCrBal Or cn_YtdDeBalFor = cn_YtdCrBalFor) And getstrBalanceFDC(FEndBal_B) = "平" Then
                            szText = CStr(0)
                        Else
                            szText = CStr(Nes(FEndBal_B))
                            If iCyMode <> glTypeForCy Then
                                szText = CStr(Nes(FEndBal))
                            End If
                        End If
                    Case "BalanceFor"
                        If (cn_YtdDeBal = cn_YtdCrBal Or cn_YtdDeBalFor = cn_YtdCrBalFor) And getstrBalanceFDC(FEndBal) = "平" Then
                            szText = CStr(0)
                        Else
                            szText = CStr(Nes(FEndBal))
                        End If
                End Select
            End If
        Catch ex As Exception
            ' Errors are logged and shown under code 34009 but not rethrown, so printing goes on
            ' with whatever szText held when the failure happened.
            WriteErrorLogs(ex.ToString())
            MsgShow(ex, "34009", "套打请求数据出错。", "")
        End Try
    End Sub

	Private Sub BJnlNPrint_QueryDate(ByRef BeginDate As Date, ByRef EndDate As Date) Handles BJnlNPrint.QueryDate
        ' With no rows the caller's dates are left untouched.
        If CCounts = 0 Then Exit Sub
        If dtCash IsNot Nothing Then
            ' Dates come from the first row and from row CCounts-1, so CCounts must not exceed the
            ' number of rows in dtCash.
            BeginDate = CDate(dtCash.Rows.Item(0)("dtdate"))
            EndDate = CDate(dtCash.Rows.Item(CCounts - 1)("dtdate"))
        End If
	End Sub
	
	Private Sub BJnlNPrint_QueryRecordCounts(ByRef rCounts() As Long, ByVal PerEntrys As Integer) Handles BJnlNPrint.QueryRecordCounts
        ' Kept for QueryData, whose boundary arithmetic divides entries into pages of this size.
        mPerEntrys = PerEntrys '/* 支持设置 单据量

        ' Multi-record mode takes one count per record from gedtAllCsAcctRecord; otherwise a
        ' single count is derived by getPrevNextEntrys from CCounts and the page size.
        If ChkNotePrintViewNext Then
            rCounts = Me.gedtAllCsAcctRecord()
        Else
            ReDim rCounts(0)
            rCounts(0) = getPrevNextEntrys(CCounts, PerEntrys)
        End If
    End Sub
	
End Class
