' Drives the cash journal's account list and ledger grid. LoadCJnlAcct loads the cash accounts for
' the filter's period range and fills TreeView with one node per account, whose Tag is that
' account's row index in dtCAcct. It also lays out a two-row merged header whose columns depend on
' iCyMode. The First/Pre/Next/Last controls are kept in step on both the main form menu and
' CJnlNPrint. CJnlLdg_FillRow supplies header rows 1 and 2, which must match the merges made by
' SetLdgColMerged, and passes every later row to LoadCnLdgFillRow. RefreshLedger only updates
' navigation state and remembers the last row in ActiveAcctRow2.
Imports UnPrint.Utility
Imports System.Data.OleDb
Partial Public Class frmCashJnl
    Inherits UnPrint.frmCommon

    ''' <summary>
    ''' clen counts the leading columns whose caption fills both header rows; the columns after them
    ''' sit under one row-1 caption, with sub-captions in row 2. If iCyMode is none of the four
    ''' handled values, clen stays 0 and nothing is merged after the unmerge.
    ''' </summary>
    Private Sub SetLdgColMerged()
        Dim clen As Integer, I As Integer
        Try
            CJnlLdg.Face.FixedRows = 2
            ' Earlier merges are cleared first because the column count changes with the mode, and
            ' old spans would overlap the new ones.
            CJnlLdg.Merge.UnMergeAll()
            If iCyMode = Utility.glTypeAllCyMoreCol Then
                clen = 9
            ElseIf iCyMode = Utility.glTypeBaseCy Or iCyMode = Utility.glTypeAllCy Then
                clen = 6
            ElseIf iCyMode = Utility.glTypeForCy Then
                clen = 5
            End If
            For I = 1 To clen
                CJnlLdg.Merge.MergeCell(1, I, 2, I)
            Next
            ' Here the balance takes two columns, direction and amount, under one caption.
            If iCyMode = Utility.glTypeAllCyMoreCol Or iCyMode = Utility.glTypeBaseCy Or iCyMode = Utility.glTypeAllCy Then
                CJnlLdg.Merge.MergeCell(1, clen + 1, 1, clen + 2)
            ElseIf iCyMode = Utility.glTypeForCy Then
                CJnlLdg.Merge.MergeCell(1, clen + 1, 1, clen + 2)
                CJnlLdg.Merge.MergeCell(1, clen + 3, 1, clen + 4)
                CJnlLdg.Merge.MergeCell(1, clen + 5, 1, clen + 7)
            End If
        Catch err As Exception
            PubModel.WriteErrorLogs(err.ToString())
            PubModel.MsgShow(err, "33011", "表头融合出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Each grid row is given as a "|"-separated string, one field per column counting from column
    ''' 1, so the fields fall under the merges from SetLdgColMerged. Rows 1 and 2 are fixed header
    ''' text; row 3 onward comes from LoadCnLdgFillRow, which also receives e.clrBack.
    ''' </summary>
    Private Sub CJnlLdg_FillRow(ByVal sender As Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FillRowEvent) Handles CJnlLdg.FillRow
        Try
            If e.lRow = 1 Then
                If iCyMode = Utility.glTypeAllCyMoreCol Then
                    ' Nine captions fill the columns merged down both rows, since clen is 9. 余额 is
                    ' field 10 and spans merged columns 10-11.
                    e.strRowData = "日期|凭证字号|摘要|对方科目|币别|汇率|原币金额|借方金额|贷方金额|余额||"
                ElseIf iCyMode = Utility.glTypeBaseCy Or iCyMode = Utility.glTypeAllCy Then
                    e.strRowData = "日期|凭证字号|摘要|对方科目|借方金额|贷方金额|余额||"
                ElseIf iCyMode = Utility.glTypeForCy Then
                    e.strRowData = "日期|凭证字号|摘要|对方科目|汇率|借方金额||贷方金额||余额|||"
                End If
            ElseIf e.lRow = 2 Then
                If iCyMode = Utility.glTypeAllCyMoreCol Then
                    ' Nine empty fields place 方向 under the balance's first column; the next field
                    ' is the balance amount column.
                    e.strRowData = "|||||||||方向||"
                ElseIf iCyMode = Utility.glTypeBaseCy Or iCyMode = Utility.glTypeAllCy Then
                    e.strRowData = "||||||方向||"
                ElseIf iCyMode = Utility.glTypeForCy Then
                    ' Fields 6-9 split debit and credit into 原币/本位币; fields 10-12 are direction,
                    ' original and base balance.
                    e.strRowData = "|||||原币|本位币|原币|本位币|方向|原币|本位币|"
                End If
            Else
                LoadCnLdgFillRow(e.lRow, e.strRowData, e.clrBack)
            End If
        Catch err As Exception
            PubModel.WriteErrorLogs(err.ToString())
            PubModel.MsgShow(err, "33004", "读取数据失败。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when more than one cash account is listed in TreeView. It returns False
    ''' for no accounts, for exactly one (whose ledger is loaded here), when the query gives
    ''' Nothing, or on an exception, which is only logged.
    ''' </summary>
    Private Function LoadCJnlAcct() As Boolean
        Try
            Dim strAcct As String = String.Empty
            Dim strCode As String = String.Empty
            Dim strName As String = String.Empty
            Dim strCyCode As String = String.Empty

            Dim strPeriod As String
            Dim tNode As System.Windows.Forms.TreeNode, tNode2 As System.Windows.Forms.TreeNode
            Dim t As Integer

            ' State is reset before the filter is read; Acctblnl ends False only in the
            ' single-account branch.
            Acctblnl = True
            iStartYear = ""
            iEndYear = ""
            iStartPeriod = ""
            iEndPeriod = ""
            ActiveAcctRow = 0
            With (CJnlFltTemp)
                iStartYear = .NumUpDoYear1.Value
                iEndYear = .NumUpDoYear2.Value
                iStartPeriod = .NumUpDoPeriod1.Value
                iEndPeriod = .NumUpDoPeriod2.Value
            End With
            strPeriod = "会计期间：" + iStartYear + "年第" + iStartPeriod + "期"
            strCy = "币别：" + Trim(CJnlFltTemp.cbCury.Text)
            CJnlNPrint.MSG2 = strCy
            ' Example: start period 3 and end period 5 in the same year give a caption ending
            ' "第3期-5期". When the years differ, the end year is inserted as well.
            If iStartYear = iEndYear And iStartPeriod = iEndPeriod Then
                strYearPeriod = strPeriod
            ElseIf iStartYear = iEndYear And iStartPeriod <> iEndPeriod Then
                strYearPeriod = strPeriod & "-" & iEndPeriod & "期"
            Else
                strYearPeriod = strPeriod & "-" & iEndYear & "年第" & iEndPeriod & "期"
            End If
            CJnlNPrint.MSG1 = strYearPeriod


            ' Only cash accounts (FIsCash = -1) are loaded, ordered by FID. The row index in
            ' dtCAcct becomes each node's Tag and is the index RefreshLedger works with.
            dtCAcct = ModDTSCall.SelectRecord("SELECT AccountID,FAcctName,CurrencyID from cn_Account Where FIsCash=-1 order by FID").Tables(0)

            If dtCAcct Is Nothing Then Exit Function
            CAcctCount = dtCAcct.Rows.Count

            If CAcctCount = 0 Then '没数据直接刷新，清空数据
                InitRefreshLedger()
                Return False
            ElseIf CAcctCount = 1 Then
                gMainform.MenuItems("First").Enabled = False
                gMainform.MenuItems("Pre").Enabled = False
                gMainform.MenuItems("Next").Enabled = False
                gMainform.MenuItems("Last").Enabled = False
                CJnlNPrint.ShowFirst = False
                CJnlNPrint.ShowPre = False
                CJnlNPrint.ShowNext = False
                CJnlNPrint.ShowLast = False
                TreeView.Nodes.Clear()
                strCode = Trim(VIsDBNulls(dtCAcct.Rows(0)("AccountID"), 0))
                strName = Trim(VIsDBNulls(dtCAcct.Rows(0)("FAcctName"), 0))
                strCyCode = Trim(VIsDBNulls(dtCAcct.Rows(0)("CurrencyID"), 0))
                strAcct = "[" & strCode & "]" & strName & "-" & GetCyIDFromList("", strCyCode)
                tNode = New System.Windows.Forms.TreeNode(strAcct)
                TreeView.Nodes.Add(tNode)
                tNode.Tag = 0
                Acctblnl = False
                RefreshLedgerData(CInt(tNode.Tag))
                Return False
            ElseIf CAcctCount > 1 Then
                ' BeginUpdate/EndUpdate stop the tree from redrawing after every node added.
                TreeView.BeginUpdate()
                TreeView.Nodes.Clear()
                For t = 0 To CAcctCount - 1
                    strCode = Trim(VIsDBNulls(dtCAcct.Rows(t)("AccountID"), 0))
                    strName = Trim(VIsDBNulls(dtCAcct.Rows(t)("FAcctName"), 0))
                    strCyCode = Trim(VIsDBNulls(dtCAcct.Rows(t)("CurrencyID"), 0))
                    strAcct = "[" & strCode & "]" & strName & "-" & GetCyIDFromList("", strCyCode)
                    tNode2 = New System.Windows.Forms.TreeNode(strAcct)
                    TreeView.Nodes.Add(tNode2)
                    tNode2.Tag = t
                Next
                TreeView.EndUpdate()
            End If
            LoadCJnlAcct = True
        Catch err As Exception
            PubModel.WriteErrorLogs(err.ToString())
        End Try


    End Function

    ''' <summary>
    ''' Example with 3 accounts: going from row 1 to row 2 enables First/Pre, and because 2 equals
    ''' CAcctCount - 1 it disables Next/Last. A step back only turns Next/Last on and leaves
    ''' First/Pre as they were. Repeating a row that is neither first nor last changes nothing.
    ''' </summary>
    Private Sub RefreshLedger(ByVal mActiveAcctRow As Integer)
        Try
            If mActiveAcctRow < 0 Then Exit Sub
            If CAcctCount = 0 Then Exit Sub
            If mActiveAcctRow = 0 Then
                gMainform.MenuItems("First").Enabled = False
                gMainform.MenuItems("Pre").Enabled = False
                gMainform.MenuItems("Next").Enabled = True
                gMainform.MenuItems("Last").Enabled = True
                CJnlNPrint.ShowFirst = False
                CJnlNPrint.ShowPre = False
                CJnlNPrint.ShowNext = True
                CJnlNPrint.ShowLast = True
            ElseIf mActiveAcctRow < ActiveAcctRow2 Then
                gMainform.MenuItems("Next").Enabled = True
                gMainform.MenuItems("Last").Enabled = True
                CJnlNPrint.ShowNext = True
                CJnlNPrint.ShowLast = True
                If mActiveAcctRow = 0 Then
                    gMainform.MenuItems("First").Enabled = False
                    gMainform.MenuItems("Pre").Enabled = False
                    CJnlNPrint.ShowFirst = False
                    CJnlNPrint.ShowPre = False
                End If
            ElseIf mActiveAcctRow > ActiveAcctRow2 Then
                gMainform.MenuItems("First").Enabled = True
                gMainform.MenuItems("Pre").Enabled = True
                CJnlNPrint.ShowFirst = True
                CJnlNPrint.ShowPre = True
                If mActiveAcctRow = CAcctCount - 1 Then
                    gMainform.MenuItems("Next").Enabled = False
                    gMainform.MenuItems("Last").Enabled = False
                    CJnlNPrint.ShowNext = False
                    CJnlNPrint.ShowLast = False
                End If
            ElseIf mActiveAcctRow = CAcctCount - 1 Then
                gMainform.MenuItems("First").Enabled = True
                gMainform.MenuItems("Pre").Enabled = True
                gMainform.MenuItems("Next").Enabled = False
                gMainform.MenuItems("Last").Enabled = False
                CJnlNPrint.ShowFirst = True
                CJnlNPrint.ShowPre = True
                CJnlNPrint.ShowNext = False
                CJnlNPrint.ShowLast = False
            End If
            ' This must be stored after the checks, because the next call compares its row against
            ' it.
            ActiveAcctRow2 = mActiveAcctRow
        Catch Err As Exception
            PubModel.WriteErrorLogs(Err.ToString())
            PubModel.MsgShow(Err, "33005", "生成数据失败。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Empties the form when no account exists: navigation off, tree cleared, CCounts zeroed, and
    ''' the grid cut back to its header rows.
    ''' </summary>
    Private Sub InitRefreshLedger()
        CJnlNPrint.AcctMSG = ""
        gMainform.MenuItems("First").Enabled = False
        gMainform.MenuItems("Pre").Enabled = False
        gMainform.MenuItems("Next").Enabled = False
        gMainform.MenuItems("Last").Enabled = False
        CJnlNPrint.ShowFirst = False
        CJnlNPrint.ShowPre = False
        CJnlNPrint.ShowNext = False
        CJnlNPrint.ShowLast = False
        TreeView.Nodes.Clear()
        CCounts = 0
        InitLdgColWidth()
        ' Two rows leave only the headers; SetLdgColMerged then sets FixedRows and the merges
        ' again for the current mode.
        CJnlLdg.Face.Rows = 2
        SetLdgColMerged()
    End Sub
End Class
