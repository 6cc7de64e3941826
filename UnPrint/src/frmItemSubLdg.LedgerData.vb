' Builds the subsidiary ledger for the item in the current dtItemSub row. For each account and
' detail pair listed for that item in dtItemSTemp, it queries vouchers and writes rows into the
' ItemSubTemp table: an opening balance, one row per voucher line with a running balance, a period
' total and a year-to-date total. It then reloads those rows into tSub and sizes the ItemSLdg
' grid. The balance rows read the g_ globals, so GetAcct_ItemBalance must run before each group of
' inserts. lngEntry numbers the rows across all pairs, and _IsISubLdg records whether the build
' reached the end.
Option Explicit On
Partial Public Class frmItemSubLdg
    Inherits frmCommon

#Region "字段汇集"

    'ItemSubLdg----

#End Region

#Region "TheadSaveToItemSubLdg"

    '从数据库中读取数据生成一个SubLdg 用于汇总
    Private Sub TheadSaveToItemSubLdg()
        ' When SubAcctCount is zero, the method returns before the grid, ItemSubTemp or any flag
        ' is touched.
        If SubAcctCount = 0 Then Exit Sub
        Dim iCurrencyID As String
        Dim mYtdBalFor As Double
        Dim mAcctid As String, mDetailNumber As String
        Dim dt As Date
        Dim dtTemp As DataTable
        Dim dtVch As DataTable

        Dim iSSQL As String
        mAcctid = String.Empty

        mDetailNumber = String.Empty
        ' mItemID is used both as the filter on dtItemSTemp and in the header text set at the end.
        mItemID = Trim(VIsDBNulls(dtItemSub.Rows(ActiveAcctRow)("ItemID"), 0))
        Dim m_ItemID As String
        Dim lngEntry As Integer
        Dim iSQL As String, iTempSQL As String
        Dim iPeriod As Integer
        Dim ilen As Integer
        Dim bDate As Date, endDate As Date
        Dim iYear As Integer
        Dim ieYear As Integer
        lngEntry = 0
        m_ItemID = String.Empty
        ' The count and grid are reset here. The grid is later resized to ItemSubCount + 2 rows.
        ItemSubCount = 0
        ItemSLdg.Face.Rows = 2
        ' ItemSubTemp is emptied before any insert, and lngEntry starts at zero. Rows therefore
        ' get uid 1..n in insert order. If the delete fails, nothing else is done.
        If ExecuteAccess("delete from ItemSubTemp", True) = False Then Exit Sub
        Dim dr() As DataRow
        Dim j, i As Integer, icount As Integer
        Dim aItemID() As String
        Dim ia As Integer


        Dim BAL As Double
        Dim BALF As Double
        Dim iTotalBal As Double, iTotalForBal As Double
        Dim iGroupname As String
        Dim ipp As Integer
        Dim iVoucherID As String
        Dim istrExp As String
        Dim td As String
        Dim newdr() As DataRow
        Dim newdr2() As DataRow
        Dim ix As Integer
        Try
            If dtItemSTemp Is Nothing Then Exit Sub
            dr = dtItemSTemp.Select("ItemID='" & mItemID & "'")

            If dr Is Nothing Then Exit Sub
            If dr.Length = 0 Then Exit Sub

            ' Each matching row is one account and detail pair. Its rows are appended after those
            ' of earlier pairs, and lngEntry keeps counting.
            For j = 0 To dr.Length - 1

                mAcctid = VIsDBNulls(dr(j)("AccountID"), 0)
                mDetailNumber = VIsDBNulls(dr(j)("DetailNumber"), 0)

                ' iSQL takes only the date range, because the later filters are appended to
                ' iTempSQL after it was added to iSQL. dtVch therefore holds every voucher and
                ' account pair in the window, which is what the opposite-account lookup needs.
                iSSQL = strSqlVch
                iSQL = "SELECT distinct voucherid,accountid from v_voucher"
                ' The window runs from day 1 of the start period to the last day of the end
                ' period. For example, period 2 of a leap year ends on day 29.
                iTempSQL = " where format(dtdate,'YYYY-MM-dd')>='" & Format(CDate(iStartYear & "-" & iStartPeriod & "-01"), "yyyy-MM-dd") & "' and  format(dtdate,'YYYY-MM-dd')<='" & Format(CDate(iEndYear & "-" & iEndPeriod & "-" & DateTime.DaysInMonth(iEndYear, iEndPeriod)), "yyyy-MM-dd") & "'"
                iSQL &= iTempSQL & "  "
                ' A currency filter is added only when the mode is neither of the two all-currency
                ' modes.
                If iCyMode <> glTypeAllCyMoreCol And iCyMode <> glTypeAllCy Then
                    iTempSQL &= " AND CurrencyID='" & CheckSQL(GetCyIDFromList(ItemSubFtTemp.cbCury.Text, "")) & "'"
                End If
                If mDetailNumber <> idsDummy And mDetailNumber <> idsEmpty Then
                    ' A list such as A,B becomes ",'A','B'". Mid then blanks the leading comma,
                    ' and Trim yields 'A','B' for the IN clause.
                    If InStr(mDetailNumber, ",") > 0 Then
                        aItemID = mDetailNumber.Split(",")
                        m_ItemID = String.Empty
                        For ia = 0 To aItemID.Length - 1
                            m_ItemID = m_ItemID & ",'" & CheckSQL(aItemID(ia).ToString) & "'"
                        Next
                        Mid(m_ItemID, 1, 1) = " "
                        iTempSQL &= " And DetailNumber in (" & Trim(m_ItemID) & ")"
                    ElseIf chkVouEny_DetailID() Then
                        iTempSQL &= " And DetailNumber like '%" & CheckSQL(mDetailNumber) & ",%'"
                    Else
                        iTempSQL &= " And DetailNumber='" & CheckSQL(mDetailNumber) & "'"
                    End If
                End If

                ' The account match is a prefix match, so sub-accounts are included. This ordering
                ' fixes the sequence in which the running balance is accumulated below.
                iTempSQL &= "  AND AccountID like '" & CheckSQL(mAcctid) & "%'  " & " Order By Dtdate,groupname,groupnumber,entryID "

                iSSQL &= iTempSQL
                ' Padding happens after the date strings were built. It affects only the later
                ' CDate calls and inserts.
                If iStartPeriod.Length < 2 Then iStartPeriod = "0" & iStartPeriod
                dtTemp = SelectRecord(iSSQL).Tables(0)
                dtVch = SelectRecord(iSQL).Tables(0)

                If dtTemp Is Nothing Then Exit Sub
                ' With no voucher lines, three rows are written for the start period only: opening
                ' balance, period total and year-to-date total.
                If dtTemp.Rows.Count = 0 Then

                    bDate = CDate(iStartYear & "-" & iStartPeriod & "-01")
                    ilen = DateTime.DaysInMonth(CInt(iStartYear), CInt(iStartPeriod))
                    endDate = CDate(iStartYear & "-" & iStartPeriod & "-" & ilen)
                    iCurrencyID = GetCyIDFromList(ItemSubFtTemp.cbCury.Text, "")
                    GetAcct_ItemBalance(CInt(iStartYear), CInt(iStartPeriod), mAcctid, iCurrencyID, mDetailNumber)

                    ' Closing balance = opening + debit − credit. For example, 100 + 30 − 20 =
                    ' 110. BALF is built the same way from the B values but replaced by BAL unless
                    ' the mode is glTypeForCy.
                    BAL = g_BegBal + g_DeBal - g_CrBal
                    BALF = g_BegBalB + g_DeBalB - g_CrBalB

                    If iCyMode <> glTypeForCy Then
                        BALF = BAL
                    End If


                    lngEntry = lngEntry + 1
                    ' Values are positional. This opening row puts g_BegBal and g_BegBalB in the
                    ' two slots that voucher rows use for debit and credit, and leaves both
                    ' balance slots zero.
                    iSSQL = "insert into ItemSubTemp values(" & lngEntry & "," & iStartPeriod & ",'" & bDate & "','',0,'" & CheckSQL(iCurrencyID) & "',0,'   期 初 余 额','" & CheckSQL(mAcctid) & "','',0," & g_BegBal & "," & g_BegBalB & ",'" & CheckSQL(mDetailNumber) & "','','','',0,0,0,0)"

                    If ExecuteAccess(iSSQL, True) = False Then Exit Sub

                    lngEntry = lngEntry + 1
                    iSSQL = "insert into ItemSubTemp values(" & lngEntry & "," & iStartPeriod & ",'" & endDate & "','',0,'" & CheckSQL(iCurrencyID) & "',0,'   本 期 合 计','" & CheckSQL(mAcctid) & "','',0," & g_DeBal & "," & g_CrBal & ",'" & CheckSQL(mDetailNumber) & "','','',''," & g_DeBalB & "," & g_CrBalB & "," & BAL & "," & BALF & ")"
                    If ExecuteAccess(iSSQL, True) = False Then Exit Sub
                    lngEntry = lngEntry + 1
                    iSSQL = "insert into ItemSubTemp values(" & lngEntry & "," & iStartPeriod & ",'" & endDate & "','',0,'" & CheckSQL(iCurrencyID) & "',0,'   本 年 累 计','" & CheckSQL(mAcctid) & "','',0," & g_YtdDeBal & "," & g_YtdCrBal & ",'" & CheckSQL(mDetailNumber) & "','','',''," & g_YtdDeBalB & "," & g_YtdCrBalB & "," & BAL & "," & BALF & ")"
                    If ExecuteAccess(iSSQL, True) = False Then Exit Sub
                Else

                    ' A missing or empty dtVchDate exits before tSub is reloaded or _IsISubLdg is
                    ' set.
                    If dtVchDate Is Nothing Then Exit Sub
                    If dtVchDate.Rows.Count = 0 Then Exit Sub

                    istrExp = String.Empty

                    For ix = 0 To dtVchDate.Rows.Count - 1

                        iYear = dtVchDate.Rows(ix)("FYear")
                        iPeriod = dtVchDate.Rows(ix)("Period")
                        ' Only year/period pairs in dtVchDate that also have voucher lines produce
                        ' rows. Other periods are skipped.
                        newdr2 = dtTemp.Select("FYear='" & iYear & "' and Period='" & iPeriod & "'")
                        If newdr2 Is Nothing Then Exit Sub
                        If newdr2.Length > 0 Then
                            ipp = VIsDBNulls(newdr2(0)("Period"), 1)
                            ieYear = VIsDBNulls(newdr2(0)("Fyear"), 1)
                            iCurrencyID = VIsDBNulls(newdr2(0)("CurrencyID"), 0)
                            bDate = CDate(ieYear & "-" & ipp & "-" & "01")
                            ' In the all-currency modes, idsDummy is passed to the balance lookup
                            ' instead of the row's currency.
                            If iCyMode = glTypeAllCyMoreCol Or iCyMode = glTypeAllCy Then
                                mCyID = idsDummy
                            Else
                                mCyID = iCurrencyID
                            End If
                            ' This runs once per period, so g_BegBal is that period's opening
                            ' balance. It must precede the opening insert below.
                            GetAcct_ItemBalance(ieYear, ipp, mAcctid, mCyID, mDetailNumber)
                            lngEntry = lngEntry + 1
                            ' icount is the uid the first voucher line of this period will get.
                            ' The lngEntry = icount tests below restart the running balance from
                            ' g_BegBal on that line.
                            icount = lngEntry + 1
                            iSSQL = "insert into ItemSubTemp values(" & lngEntry & "," & ipp & ",'" & bDate & "','',0,'" & CheckSQL(iCurrencyID) & "',0,'   期 初 余 额" & "','" & CheckSQL(mAcctid) & "','',0," & g_BegBal & "," & g_BegBalB & ",'" & CheckSQL(mDetailNumber) & "','','','',0,0,0,0)"
                            If ExecuteAccess(iSSQL, True) = False Then Exit Sub

                            For i = 0 To newdr2.Length - 1
                                lngEntry = lngEntry + 1
                                td = VIsDBNulls(newdr2(i)("AccountID"), 0)
                                iGroupname = VIsDBNulls(newdr2(i)("Explanation"), 0)
                                If iGroupname = "" Then
                                    iGroupname = getExplanation(newdr2(i)("VoucherID"), td)
                                End If
                                iVoucherID = VIsDBNulls(newdr2(i)("VoucherID"), 0)

                                ' The opposite account is the first account in the same voucher
                                ' whose code does not start with the first IntLevenls() characters
                                ' of td. Failing that, it is any account other than td; failing
                                ' both, it is empty.
                                newdr = dtVch.Select("voucherID='" & iVoucherID & "' and AccountID not like '" & Strings.Left(td, IntLevenls()) & "%'")
                                If newdr Is Nothing Then Exit For
                                If newdr.Length = 0 Then
                                    newdr = dtVch.Select("voucherID='" & iVoucherID & "' and AccountID<>'" & td & "'")
                                    If newdr Is Nothing Then Exit For
                                End If

                                If newdr.Length > 0 Then
                                    istrExp = VIsDBNulls(newdr(0)("AccountID"), 0)
                                Else
                                    istrExp = String.Empty
                                End If

                                ipp = newdr2(i)("period")
                                ieYear = newdr2(i)("Fyear")

                                dt = newdr2(i)("dtdate")
                                mYtdBalFor = VIsDBNulls(newdr2(i)("AmountFor"), 1)
                                ' iTotalForBal holds DebitTotal and iTotalBal holds CreditTotal,
                                ' despite their names.
                                iTotalForBal = VIsDBNulls(newdr2(i)("DebitTotal"), 1)
                                iTotalBal = VIsDBNulls(newdr2(i)("CreditTotal"), 1)

                                ' In glTypeForCy mode, BAL moves by AmountFor: added when the
                                ' debit is non-zero, otherwise subtracted. BALF moves by the debit
                                ' or credit. For example, with g_BegBal 100, a first line with
                                ' debit 50 and AmountFor 10 gives BAL 110 and BALF g_BegBalB + 50.
                                If iCyMode = glTypeForCy Then
                                    If lngEntry = icount Then
                                        If iTotalForBal <> 0 Then
                                            BAL = g_BegBal + mYtdBalFor
                                        Else
                                            BAL = g_BegBal - mYtdBalFor
                                        End If
                                        BALF = g_BegBalB + iTotalForBal - iTotalBal
                                    Else
                                        If iTotalForBal <> 0 Then
                                            BAL = BAL + mYtdBalFor
                                            BALF = BALF + iTotalForBal
                                        Else
                                            BAL = BAL - mYtdBalFor
                                            BALF = BALF - iTotalBal
                                        End If
                                    End If
                                Else
                                    ' In other modes, BAL runs as debit minus credit from
                                    ' g_BegBal, and BALF copies it. For example, 100 plus a debit
                                    ' of 40 gives 140, and a following credit of 15 gives 125.
                                    If lngEntry = icount Then
                                        BAL = g_BegBal + iTotalForBal - iTotalBal
                                    Else
                                        BAL = BAL + iTotalForBal - iTotalBal
                                    End If
                                    BALF = BAL
                                End If

                                iSSQL = "insert into  ItemSubTemp values (" & lngEntry & "," & ipp & ",'" & dt & "','" & CheckSQL(VIsDBNulls(newdr2(i)("groupname"), 0)) & "'," & VIsDBNulls(newdr2(i)("groupnumber"), 1) & "," _
                                    & "'" & CheckSQL(VIsDBNulls(newdr2(i)("CurrencyID"), 0)) & "'," & VIsDBNulls(newdr2(i)("ExchangeRate"), 1) & ",'" & CheckSQL(iGroupname) & "','" & CheckSQL(td) & "','" & CheckSQL(istrExp) & "'," _
                                    & "" & mYtdBalFor & "," & iTotalForBal & "," & iTotalBal & ",'" & CheckSQL(mDetailNumber) & "','" & CheckSQL(VIsDBNulls(newdr2(i)("SettleType"), 0)) & "','" & CheckSQL(VIsDBNulls(newdr2(i)("SettleNo"), 0)) & "','" & CheckSQL(VIsDBNulls(newdr2(i)("TransNo"), 0)) & "',0,0," & BAL & "," & BALF & ")"

                                ' A failed insert only leaves this period's line loop. The total
                                ' rows below are still attempted.
                                If ExecuteAccess(iSSQL, True) = False Then Exit For
                                ' endDate is taken from the last processed line's year and period,
                                ' as the last day of that month.
                                iLen = DateTime.DaysInMonth(ieYear, ipp)
                                endDate = ieYear & "-" & ipp & "-" & iLen
                            Next
                            If iCyMode = glTypeAllCyMoreCol Or iCyMode = glTypeAllCy Then
                                mCyID = idsDummy
                            Else
                                mCyID = iCurrencyID
                            End If
                            ' The totals are queried again for the last line's period. The total
                            ' rows carry the last running BAL and BALF as the closing balance.
                            GetAcct_ItemBalance(ieYear, ipp, mAcctid, mCyID, mDetailNumber)

                            lngEntry = lngEntry + 1
                            iSSQL = "insert into ItemSubTemp values(" & lngEntry & "," & ipp & ",'" & endDate & "','',0,'" & CheckSQL(iCurrencyID) & "',0,'   本 期 合 计','" & CheckSQL(mAcctid) & "','',0," & g_DeBal & "," & g_CrBal & ",'" & CheckSQL(mDetailNumber) & "','','',''," & g_DeBalB & "," & g_CrBalB & "," & BAL & "," & BALF & ")"
                            If ExecuteAccess(iSSQL, True) = False Then Exit Sub
                            lngEntry = lngEntry + 1
                            iSSQL = "insert into ItemSubTemp values(" & lngEntry & "," & ipp & ",'" & endDate & "','',0,'" & CheckSQL(iCurrencyID) & "',0,'   本 年 累 计','" & CheckSQL(mAcctid) & "','',0," & g_YtdDeBal & "," & g_YtdCrBal & ",'" & CheckSQL(mDetailNumber) & "','','',''," & g_YtdDeBalB & "," & g_YtdCrBalB & "," & BAL & "," & BALF & ")"
                            If ExecuteAccess(iSSQL, True) = False Then Exit Sub
                        End If
                    Next
                End If
            Next



            ' Ordering by uid returns the rows in the order they were inserted.
            tSub = SelectRecord("select * from ItemSubTemp order by uid").Tables(0)

            If tSub IsNot Nothing Then

                ItemSubCount = tSub.Rows.Count

                If ItemSubCount = 0 Then Exit Sub
                ItemSLdg.Face.Rows = ItemSubCount + 2
                ISubNotePrint.AcctMSG = "核算项目： " & ItemSubFtTemp.cbItemClass.Text & " - [" & mItemID & "] " & GetItemName2(mItemID)
            End If

            ' This is reached only when no early Exit Sub occurred.
            _IsISubLdg = True

        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
            MsgShow(ex, "31006", "生成数据失败。", "")
            ' Any exception is logged, shown with code 31006, and leaves the flag false.
            _IsISubLdg = False
        End Try
    End Sub

#End Region


#Region "RefreshLedgerData 查询初始化"


    ''' <summary>
    ''' RefreshLedger runs only when Acctblnl is true and is the only call given mActiveAcctRow.
    ''' TheadRefreshLedger runs either way, and an exception from either call is logged and shown
    ''' with code 31006.
    ''' </summary>
    Private Sub RefreshLedgerData(ByVal mActiveAcctRow As Integer)

        Try
            If Acctblnl = True Then
                RefreshLedger(mActiveAcctRow)
            End If
            TheadRefreshLedger()
        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
            MsgShow(ex, "31006", "生成数据失败。", "")
        End Try
    End Sub
#End Region


End Class
