' Drives the bank journal ledger view, whose grid headers depend on the currency mode.
' LoadCJnlAcct reads the period range from the filter form into shared fields, writes the period
' and currency captions to the print bar, and lists the non-cash accounts in the tree, each node's
' Tag being its row index in dtCAcct. With no account, InitRefreshLedger empties the grid to its
' two header rows and calls SetLdgColMerged; with one account, its ledger loads at once.
' RefreshLedger sets navigation by comparing the new index with ActiveAcctRow2, and
' BJnlLdg_FillRow supplies both header rows itself.
Partial Public Class frmBankJnl
    Inherits frmCommon

    Private Sub SetLdgColMerged()
        Try
            Dim i As Integer
            Dim MergeCount As Integer

            ' The two header rows are fixed, and earlier merges are cleared first so that a change
            ' of currency mode leaves no spans from the previous layout.
            Me.BJnlLdg.Face.FixedRows = 2
            Me.BJnlLdg.Merge.UnMergeAll()
            ' MergeCount is the number of leading columns whose caption spans both header rows; if
            ' the mode matches none of the three types it stays 0 and nothing is merged.
            If Me.iCyMode = glTypeAllCyMoreCol Then
                MergeCount = 11
            ElseIf Me.iCyMode = glTypeBaseCy Or iCyMode = glTypeAllCy Then
                MergeCount = 8
            ElseIf Me.iCyMode = glTypeForCy Then
                MergeCount = 7
            End If

            For i = 1 To MergeCount
                Me.BJnlLdg.Merge.MergeCell(1, i, 2, i)
            Next i

            ' After the vertical spans, row 1 groups the following columns under one caption. In
            ' foreign mode MergeCount is 7, so debit covers 8–9, credit 10–11 and balance 12–14,
            ' above the row-2 labels 原币/本位币 and 方向/原币/本位币.
            If Me.iCyMode = glTypeAllCyMoreCol Or Me.iCyMode = glTypeBaseCy Or iCyMode = glTypeAllCy Then
                Me.BJnlLdg.Merge.MergeCell(1, MergeCount + 1, 1, MergeCount + 2)
            ElseIf Me.iCyMode = glTypeForCy Then
                Me.BJnlLdg.Merge.MergeCell(1, MergeCount + 1, 1, MergeCount + 2) '借方金额
                Me.BJnlLdg.Merge.MergeCell(1, MergeCount + 3, 1, MergeCount + 4) '贷方金额
                Me.BJnlLdg.Merge.MergeCell(1, MergeCount + 5, 1, MergeCount + 7) '余额（方向，原币，本位币）
            End If

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "34011", "表头融合出错。", "")
        End Try
    End Sub

    Private Sub BJnlLdg_FillRow(ByVal sender As Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FillRowEvent) Handles BJnlLdg.FillRow
        Try
            ' Captions are pipe-separated, one field per column, and must line up with the spans
            ' from SetLdgColMerged: in base or all-currency mode the first eight captions sit in
            ' merged columns, and 余额 sits over a two-column span whose row-2 fields are 方向 and
            ' blank.
            If e.lRow = 1 Then
                If Me.iCyMode = glTypeAllCyMoreCol Then
                    e.strRowData = "日期|凭证字号|摘要|对方科目|结算方式|结算号|币别|汇率|原币金额|借方金额|贷方金额|余额||"
                ElseIf Me.iCyMode = glTypeBaseCy Or iCyMode = glTypeAllCy Then
                    e.strRowData = "日期|凭证字号|摘要|对方科目|结算方式|结算号|借方金额|贷方金额|余额||"
                ElseIf Me.iCyMode = glTypeForCy Then
                    e.strRowData = "日期|凭证字号|摘要|对方科目|结算方式|结算号|汇率|借方金额||贷方金额||余额|||"
                End If
            ElseIf e.lRow = 2 Then
                If Me.iCyMode = glTypeAllCyMoreCol Then
                    e.strRowData = "|||||||||||方向||"
                ElseIf Me.iCyMode = glTypeBaseCy Or iCyMode = glTypeAllCy Then
                    e.strRowData = "||||||||方向||"
                ElseIf Me.iCyMode = glTypeForCy Then
                    e.strRowData = "|||||||原币|本位币|原币|本位币|方向|原币|本位币|"
                End If
            Else
                ' Rows from 3 on are data rows, passed with the event's row number, text and back
                ' colour to LoadCnLdgFillRow.
                Me.LoadCnLdgFillRow(e.lRow, e.strRowData, e.clrBack)
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "34004", "读取数据失败。", "")
        End Try
    End Sub

    Private Function LoadCJnlAcct() As Boolean
        Dim strAccountName As String
        Dim strAccountID As String
        Dim strCunncyID As String
        Dim strTreeName As String
        Dim selectTree As TreeNode
        Dim Treenodes As TreeNode
        Dim i As Integer
        Dim DateNow As String
        Try
            strTreeName = String.Empty
            strAccountID = String.Empty
            strAccountName = String.Empty
            strCunncyID = String.Empty
            ' Shared period fields and the active account row are reset before being reloaded from
            ' the filter form.
            Acctblnl = True
            iStartYear = ""
            iEndYear = ""
            iStartPeriod = ""
            iEndPeriod = ""
            ActiveAcctRow = 0

            With CJnlFltTemp
                iStartYear = CStr(.NumUpDoYear1.Value)     '起始年
                iEndYear = CStr(.NumUpDoYear2.Value)         '截止年
                iStartPeriod = CStr(.NumUpDoPeriod1.Value)    '起始会计期
                iEndPeriod = CStr(.NumUpDoPeriod2.Value)      '截止会计期
            End With

            DateNow = "会计期间：" & iStartYear & "年第" & iStartPeriod & "期"
            strCy = "币别：" & Trim(Me.CJnlFltTemp.cbCury.Text)
            Me.BJnlNPrint.MSG2 = strCy
            ' Year and period values are compared as strings. The caption keeps only the start
            ' period when both ends match, adds just the end period within one year, and otherwise
            ' adds the end year too; e.g. year Y, periods 3 to 5 gives "会计期间：Y年第3期-5期".
            If iStartYear = iEndYear And iStartPeriod = iEndPeriod Then
                strYearPeriod = DateNow
            ElseIf iStartYear = iEndYear And iStartPeriod <> iEndPeriod Then
                strYearPeriod = DateNow & "-" & iEndPeriod & "期"
            Else
                strYearPeriod = DateNow & "-" & iEndYear & "年第" & iEndPeriod & "期"
            End If
            Me.BJnlNPrint.MSG1 = strYearPeriod

            ' Only non-cash accounts (FIsCash=0) are read, ordered by FID; row positions in
            ' dtCAcct are the indexes used as node tags and passed to RefreshLedgerData.
            dtCAcct = SelectRecord("SELECT AccountID,FAcctName,CurrencyID from cn_Account Where FIsCash=0 order by FID").Tables(0)
            If dtCAcct Is Nothing Then
                ' Exit Function here returns False, the Boolean default, as the exception path at
                ' the end also does.
                Exit Function
            Else
                CAcctCount = dtCAcct.Rows.Count
                ' With no account the view is reset to empty headers.
                If CAcctCount = 0 Then
                    Me.InitRefreshLedger()
                    Return False
                ElseIf CAcctCount = 1 Then
                    gMainform.MenuItems("First").Enabled = False
                    gMainform.MenuItems("Pre").Enabled = False
                    gMainform.MenuItems("Next").Enabled = False
                    gMainform.MenuItems("Last").Enabled = False
                    Me.BJnlNPrint.ShowFirst = False
                    Me.BJnlNPrint.ShowPre = False
                    Me.BJnlNPrint.ShowNext = False
                    Me.BJnlNPrint.ShowLast = False
                    Me.TreeView.Nodes.Clear()
                    strAccountID = Trim(VIsDBNulls(dtCAcct.Rows(0).Item("AccountID"), 0))     ' trim函数：移除字符串左端和右端的空白字符。
                    strAccountName = Trim(VIsDBNulls(dtCAcct.Rows(0).Item("FAcctName"), 0))
                    strCunncyID = Trim(VIsDBNulls(dtCAcct.Rows(0).Item("CurrencyID"), 0))
                    ' Node text is "[ID]Name-" followed by what GetCyIDFromList returns for the
                    ' currency ID.
                    strTreeName = "[" & strAccountID & "]" & strAccountName & "-" & GetCyIDFromList("", strCunncyID)
                    selectTree = New TreeNode(strTreeName)
                    Me.TreeView.Nodes.Add(selectTree)
                    selectTree.Tag = 0
                    ' Acctblnl is cleared only in this single-account branch.
                    Acctblnl = False
                    Me.RefreshLedgerData(CInt(selectTree.Tag))
                    Return False
                ElseIf CAcctCount > 1 Then
                    ' BeginUpdate/EndUpdate hold off redraw while the nodes are added; each Tag
                    ' holds the node's row index in dtCAcct.
                    Me.TreeView.BeginUpdate()
                    Me.TreeView.Nodes.Clear()
                    For i = 0 To CAcctCount - 1
                        strAccountID = Trim(VIsDBNulls(dtCAcct.Rows(i).Item("AccountID"), 0))     ' trim函数：移除字符串左端和右端的空白字符。
                        strAccountName = Trim(VIsDBNulls(dtCAcct.Rows(i).Item("FAcctName"), 0))
                        strCunncyID = Trim(VIsDBNulls(dtCAcct.Rows(i).Item("CurrencyID"), 0))
                        strTreeName = "[" & strAccountID & "]" & strAccountName & "-" & GetCyIDFromList("", strCunncyID)
                        Treenodes = New TreeNode(strTreeName)
                        Me.TreeView.Nodes.Add(Treenodes)
                        Treenodes.Tag = i
                    Next i
                    Me.TreeView.EndUpdate()
                End If
            End If

            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Function

    Private Sub RefreshLedger(ByVal mActiveAcctRow As Integer)

        Try
            ' A negative index or an empty account list leaves the controls and ActiveAcctRow2
            ' unchanged.
            If mActiveAcctRow < 0 Then
                Exit Sub
            ElseIf CAcctCount = 0 Then
                Exit Sub
            End If

            ' Menu items and print bar buttons are always set as a pair. Index 0 is the first
            ' account: backward moves off, forward moves on.
            If mActiveAcctRow = 0 Then
                gMainform.MenuItems("First").Enabled = False
                gMainform.MenuItems("Pre").Enabled = False
                gMainform.MenuItems("Next").Enabled = True
                gMainform.MenuItems("Last").Enabled = True
                Me.BJnlNPrint.ShowFirst = False
                Me.BJnlNPrint.ShowPre = False
                Me.BJnlNPrint.ShowNext = True
                Me.BJnlNPrint.ShowLast = True

            ElseIf mActiveAcctRow < ActiveAcctRow2 Then
                gMainform.MenuItems("Next").Enabled = True
                gMainform.MenuItems("Last").Enabled = True
                Me.BJnlNPrint.ShowNext = True
                Me.BJnlNPrint.ShowLast = True
                If mActiveAcctRow = 0 Then
                    gMainform.MenuItems("First").Enabled = False
                    gMainform.MenuItems("Pre").Enabled = False
                    Me.BJnlNPrint.ShowFirst = False
                    Me.BJnlNPrint.ShowPre = False
                End If
            ElseIf mActiveAcctRow > ActiveAcctRow2 Then
                gMainform.MenuItems("First").Enabled = True
                gMainform.MenuItems("Pre").Enabled = True
                Me.BJnlNPrint.ShowFirst = True
                Me.BJnlNPrint.ShowPre = True
                If mActiveAcctRow = CAcctCount - 1 Then
                    gMainform.MenuItems("Next").Enabled = False
                    gMainform.MenuItems("Last").Enabled = False
                    Me.BJnlNPrint.ShowNext = False
                    Me.BJnlNPrint.ShowLast = False
                End If
            ElseIf mActiveAcctRow = CAcctCount - 1 Then
                gMainform.MenuItems("First").Enabled = True
                gMainform.MenuItems("Pre").Enabled = True
                gMainform.MenuItems("Next").Enabled = False
                gMainform.MenuItems("Last").Enabled = False
                Me.BJnlNPrint.ShowFirst = True
                Me.BJnlNPrint.ShowPre = True
                Me.BJnlNPrint.ShowNext = False
                Me.BJnlNPrint.ShowLast = False
            End If
            ' Kept for the next call's direction comparison.
            ActiveAcctRow2 = mActiveAcctRow

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "34005", "生成数据失败。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Puts the view in its empty state: no account caption, all navigation off, an empty tree,
    ''' CCounts zero and only the header rows in the grid.
    ''' </summary>
    Private Sub InitRefreshLedger()
        Me.BJnlNPrint.AcctMSG = ""
        gMainform.MenuItems("First").Enabled = False
        gMainform.MenuItems("Pre").Enabled = False
        gMainform.MenuItems("Next").Enabled = False
        gMainform.MenuItems("Last").Enabled = False
        Me.BJnlNPrint.ShowFirst = False
        Me.BJnlNPrint.ShowPre = False
        Me.BJnlNPrint.ShowNext = False
        Me.BJnlNPrint.ShowLast = False

        Me.TreeView.Nodes.Clear()
        CCounts = 0
        InitLdgColWidth()
        ' The row count is cut to the two header rows before re-merging, since SetLdgColMerged
        ' spans rows 1 and 2.
        Me.BJnlLdg.Face.Rows = 2
        SetLdgColMerged()
    End Sub

End Class
