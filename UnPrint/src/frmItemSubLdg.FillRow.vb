' Supplies the ledger grid with the text and background color of each row when the grid asks for
' it, in one of three currency layouts chosen by iCyMode. ItemSLdg_FillRow answers rows 1 and 2
' with fixed pipe-separated header text. It hands every later row to LoadItemSubLdgFillRow, which
' reads record lRow - 3 into g_DataV and builds the cells from that record and from shared balance
' totals. SetLdgColMerged merges cells in the same two header rows, so its column counts must
' match the header strings and the row layouts for each mode. Rows ItemSubCount + 1 and
' ItemSubCount + 2 become the period total and the year-to-date total.
Partial Public Class frmItemSubLdg
    Inherits UnPrint.frmCommon

    ''' <summary>
    ''' Builds one body row as Z_-joined cells and picks its color. lRow, strRowData and clrBack are
    ''' ByRef, so the results flow back to the caller's event arguments. With ItemSubCount = 10, row
    ''' 3 reads record 0, row 11 is drawn as the period total, row 12 as the year-to-date total, and
    ''' row 13 or beyond returns untouched.
    ''' </summary>
    Private Sub LoadItemSubLdgFillRow(ByRef lRow As Integer, ByRef strRowData As String, ByRef clrBack As UInt32)
        Try
            If lRow > (ItemSubCount + 2) Then Exit Sub

            ' The striped color is set before the record is read, so a row whose read fails keeps
            ' this color while its text stays as it was passed in.
            clrBack = GLApp.SepLdgRowColor(lRow)
            ' Body rows start at grid row 3, so the record index is lRow - 3. GetDataRecordValue
            ' fills g_DataV, which every branch below reads.
            If Not GetDataRecordValue(lRow - 3) Then Exit Sub

            ' Left-pads a one-character period, e.g. "3" becomes "03".
            If iStartPeriod.Length < 2 Then iStartPeriod = "0" & iStartPeriod
            Dim strAcctName As String = g_DataV.mAcctID2 & " " & AcctName2
            ' Direction text for the opening balance; detail and total rows recompute it from
            ' FEndBal before using it.
            Dim strDC As String = getstrBalanceFDC(g_BegBal)

            ' Multi-column layout: date, voucher, summary, currency, rate, original amount, debit,
            ' credit, then direction and balance, matching the header strings in ItemSLdg_FillRow.
            If iCyMode = glTypeAllCyMoreCol Then '所有币别明细式
                ' A record whose summary equals the opening-balance label is drawn as an opening
                ' row with the middle cells blank. The routine ends here, so the total checks
                ' below never run for it.
                If g_DataV.mExp = "   期 初 余 额" Then
                    strRowData = FormatFDate() & Z_ & Z_ '日期|凭证字号|
                    strRowData = strRowData & "   期 初 余 额" & Z_ & Z_ & Z_ & Z_ & Z_ & Z_ '摘要|币别|汇率|原币金额|借方金额|贷方金额|
                    strRowData = strRowData & strDC & Z_

                    ' schkShowBal0 decides whether the balance goes through gFormat or through
                    ' VIsZero with 0. Z_ follows only the gFormat value, and every balance cell
                    ' below keeps this same pairing.
                    If ItemSubFtTemp.schkShowBal0 = True Then
                        strRowData = strRowData & GLApp.gFormat(Nes(g_BegBal)) & Z_ '' 余额|
                        Exit Sub
                    Else
                        strRowData = strRowData & GLApp.VIsZero(Nes(g_BegBal), 0) '' 余额|
                        Exit Sub
                    End If
                End If

                ' Ordinary detail row; it is built in full even on total rows and then replaced
                ' below.
                strRowData = FormatFDate() & Z_ '日期|
                strRowData = strRowData & GetGroupNameNumber() & Z_  '凭证字号|
                ' From here on the direction follows the running end balance FEndBal rather than
                ' the opening balance.
                strDC = getstrBalanceFDC(FEndBal)
                strRowData = strRowData & g_DataV.mExp & Z_ '摘要|
                strRowData = strRowData & GLApp.GetCyIDFromList("", g_DataV.mCyID) & Z_
                strRowData = strRowData & GLApp.VIsZero(g_DataV.mExchangeRate, 1) '' 汇率|
                strRowData = strRowData & GLApp.VIsZero(g_DataV.mAmountFor, 0) '' 原币金额|
                strRowData = strRowData & GLApp.VIsZero(g_DataV.mDebit, 0) '' 借方金额|
                strRowData = strRowData & GLApp.VIsZero(g_DataV.mCredit, 0) '' 贷方金额|
                strRowData = strRowData & strDC & Z_
                If ItemSubFtTemp.schkShowBal0 = True Then
                    strRowData = strRowData & GLApp.gFormat(Nes(FEndBal)) & Z_ '' 余额|
                Else
                    strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal), 0) '' 余额|
                End If
                ' Row ItemSubCount + 1 is always the period total whatever the record holds, and a
                ' record labelled as a period total becomes one at any row. Reassigning strRowData
                ' discards the detail text built above.
                If (lRow = ItemSubCount + 1) Or g_DataV.mExp = "   本 期 合 计" Then
                    strRowData = FormatFDate() & Z_ & Z_ & "   本 期 合 计" & Z_ & Z_ & Z_ & Z_ '日期|凭证字号|摘要|币别|汇率|原币金额|
                    strRowData = strRowData & GLApp.VIsZero(g_DeBal, 0) '' 借方金额|
                    strRowData = strRowData & GLApp.VIsZero(g_CrBal, 0) '' 贷方金额|
                    strRowData = strRowData & strDC & Z_ '方向|
                    ' A balanced total leaves the balance cells blank unless zero balances are to
                    ' be shown. E.g. debits 500, credits 500, direction 平 and schkShowBal0 off
                    ' give two empty cells.
                    If g_DeBal = g_CrBal And strDC = "平" Then
                        If ItemSubFtTemp.schkShowBal0 = True Then
                            strRowData = strRowData & GLApp.gFormat(Nes(FEndBal)) & Z_ '' 余额|
                        Else
                            strRowData = strRowData & Z_ & Z_ '' 余额|
                        End If
                    Else
                        strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal), 0) '' 余额|
                    End If
                    ' Total rows override the striped color chosen at the start.
                    clrBack = SetDCLdgColor
                End If
                ' Checked after the period-total test, so a row meeting both conditions ends as
                ' the year-to-date row, with that row's color.
                If (lRow = ItemSubCount + 2) Or g_DataV.mExp = "   本 年 累 计" Then
                    strRowData = FormatFDate() & Z_ & Z_ & "   本 年 累 计" & Z_ & Z_ & Z_ & Z_ '日期|凭证字号|摘要|币别|汇率|原币金额|
                    strRowData = strRowData & GLApp.VIsZero(g_YtdDeBal, 0) '' 借方金额|
                    strRowData = strRowData & GLApp.VIsZero(g_YtdCrBal, 0) '' 贷方金额|
                    strRowData = strRowData & strDC & Z_ '方向|
                    ' Same balanced-row rule as the period total, applied to the year-to-date
                    ' debit and credit sums.
                    If g_YtdDeBal = g_YtdCrBal And strDC = "平" Then
                        If ItemSubFtTemp.schkShowBal0 = True Then
                            strRowData = strRowData & GLApp.gFormat(Nes(FEndBal)) & Z_ '' 余额|
                        Else
                            strRowData = strRowData & Z_ & Z_ '' 余额|
                        End If
                    Else
                        strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal), 0) '' 余额|
                    End If
                    clrBack = SetYTDBalLdgColor
                End If
            ElseIf iCyMode = glTypeBaseCy Or iCyMode = glTypeAllCy Then '默认币别明细式
                If g_DataV.mExp = "   期 初 余 额" Then
                    strRowData = FormatFDate() & Z_ & Z_ '日期|凭证字号|
                    strRowData = strRowData & "   期 初 余 额" & Z_ & Z_ & Z_ '摘要|借方金额|贷方金额|
                    strRowData = strRowData & strDC & Z_

                    If ItemSubFtTemp.schkShowBal0 = True Then
                        strRowData = strRowData & GLApp.gFormat(Nes(g_BegBal)) & Z_ '' 余额|
                        Exit Sub
                    Else
                        strRowData = strRowData & GLApp.VIsZero(Nes(g_BegBal), 0) '' 余额|
                        Exit Sub
                    End If
                End If

                strRowData = FormatFDate() & Z_ '日期|
                strRowData = strRowData & GetGroupNameNumber() & Z_  '凭证字号|
                strDC = getstrBalanceFDC(FEndBal)
                strRowData = strRowData & g_DataV.mExp & Z_ '摘要|
                strRowData = strRowData & GLApp.VIsZero(g_DataV.mDebit, 0) '' 借方金额|
                strRowData = strRowData & GLApp.VIsZero(g_DataV.mCredit, 0) '' 贷方金额|
                strRowData = strRowData & strDC & Z_
                If ItemSubFtTemp.schkShowBal0 = True Then
                    strRowData = strRowData & GLApp.gFormat(Nes(FEndBal)) & Z_ '' 余额|
                Else
                    strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal), 0) '' 余额|
                End If

                If (lRow = ItemSubCount + 1) Or g_DataV.mExp = "   本 期 合 计" Then
                    strRowData = FormatFDate() & Z_ & Z_ & "   本 期 合 计" & Z_ '日期|凭证字号|摘要|
                    strRowData = strRowData & GLApp.VIsZero(g_DeBal, 0) '' 借方金额|
                    strRowData = strRowData & GLApp.VIsZero(g_CrBal, 0) '' 贷方金额|
                    strRowData = strRowData & strDC & Z_ '方向|
                    If g_DeBal = g_CrBal And strDC = "平" Then
                        If ItemSubFtTemp.schkShowBal0 = True Then
                            strRowData = strRowData & GLApp.gFormat(Nes(FEndBal)) & Z_ '' 余额|
                        Else
                            strRowData = strRowData & Z_ & Z_ '' 余额|
                        End If
                    Else
                        strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal), 0) '' 余额|
                    End If
                    clrBack = SetDCLdgColor
                End If
                If (lRow = ItemSubCount + 2) Or g_DataV.mExp = "   本 年 累 计" Then
                    strRowData = FormatFDate() & Z_ & Z_ & "   本 年 累 计" & Z_ '日期|凭证字号|摘要|
                    strRowData = strRowData & GLApp.VIsZero(g_YtdDeBal, 0) '' 借方金额|
                    strRowData = strRowData & GLApp.VIsZero(g_YtdCrBal, 0) '' 贷方金额|
                    strRowData = strRowData & strDC & Z_ '方向|
                    If g_YtdDeBal = g_YtdCrBal And strDC = "平" Then
                        If ItemSubFtTemp.schkShowBal0 = True Then
                            strRowData = strRowData & GLApp.gFormat(Nes(FEndBal)) & Z_ '' 余额|
                        Else
                            strRowData = strRowData & Z_ & Z_ '' 余额|
                        End If
                    Else
                        strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal), 0) '' 余额|
                    End If
                    clrBack = SetYTDBalLdgColor
                End If
            ElseIf iCyMode = glTypeForCy Then '详情
                If g_DataV.mExp = "   期 初 余 额" Then
                    strRowData = FormatFDate() & Z_ & Z_ '日期|凭证字号|
                    ' The six separators close the summary cell and leave the rate and the four
                    ' amount cells empty before the direction cell.
                    strRowData = strRowData & "   期 初 余 额" & Z_ & Z_ & Z_ & Z_ & Z_ & Z_ '摘要|汇率|原币本币金额|原币本币金额|方向|
                    strRowData = strRowData & strDC & Z_

                    If ItemSubFtTemp.schkShowBal0 = True Then
                        strRowData = strRowData & GLApp.gFormat(Nes(g_BegBal)) & Z_ '原币方向|
                        strRowData = strRowData & GLApp.gFormat(Nes(g_BegBalB)) & Z_ '' 余额|
                        Exit Sub
                    Else
                        strRowData = strRowData & GLApp.VIsZero(Nes(g_BegBal), 0) '原币方向|
                        strRowData = strRowData & GLApp.VIsZero(Nes(g_BegBalB), 0) '' 余额|
                        Exit Sub
                    End If
                End If

                strRowData = FormatFDate() & Z_ '日期|
                strRowData = strRowData & GetGroupNameNumber() & Z_  '凭证字号|
                strDC = getstrBalanceFDC(FEndBal)
                strRowData = strRowData & g_DataV.mExp & Z_ '摘要|
                strRowData = strRowData & GLApp.VIsZero(g_DataV.mExchangeRate, 1) '' 汇率|
                ' Each entry fills one side only. A nonzero debit puts the original amount and the
                ' debit in the debit pair and blanks the credit pair; otherwise the debit pair is
                ' blank and the credit pair gets them. E.g. debit 0 and credit 700 land in cells 7
                ' and 8.
                If g_DataV.mDebit <> 0 Then
                    strRowData = strRowData & GLApp.VIsZero(g_DataV.mAmountFor, 0) '' 原币金额|
                    strRowData = strRowData & GLApp.VIsZero(g_DataV.mDebit, 0) '' 本位币金额|
                    strRowData = strRowData & Z_ & Z_
                Else
                    strRowData = strRowData & Z_ & Z_
                    strRowData = strRowData & GLApp.VIsZero(g_DataV.mAmountFor, 0) '' 原币金额|
                    strRowData = strRowData & GLApp.VIsZero(g_DataV.mCredit, 0) '' 本位币金额|
                End If

                strRowData = strRowData & strDC & Z_
                If ItemSubFtTemp.schkShowBal0 = True Then
                    strRowData = strRowData & GLApp.gFormat(Nes(FEndBal)) & Z_ '原币|
                    strRowData = strRowData & GLApp.gFormat(Nes(FEndBal_B)) & Z_ '' 本位币|
                Else
                    strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal), 0) '原币|
                    strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal_B), 0) '' 本位币|
                End If

                If (lRow = ItemSubCount + 1) Or g_DataV.mExp = "   本 期 合 计" Then
                    strRowData = FormatFDate() & Z_ & Z_ & "   本 期 合 计" & Z_ & Z_ '日期|凭证字号|摘要|汇率|
                    strRowData = strRowData & GLApp.VIsZero(g_DeBal, 0) '' 原币借方|
                    strRowData = strRowData & GLApp.VIsZero(g_DeBalB, 0) '' 本位币借方|
                    strRowData = strRowData & GLApp.VIsZero(g_CrBal, 0) ''  原币贷方|
                    strRowData = strRowData & GLApp.VIsZero(g_CrBalB, 0) ''  本位币贷方|
                    strRowData = strRowData & strDC & Z_ '方向|
                    ' Here a total counts as balanced only when both the original and the base
                    ' sides match and the direction is 平.
                    If g_DeBal = g_CrBal And g_DeBalB = g_CrBalB And strDC = "平" Then
                        If ItemSubFtTemp.schkShowBal0 = True Then
                            strRowData = strRowData & GLApp.gFormat(Nes(FEndBal)) & Z_ '原币|
                            strRowData = strRowData & GLApp.gFormat(Nes(FEndBal_B)) & Z_ '' 本位币余额|
                        Else
                            strRowData = strRowData & Z_ & Z_ & Z_ '原币|双币本位币余额|
                        End If
                    Else
                        strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal), 0) '原币余额|
                        strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal_B), 0) '本位币余额|
                    End If
                    clrBack = SetDCLdgColor
                End If
                If (lRow = ItemSubCount + 2) Or g_DataV.mExp = "   本 年 累 计" Then
                    strRowData = FormatFDate() & Z_ & Z_ & "   本 年 累 计" & Z_ & Z_ '日期|凭证字号|摘要|汇率|
                    strRowData = strRowData & GLApp.VIsZero(g_YtdDeBal, 0) '' 原币借方累计|
                    strRowData = strRowData & GLApp.VIsZero(g_YtdDeBalB, 0) '' 本位币借方累计|
                    strRowData = strRowData & GLApp.VIsZero(g_YtdCrBal, 0) '' 原币贷方累计|
                    strRowData = strRowData & GLApp.VIsZero(g_YtdCrBalB, 0) '' 本位币贷方累计|
                    strRowData = strRowData & strDC & Z_ '方向|
                    If g_YtdDeBal = g_YtdCrBal And g_YtdDeBalB = g_YtdCrBalB And strDC = "平" Then
                        If ItemSubFtTemp.schkShowBal0 = True Then
                            strRowData = strRowData & GLApp.gFormat(Nes(FEndBal)) & Z_ '' 原币累计余额|
                            strRowData = strRowData & GLApp.gFormat(Nes(FEndBal_B)) & Z_ '' 本位币累计余额|
                        Else
                            strRowData = strRowData & Z_ & Z_ & Z_ '原币|双币本位币余额|
                        End If
                    Else
                        strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal), 0) '' 原币累计余额|
                        strRowData = strRowData & GLApp.VIsZero(Nes(FEndBal_B), 0) '' 本位币累计余额|
                    End If
                    clrBack = SetYTDBalLdgColor
                End If
            End If
        Catch ex As Exception
            ' Failures are logged and reported with code 31012 instead of propagating into the
            ' grid's event.
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "31012", "读取数据失败。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Shapes the two header rows. Columns with a single heading are merged down across rows 1 and
    ''' 2, and grouped headings are merged across row 1 so their row-2 subheadings sit beneath them.
    ''' </summary>
    Private Sub SetLdgColMerged()
        Try
            ' Rows 1 and 2 are the fixed header rows that ItemSLdg_FillRow fills with text.
            ' Earlier merges are cleared so that a change of mode starts from an unmerged grid.
            ItemSLdg.Face.FixedRows = 2
            ItemSLdg.Merge.UnMergeAll() '融合

            Dim i As Integer
            ' Number of leading single-heading columns: 8 (date to credit), 5 (date to credit in
            ' the base layout) or 4 (date to rate). Any other mode leaves 0, so nothing is merged.
            Dim iColCount As Integer = 0 '计算打印栏位个数
            If iCyMode = glTypeAllCyMoreCol Then '所有币别明细式
                iColCount = 8
            ElseIf iCyMode = glTypeBaseCy Or iCyMode = glTypeAllCy Then '默认币别明细式
                iColCount = 5
            ElseIf iCyMode = glTypeForCy Then '详情
                iColCount = 4
            End If

            For i = 1 To iColCount
                ' MergeCell(1, i, 2, i) spans rows 1 to 2 of column i.
                ItemSLdg.Merge.MergeCell(1, i, 2, i)
            Next

            If iCyMode = glTypeAllCyMoreCol Or iCyMode = glTypeBaseCy Or iCyMode = glTypeAllCy Then
                ' Columns 9 to 10 (or 6 to 7 in the base layout) form the balance heading over the
                ' direction and balance cells.
                ItemSLdg.Merge.MergeCell(1, iColCount + 1, 1, iColCount + 2)
            ElseIf iCyMode = glTypeForCy Then
                ' Foreign layout: columns 5 to 6 for debit, 7 to 8 for credit, and 9 to 11 for the
                ' balance over direction, original and base, matching the row-2 subheadings.
                ItemSLdg.Merge.MergeCell(1, iColCount + 1, 1, iColCount + 2)
                ItemSLdg.Merge.MergeCell(1, iColCount + 3, 1, iColCount + 4)
                ItemSLdg.Merge.MergeCell(1, iColCount + 5, 1, iColCount + 7)
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "31011", "表头融合出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Grid callback for each row; rows 1 and 2 get header text here because SetLdgColMerged fixes
    ''' them as header rows.
    ''' </summary>
    Private Sub ItemSLdg_FillRow(ByVal sender As Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FillRowEvent) Handles ItemSLdg.FillRow
        Try
            If e.lRow = 1 Then
                If iCyMode = glTypeAllCyMoreCol Then '所有币别明细式
                    ' Header cells are pipe-separated; the empty cell after 余额 lies within the
                    ' span that SetLdgColMerged merges into it.
                    e.strRowData = "日期|凭证字号|摘要|币别|汇率|原币金额|借方金额|贷方金额|余额||"
                ElseIf iCyMode = glTypeBaseCy Or iCyMode = glTypeAllCy Then '默认币别明细式
                    e.strRowData = "日期|凭证字号|摘要|借方金额|贷方金额|余额||"
                ElseIf iCyMode = glTypeForCy Then '详情
                    ' The empty cell after 借方金额 and after 贷方金额 is the second column of each pair,
                    ' merged with it in row 1.
                    e.strRowData = "日期|凭证字号|摘要|汇率|借方金额||贷方金额||余额|||"
                End If
            ElseIf e.lRow = 2 Then
                If iCyMode = glTypeAllCyMoreCol Then '所有币别明细式
                    e.strRowData = "||||||||方向||"
                ElseIf iCyMode = glTypeBaseCy Or iCyMode = glTypeAllCy Then '默认币别明细式
                    e.strRowData = "|||||方向||"
                ElseIf iCyMode = glTypeForCy Then '详情
                    ' Row 2 gives subheadings only under grouped columns; the other cells stay
                    ' empty because they are merged with row 1.
                    e.strRowData = "||||原币|本位币|原币|本位币|方向|原币|本位币|"
                End If
            Else
                ' The event's values are passed ByRef, so the built text and color go back to the
                ' grid.
                LoadItemSubLdgFillRow(e.lRow, e.strRowData, e.clrBack)
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "31004", "读取数据失败。", "")
        End Try

    End Sub

End Class
