' Builds the text of one subsidiary-ledger grid row from the current record and the form's running
' totals, and picks that row's background colour. LoadSubLdgFillRow fills the row given by lRow:
' rows from 3 up map to records through GetDataRecordValue(lRow - 3), row 3 is the opening-balance
' line, and rows SubCounts + 1 and SubCounts + 2 are the period and year-to-date totals. The
' column layout depends on iCyMode, with one branch for each group of modes. Within each branch it
' also depends on whether the row is an opening, detail, daily-total, period-total or year-to-date
' row. The row text and colour go back through the ByRef parameters, and exceptions are logged and
' shown, never rethrown.
Option Strict Off
Option Explicit On
Partial Public Class frmSubLdg
    Inherits frmCommon

    '科目条数

    '科目名称

    Private Sub LoadSubLdgFillRow(ByRef lRow As Integer, ByRef strRowData As String, ByRef clrBack As UInt32)
        ' strRowData and clrBack are outputs; an exception part-way through is caught below, so
        ' strRowData can be left partly built.
        Try
            ' Rows past the year-to-date row leave both outputs untouched; with SubCounts = 10,
            ' row 12 is the year-to-date row and row 13 exits here.
            If lRow > SubCounts + 2 Then Exit Sub
            ' The default colour is set before the record lookup, so a row whose record cannot be
            ' loaded still gets it while strRowData stays unchanged.
            clrBack = SepLdgRowColor(lRow)
            ' Grid row 3 maps to record 0, row 4 to record 1, and so on; g_DataV is only read
            ' after this returns True.
            If GetDataRecordValue(lRow - 3) = False Then Exit Sub
            ' Pads a one-character period to two, e.g. "5" becomes "05"; it writes the shared
            ' field, so later calls find it already two long and leave it alone.
            If iStartPeriod.Length < 2 Then iStartPeriod = "0" & iStartPeriod
            ' Daily-total rows are recognised only by this caption appearing inside the summary
            ' text, and take the summary colour.
            If InStr(g_DataV.mExp, "   本 日 合 计") > 0 Then
                clrBack = SetDCLdgColor
            End If
            ' Used only in detail rows when AcctID2Count is 0, which is when the layout gains this
            ' extra account column.
            Dim sID2Nme As String = g_DataV.mAcctID2 & " " & AcctName2
            ' Direction text for the opening balance; detail and total rows replace it with the
            ' direction of FEndBal before use.
            Dim strBal As String = getstrBalanceFDC(g_BegBal)

            ' Multi-column layout: detail rows carry currency, exchange-rate and foreign-amount
            ' cells ahead of debit and credit.
            If iCyMode = glTypeAllCyMoreCol Then
                If lRow = 3 Then
                    ' The opening row leaves the group cell empty, then pads five cells (currency,
                    ' rate, foreign amount, debit, credit) after the caption, so direction and
                    ' balance fall under the same columns as in detail rows.
                    strRowData = FormatFDate() & Z_ & Z_
                    strRowData = strRowData & "   期 初 余 额" & Z_ & Z_ & Z_ & Z_ & Z_ & Z_
                    ' When AcctID2Count is 0 every row in this layout has one more column; summary
                    ' rows leave it empty to keep alignment with detail rows.
                    If AcctID2Count = 0 Then strRowData = strRowData & Z_
                    strRowData = strRowData & strBal & Z_
                    ' With schkShowBal0 set the balance is always formatted, zero included;
                    ' otherwise VIsZero handles it, and like every VIsZero result here it is
                    ' appended without a following Z_.
                    If SlFilterTemp.schkShowBal0 Then
                        strRowData = strRowData & gFormat(Nes(g_BegBal)) & Z_
                    Else
                        strRowData = strRowData & VIsZero(Nes(g_BegBal), 0)
                    End If

                    ' The opening row takes the summary colour instead of the default row colour.
                    clrBack = SetDCLdgColor
                Else
                    strRowData = FormatFDate() & Z_
                    strRowData = strRowData & GetGroupNameNumber() & Z_
                    ' From here the direction text follows FEndBal, the balance after this record,
                    ' and the total rows below reuse this value.
                    strBal = getstrBalanceFDC(FEndBal)

                    '摘要
                    strRowData = strRowData & g_DataV.mExp & Z_
                    If AcctID2Count = 0 Then strRowData = strRowData & sID2Nme & Z_
                    ' Daily-total rows leave the currency cell and the foreign-amount cell empty
                    ' but still show the exchange rate.
                    If InStr(g_DataV.mExp, "   本 日 合 计") = 0 Then
                        strRowData = strRowData & GetCyIDFromList("", g_DataV.mCyID) & Z_
                    Else
                        strRowData = strRowData & Z_
                    End If
                    strRowData = strRowData & VIsZero(g_DataV.mExchangeRate, 1)
                    If InStr(g_DataV.mExp, "   本 日 合 计") = 0 Then
                        strRowData = strRowData & VIsZero(g_DataV.mAmountFor, 0)
                    Else
                        strRowData = strRowData & Z_
                    End If
                    strRowData = strRowData & VIsZero(g_DataV.mDebit, 0)
                    strRowData = strRowData & VIsZero(g_DataV.mCredit, 0)
                    ' Ordinary rows show direction and balance only when schkDisplayMoney is set;
                    ' daily-total rows always show them through the Else branch.
                    If InStr(g_DataV.mExp, "   本 日 合 计") = 0 Then
                        If SlFilterTemp.schkDisplayMoney Then
                            strRowData = strRowData & strBal & Z_
                            If SlFilterTemp.schkShowBal0 Then
                                strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
                            Else
                                strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                            End If
                        Else
                            ' Blank cells stand in for the hidden balance so later columns keep
                            ' their place.
                            strRowData = strRowData & Z_ & Z_ & Z_
                        End If
                    Else
                        strRowData = strRowData & strBal & Z_
                        If SlFilterTemp.schkShowBal0 Then
                            strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
                        Else
                            strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                        End If
                    End If

                    '[月累计行、期合计行]
                    If lRow = SubCounts + 1 Or g_DataV.mExp = "   本 期 合 计" Then
                        ' The period-total row throws away everything built above and starts
                        ' again, keeping only strBal; it applies to the row after the last record
                        ' or to any record whose summary equals this caption exactly, whereas the
                        ' daily-total checks test containment.
                        strRowData = FormatFDate() & Z_ & Z_ & "   本 期 合 计" & Z_ & Z_ & Z_ & Z_
                        If AcctID2Count = 0 Then strRowData = strRowData & Z_
                        strRowData = strRowData & VIsZero(g_DeBal, 0)
                        strRowData = strRowData & VIsZero(g_CrBal, 0)
                        strRowData = strRowData & strBal & Z_
                        ' When the debit and credit totals match and the direction is 平, the
                        ' balance shows only with schkShowBal0; e.g. g_DeBal = g_CrBal = 500 with
                        ' schkShowBal0 off gives two empty cells instead.
                        If g_DeBal = g_CrBal And strBal = "平" Then
                            If SlFilterTemp.schkShowBal0 Then
                                strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
                            Else
                                strRowData = strRowData & Z_ & Z_
                            End If
                        Else
                            strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                        End If
                        ' Period totals share the summary colour used for opening and daily-total
                        ' rows.
                        clrBack = SetDCLdgColor
                    End If

                    '本年累计
                    If lRow = SubCounts + 2 Or g_DataV.mExp = "   本 年 累 计" Then
                        ' Same rebuild for year-to-date using g_YtdDeBal and g_YtdCrBal; it runs
                        ' after the period block, so a row meeting both conditions ends up as the
                        ' year-to-date row.
                        strRowData = FormatFDate() & Z_ & Z_ & "   本 年 累 计" & Z_ & Z_ & Z_ & Z_
                        If AcctID2Count = 0 Then strRowData = strRowData & Z_
                        strRowData = strRowData & VIsZero(g_YtdDeBal, 0)
                        strRowData = strRowData & VIsZero(g_YtdCrBal, 0)
                        strRowData = strRowData & strBal & Z_
                        If g_YtdDeBal = g_YtdCrBal And strBal = "平" Then
                            If SlFilterTemp.schkShowBal0 Then
                                strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
                            Else
                                strRowData = strRowData & Z_ & Z_
                            End If
                        Else
                            strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                        End If
                        ' Year-to-date rows get their own colour, overriding any colour set
                        ' earlier.
                        clrBack = SetYTDBalLdgColor
                    End If
                End If
            ElseIf iCyMode = glTypeBaseCy Or iCyMode = glTypeAllCy Then
                '[期初行]
                If lRow = 3 Then
                    ' These layouts have no currency, rate or foreign-amount cells, so the opening
                    ' row pads only the debit and credit cells after the caption.
                    strRowData = FormatFDate() & Z_ & Z_
                    strRowData = strRowData & "   期 初 余 额" & Z_ & Z_ & Z_
                    If AcctID2Count = 0 Then strRowData = strRowData & Z_
                    strRowData = strRowData & strBal & Z_

                    If SlFilterTemp.schkShowBal0 Then
                        strRowData = strRowData & gFormat(Nes(g_BegBal)) & Z_
                    Else
                        strRowData = strRowData & VIsZero(Nes(g_BegBal), 0)
                    End If

                    clrBack = SetDCLdgColor
                Else
                    strRowData = FormatFDate() & Z_
                    strRowData = strRowData & GetGroupNameNumber() & Z_
                    ' As in the multi-column branch, direction now follows FEndBal for this row
                    ' and for any total row built below.
                    strBal = getstrBalanceFDC(FEndBal)

                    '摘要
                    strRowData = strRowData & g_DataV.mExp & Z_
                    If AcctID2Count = 0 Then strRowData = strRowData & sID2Nme & Z_
                    strRowData = strRowData & VIsZero(g_DataV.mDebit, 0)
                    strRowData = strRowData & VIsZero(g_DataV.mCredit, 0)
                    If InStr(g_DataV.mExp, "   本 日 合 计") = 0 Then
                        If SlFilterTemp.schkDisplayMoney Then
                            strRowData = strRowData & strBal & Z_
                            If SlFilterTemp.schkShowBal0 Then
                                strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
                            Else
                                strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                            End If
                        Else
                            strRowData = strRowData & Z_ & Z_ & Z_
                        End If
                    Else
                        strRowData = strRowData & strBal & Z_
                        If SlFilterTemp.schkShowBal0 Then
                            strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
                        Else
                            strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                        End If
                    End If

                    '[月累计行、期合计行]
                    If lRow = SubCounts + 1 Or g_DataV.mExp = "   本 期 合 计" Then
                        ' No padding follows the caption because the debit and credit totals come
                        ' straight after it in this layout.
                        strRowData = FormatFDate() & Z_ & Z_ & "   本 期 合 计" & Z_
                        If AcctID2Count = 0 Then strRowData = strRowData & Z_
                        strRowData = strRowData & VIsZero(g_DeBal, 0)
                        strRowData = strRowData & VIsZero(g_CrBal, 0)
                        strRowData = strRowData & strBal & Z_
                        ' Balanced totals with direction 平 show the balance only with
                        ' schkShowBal0, otherwise two empty cells.
                        If g_DeBal = g_CrBal And strBal = "平" Then
                            If SlFilterTemp.schkShowBal0 Then
                                strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
                            Else
                                strRowData = strRowData & Z_ & Z_
                            End If
                        Else
                            strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                        End If
                        clrBack = SetDCLdgColor
                    End If

                    '本年累计
                    If lRow = SubCounts + 2 Or g_DataV.mExp = "   本 年 累 计" Then
                        strRowData = FormatFDate() & Z_ & Z_ & "   本 年 累 计" & Z_
                        If AcctID2Count = 0 Then strRowData = strRowData & Z_
                        strRowData = strRowData & VIsZero(g_YtdDeBal, 0)
                        strRowData = strRowData & VIsZero(g_YtdCrBal, 0)
                        strRowData = strRowData & strBal & Z_
                        If g_YtdDeBal = g_YtdCrBal And strBal = "平" Then
                            If SlFilterTemp.schkShowBal0 Then
                                strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
                            Else
                                strRowData = strRowData & Z_ & Z_
                            End If
                        Else
                            strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                        End If
                        clrBack = SetYTDBalLdgColor
                    End If
                End If
            ElseIf iCyMode = glTypeForCy Then
                '[期初行]
                If lRow = 3 Then
                    ' Foreign-currency layout: the opening row pads the rate and four amount
                    ' cells, a pair on each side, then shows two balances, g_BegBal and g_BegBalB.
                    strRowData = FormatFDate() & Z_ & Z_
                    strRowData = strRowData & "   期 初 余 额" & Z_ & Z_ & Z_ & Z_ & Z_ & Z_
                    If AcctID2Count = 0 Then strRowData = strRowData & Z_
                    strRowData = strRowData & strBal & Z_

                    If SlFilterTemp.schkShowBal0 Then
                        strRowData = strRowData & gFormat(Nes(g_BegBal)) & Z_
                        strRowData = strRowData & gFormat(Nes(g_BegBalB)) & Z_
                    Else
                        strRowData = strRowData & VIsZero(Nes(g_BegBal), 0)
                        strRowData = strRowData & VIsZero(Nes(g_BegBalB), 0)
                    End If

                    clrBack = SetDCLdgColor
                Else

                    strRowData = FormatFDate() & Z_
                    strRowData = strRowData & GetGroupNameNumber() & Z_
                    strBal = getstrBalanceFDC(FEndBal)

                    '摘要
                    strRowData = strRowData & g_DataV.mExp & Z_
                    If AcctID2Count = 0 Then strRowData = strRowData & sID2Nme & Z_
                    ' Each entry fills one side only: a non-zero mDebit puts the foreign amount
                    ' and mDebit in the debit pair and blanks the credit pair; otherwise,
                    ' including when both are zero, the debit pair is blank and the credit pair
                    ' holds the foreign amount and mCredit.
                    strRowData = strRowData & VIsZero(g_DataV.mExchangeRate, 1)
                    If g_DataV.mDebit <> 0 Then
                        strRowData = strRowData & VIsZero(g_DataV.mAmountFor, 0)
                        strRowData = strRowData & VIsZero(g_DataV.mDebit, 0)
                        strRowData = strRowData & Z_ & Z_
                    Else
                        strRowData = strRowData & Z_ & Z_
                        strRowData = strRowData & VIsZero(g_DataV.mAmountFor, 0)
                        strRowData = strRowData & VIsZero(g_DataV.mCredit, 0)
                    End If
                    ' Ordinary rows again depend on schkDisplayMoney; daily-total rows always show
                    ' direction plus both balances, FEndBal and FEndBal_B.
                    If InStr(g_DataV.mExp, "   本 日 合 计") = 0 Then
                        If SlFilterTemp.schkDisplayMoney Then
                            strRowData = strRowData & strBal & Z_
                            If SlFilterTemp.schkShowBal0 Then
                                strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
                                strRowData = strRowData & gFormat(Nes(FEndBal_B)) & Z_
                            Else
                                strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                                strRowData = strRowData & VIsZero(Nes(FEndBal_B), 0)
                            End If
                        Else
                            ' Four blanks here, one more than in the other layouts, because this
                            ' layout carries the second balance FEndBal_B.
                            strRowData = strRowData & Z_ & Z_ & Z_ & Z_
                        End If
                    Else
                        strRowData = strRowData & strBal & Z_
                        If SlFilterTemp.schkShowBal0 Then
                            strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
                            strRowData = strRowData & gFormat(Nes(FEndBal_B)) & Z_
                        Else
                            strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                            strRowData = strRowData & VIsZero(Nes(FEndBal_B), 0)
                        End If
                    End If

                    '[月累计行、期合计行]
                    If lRow = SubCounts + 1 Or g_DataV.mExp = "   本 期 合 计" Then
                        ' Only the rate cell is blank before the totals, which fill the four
                        ' amount cells as the debit pair followed by the credit pair.
                        strRowData = FormatFDate() & Z_ & Z_ & "   本 期 合 计" & Z_ & Z_
                        If AcctID2Count = 0 Then strRowData = strRowData & Z_
                        strRowData = strRowData & VIsZero(g_DeBal, 0)
                        strRowData = strRowData & VIsZero(g_DeBalB, 0)
                        strRowData = strRowData & VIsZero(g_CrBal, 0)
                        strRowData = strRowData & VIsZero(g_CrBalB, 0)
                        strRowData = strRowData & strBal & Z_
                        ' Blanked only when both pairs balance and the direction is 平; then three
                        ' empty cells replace the direction-following balances unless schkShowBal0
                        ' is set.
                        If g_DeBal = g_CrBal And g_DeBalB = g_CrBalB And strBal = "平" Then
                            If SlFilterTemp.schkShowBal0 Then
                                strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
                                strRowData = strRowData & gFormat(Nes(FEndBal_B)) & Z_
                            Else
                                strRowData = strRowData & Z_ & Z_ & Z_
                            End If
                        Else
                            strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                            strRowData = strRowData & VIsZero(Nes(FEndBal_B), 0)
                        End If
                        clrBack = SetDCLdgColor
                    End If

                    '本年累计
                    If lRow = SubCounts + 2 Or g_DataV.mExp = "   本 年 累 计" Then
                        ' The year-to-date rebuild mirrors the period total, with the Ytd pairs in
                        ' the same four amount cells.
                        strRowData = FormatFDate() & Z_ & Z_ & "   本 年 累 计" & Z_ & Z_
                        If AcctID2Count = 0 Then strRowData = strRowData & Z_
                        strRowData = strRowData & VIsZero(g_YtdDeBal, 0)
                        strRowData = strRowData & VIsZero(g_YtdDeBalB, 0)
                        strRowData = strRowData & VIsZero(g_YtdCrBal, 0)
                        strRowData = strRowData & VIsZero(g_YtdCrBalB, 0)
                        strRowData = strRowData & strBal & Z_
                        ' Same balancing test as the period total, applied to the year-to-date
                        ' pairs.
                        If g_YtdDeBal = g_YtdCrBal And g_YtdDeBalB = g_YtdCrBalB And strBal = "平" Then
                            If SlFilterTemp.schkShowBal0 Then
                                strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
                                strRowData = strRowData & gFormat(Nes(FEndBal_B)) & Z_
                            Else
                                strRowData = strRowData & Z_ & Z_ & Z_
                            End If
                        Else
                            strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                            strRowData = strRowData & VIsZero(Nes(FEndBal_B), 0)
                        End If
                        clrBack = SetYTDBalLdgColor
                    End If
                End If
            End If
        Catch ex As Exception
            ' The full exception text goes to the log, while the user sees a message with code
            ' 25012; the outputs keep whatever they held at the failure.
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "25012", "读取数据失败。", "")
        End Try
    End Sub

End Class
