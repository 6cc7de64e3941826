' Refreshes the subsidiary ledger view: it builds a query from the filter form to list
' account/detail pairs with balances in the chosen periods, fills the account tree, and lays out
' the two-row grid header. LoadSubAcct is the entry point. It resets the period state and sets the
' print header texts. It then takes one of three paths: with no rows it clears everything through
' InitRefreshLedger, with one row it loads that row directly through RefreshLedgerData, and with
' more it fills the tree with nodes whose Tag is the row index into dtSubAcct. The header captions
' in subldg_FillRow and the spans in SetLdgColMerged both depend on iCyMode and AcctID2Count and
' must change together. RefreshLedger keeps the navigation commands in step with the selected
' index, and TheadRefreshLedger keeps the form responsive while a worker thread runs.
Option Strict Off
Option Explicit On

Imports System.EventArgs
Imports AxLEDGER50Lib

Partial Public Class frmSubLdg
	Inherits UnPrint.frmCommon
	
	'辅助账判断
	
	'重设合并列
	Private Sub SetLdgColMerged()
		' intTitleCols is the number of leading columns whose caption fills both header rows; the
		' merges after the loop group amount columns under one row-1 caption. Columns are 1-based,
		' so pipe field n from subldg_FillRow lands in column n+1.
		Dim intTitleCols As Integer, intLoop As Integer
		Try
			Subldg.Face.FixedRows = 2
			' Old spans are removed first because iCyMode or AcctID2Count may have changed since
			' the last layout, and stale spans would overlap the new ones.
			Subldg.Merge.UnMergeAll()
			'融合表格列头
			If iCyMode = Utility.glTypeAllCyMoreCol Then
				' Subtracting AcctID2Count drops the 对方科目 column: glTypeAllCyMoreCol gives 8
				' columns (日期 to 贷方金额) when it is 1 and 9 when it is 0. If iCyMode matches no
				' branch, intTitleCols stays 0 and nothing is merged.
				intTitleCols = 9 - AcctID2Count
			ElseIf iCyMode = Utility.glTypeBaseCy Or iCyMode = Utility.glTypeAllCy Then 
				intTitleCols = 6 - AcctID2Count
			ElseIf iCyMode = Utility.glTypeForCy Then 
				intTitleCols = 5 - AcctID2Count
			End If
			For intLoop = 1 To intTitleCols
				Subldg.Merge.MergeCell(1, intLoop, 2, intLoop)
			Next 
			If iCyMode = Utility.glTypeAllCyMoreCol Or iCyMode = Utility.glTypeBaseCy Or iCyMode = Utility.glTypeAllCy Then 
				' 余额 spans two columns in row 1, with 方向 under the first in row 2. For example,
				' glTypeBaseCy with AcctID2Count = 1 gives intTitleCols 5, so columns 6–7 are
				' merged.
				Subldg.Merge.MergeCell(1, intTitleCols + 1, 1, intTitleCols + 2)
			ElseIf iCyMode = Utility.glTypeForCy Then 
				' Foreign-currency mode splits debit, credit and balance into sub-columns. With
				' AcctID2Count = 1, intTitleCols is 4, so debit spans 5–6, credit 7–8 and balance
				' 9–11 (方向, 原币, 本位币).
				Subldg.Merge.MergeCell(1, intTitleCols + 1, 1, intTitleCols + 2)
				Subldg.Merge.MergeCell(1, intTitleCols + 3, 1, intTitleCols + 4)
				Subldg.Merge.MergeCell(1, intTitleCols + 5, 1, intTitleCols + 7)
			End If
		Catch ex As System.Exception
			' Failures are logged and shown with code 25011, and any spans applied before the
			' exception remain.
			WriteErrorLogs(ex.ToString)
			MsgShow(ex, "25011", "表头融合出错。", "")
		End Try
	End Sub
	
	''' <summary>
	''' Rows 1 and 2 get fixed pipe-separated header captions, while every later row is a data row
	''' passed to LoadSubLdgFillRow with the event's row text and back colour.
	''' </summary>
	Private Sub subldg_FillRow(ByVal sender As Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FillRowEvent) Handles Subldg.FillRow
		Try
			If e.lRow = 1 Then
				If iCyMode = Utility.glTypeAllCyMoreCol Then
					If AcctID2Count = 1 Then
						' Empty trailing fields fill the columns that sit under the merged 余额
						' caption.
						e.strRowData = "日期|凭证字号|摘要|币别|汇率|原币金额|借方金额|贷方金额|余额||"
					Else
						e.strRowData = "日期|凭证字号|摘要|对方科目|币别|汇率|原币金额|借方金额|贷方金额|余额||"
					End If
				ElseIf iCyMode = Utility.glTypeBaseCy Or iCyMode = Utility.glTypeAllCy Then 
					If AcctID2Count = 1 Then
						e.strRowData = "日期|凭证字号|摘要|借方金额|贷方金额|余额||"
					Else
						e.strRowData = "日期|凭证字号|摘要|对方科目|借方金额|贷方金额|余额||"
					End If
				ElseIf iCyMode = Utility.glTypeForCy Then 
					If AcctID2Count = 1 Then
						e.strRowData = "日期|凭证字号|摘要|汇率|借方金额||贷方金额||余额|||"
					Else
						e.strRowData = "日期|凭证字号|摘要|对方科目|汇率|借方金额||贷方金额||余额|||"
					End If
				End If
			ElseIf e.lRow = 2 Then 
				If iCyMode = Utility.glTypeAllCyMoreCol Then
					If AcctID2Count = 1 Then
						' 方向 is the ninth field, so it lands in column 9, the first column of the
						' merged 余额 group.
						e.strRowData = "||||||||方向||"
					Else
						e.strRowData = "|||||||||方向||"
					End If
				ElseIf iCyMode = Utility.glTypeBaseCy Or iCyMode = Utility.glTypeAllCy Then 
					If AcctID2Count = 1 Then
						e.strRowData = "|||||方向||"
					Else
						e.strRowData = "||||||方向||"
					End If
				ElseIf iCyMode = Utility.glTypeForCy Then 
					If AcctID2Count = 1 Then
						' These labels sit under the merged debit, credit and balance captions of
						' row 1.
						e.strRowData = "||||原币|本位币|原币|本位币|方向|原币|本位币|"
					Else
						e.strRowData = "|||||原币|本位币|原币|本位币|方向|原币|本位币|"
					End If
				End If
			Else
				LoadSubLdgFillRow(e.lRow, e.strRowData, e.clrBack)
            End If
		Catch ex As System.Exception
			WriteErrorLogs(ex.ToString)
			' A failure on any row is logged and reported with code 25004 instead of reaching the
			' control.
			MsgShow(ex, "25004", "读取数据失败。", "")
			
		End Try
    End Sub


    ''' <summary>
    ''' 读取科目列表
    ''' </summary>
    Private Function LoadSubAcct(Optional ByVal sDetailID As String = "") As Boolean
        ' Returns True only when more than one row matched and the tree was filled. It returns
        ' False in three cases: no match, a single row that was loaded directly, or a logged
        ' exception (the function's default value). With g_SoftTag 1, a non-empty sDetailID limits
        ' the query to that detail number.
        Try
            Dim strACctID As String = String.Empty
            Dim strAcctName As String = String.Empty
            Dim strDetailID As String = String.Empty
            Dim strNodeText As String = String.Empty

            ' Acctblnl stays True while the list is built and is cleared only on the single-row
            ' path, just before RefreshLedgerData.
            Acctblnl = True

            '初始化年刷选
            iStartYear = ""
            iEndYear = ""
            iStartPeriod = ""
            iEndPeriod = ""
            ActiveAcctRow = 0

            '输出SQL语句
            Dim strSQLSelectAcct As String
            strSQLSelectAcct = "SELECT distinct Balance.AccountID,Balance.DetailNumber,Account.Name FROM (Balance "
            strSQLSelectAcct = strSQLSelectAcct & " LEFT JOIN Account ON Account.NumberID=Balance.AccountID)"
            strSQLSelectAcct = strSQLSelectAcct & " LEFT JOIN AcctPeriod ON (AcctPeriod.fyear=Balance.fYear) AND (AcctPeriod.period=balance.period)"

            Dim strSQLWhere As String

            '输出过滤条件
            With Me.SlFilterTemp
                iStartYear = .NumUpDoYear1.Value
                iEndYear = .NumUpDoYear2.Value
                iStartPeriod = .NumUpDoPeriod1.Value
                iEndPeriod = .NumUpDoPeriod2.Value

                ' The window runs from day 1 of the start period to the last day of the end
                ' period; DaysInMonth makes end period 2 in a leap year use day 29. Both sides are
                ' zero-padded yyyy-MM-dd text, so the string comparison orders them the same way
                ' as the dates.
                strSQLWhere = " where format(StartDate,'YYYY-MM-dd')>='" & Format(CDate(iStartYear & "-" & iStartPeriod & "-01"), "yyyy-MM-dd") & "' and " & " format(EndDate,'YYYY-MM-dd')<='" & Format(CDate(iEndYear & "-" & iEndPeriod & "-" & DateTime.DaysInMonth(CInt(iEndYear), CInt(iEndPeriod))), "yyyy-MM-dd") & "'"


                '现金|银行的选项
                If NoteType = eNoteType.CashJournal Then
                    strSQLWhere = strSQLWhere & " and Balance.AccountID in (select distinct NumberID from account where  IsCash='True')"
                End If
                If NoteType = eNoteType.BankJournal Then
                    strSQLWhere = strSQLWhere & " and Balance.AccountID in (select distinct NumberID from account where  IsBank='True')"
                End If

                ' Account bounds are compared as text, so codes order lexicographically; each
                ' value passes through CheckSQL before being embedded.
                If Not IsEmptyStr(.cbStartAcct.Text) Then
                    strSQLWhere = strSQLWhere & " AND Balance.AccountID>= '" & CheckSQL(.cbStartAcct.Text.Trim) & "'"
                End If
                If Not IsEmptyStr(.cbEndAcct.Text) Then
                    strSQLWhere = strSQLWhere & " AND Balance.AccountID<= '" & CheckSQL(.cbEndAcct.Text.Trim) & "'"
                End If
                If .rbtLevenl.Checked = True Then
                    ' Equal levels give one equality test; otherwise the range is inclusive at
                    ' both ends.
                    If .NumUpDoLevenl1.Value = .NumUpDoLevenl2.Value Then
                        strSQLWhere = strSQLWhere & " AND Account.Levenl= " & .NumUpDoLevenl1.Value
                    Else
                        strSQLWhere = strSQLWhere & " AND Account.Levenl>= " & .NumUpDoLevenl1.Value
                        strSQLWhere = strSQLWhere & " AND Account.Levenl<= " & .NumUpDoLevenl2.Value
                    End If
                End If
                ' The sub-account limit applies only while the group box is enabled, so a checked
                ' option in a disabled box has no effect.
                If .grbSub.Enabled = True Then
                    If .rbtShowSubAcct.Checked = True Then
                        strSQLWhere = strSQLWhere & " AND Balance.AccountID in(select AccountID from SubAcct)"
                    End If
                End If

                '币别
                If iCyMode <> Utility.glTypeAllCyMoreCol And iCyMode <> Utility.glTypeAllCy Then
                    ' The two all-currency modes list every currency, so only the other modes
                    ' filter on the currency chosen in the combo.
                    strSQLWhere = strSQLWhere & " AND Balance.CurrencyID =  '" & GetCyIDFromList(.cbCury.Text, "") & "'"
                End If
                '仅显示有发生额的科目
                If .chkOnlyShowDC.Checked Then
                    strSQLWhere = strSQLWhere & " And (Balance.Debit <> 0 Or Balance.Credit <> 0) "
                End If

                '分项核算支持
                If (.chkShowItem.Checked) Then
                    Dim strClsID As String
                    strClsID = getStrItemClass(.cbItemClass.Text, "")
                    ' A dummy or empty class id adds no class filter. When chkBalance_ClsID is
                    ' True, the pattern requires a comma right after the id inside ClsID;
                    ' otherwise any substring match counts.
                    If strClsID <> Utility.idsDummy And strClsID <> Utility.idsEmpty Then
                        If chkBalance_ClsID() Then
                            strSQLWhere = strSQLWhere & " AND Balance.ClsID like '%" & strClsID & ",%'"
                        Else
                            strSQLWhere = strSQLWhere & " AND Balance.ClsID like '%" & strClsID & "%'"
                        End If
                    End If

                    Dim strDetailNumberStart As String
                    Dim strDetailNumberEnd As String

                    ' g_SoftTag 1 filters by lists from GetItemDetailID. Other values match the
                    ' typed start and end text as substrings, and when both are filled, both LIKE
                    ' tests must hold.
                    Select Case g_SoftTag
                        Case 1
                            If Not sDetailID = "" Then
                                strSQLWhere = strSQLWhere & " AND Balance.DetailNumber='" & sDetailID & "'"
                            Else
                                strDetailNumberStart = GetItemDetailID(strClsID, .cbItemStartID.Text)
                                strDetailNumberEnd = GetItemDetailID(strClsID, .cbItemEndID.Text)

                                ' Both lookups must return text before any detail filter is added.
                                ' If one is empty, no detail filter is applied even though its
                                ' combo has text, and the lists are inserted directly inside IN
                                ' (...).
                                If strDetailNumberStart <> "" And strDetailNumberEnd <> "" Then
                                    If Not IsEmptyStr(.cbItemStartID.Text) And Not IsEmptyStr(.cbItemEndID.Text) Then
                                        If .cbItemStartID.Text = .cbItemEndID.Text Then
                                            strSQLWhere = strSQLWhere & " AND Balance.DetailNumber in (" & strDetailNumberStart & ")"
                                        Else
                                            ' Different start and end items match rows in either
                                            ' list; detail numbers between the two are not
                                            ' included.
                                            strSQLWhere = strSQLWhere & " AND (Balance.DetailNumber in (" & strDetailNumberStart & ")"
                                            strSQLWhere = strSQLWhere & " OR Balance.DetailNumber in (" & strDetailNumberEnd & "))"
                                        End If
                                    Else
                                        If Not IsEmptyStr(.cbItemStartID.Text) Then
                                            strSQLWhere = strSQLWhere & " AND Balance.DetailNumber in (" & strDetailNumberStart & ")"
                                        Else
                                            If Not IsEmptyStr(.cbItemEndID.Text) Then
                                                strSQLWhere = strSQLWhere & " AND Balance.DetailNumber in (" & strDetailNumberEnd & ")"
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Case Else

                            If Not IsEmptyStr(.cbItemStartID.Text) Then
                                strSQLWhere = strSQLWhere & " AND Balance.DetailNumber like '%" & CheckSQL(.cbItemStartID.Text.Trim) & "%'"
                            End If
                            If Not IsEmptyStr(.cbItemEndID.Text) Then
                                strSQLWhere = strSQLWhere & " AND Balance.DetailNumber like '%" & CheckSQL(.cbItemEndID.Text.Trim) & "%'"
                            End If
                    End Select


                Else
                    '没有启用分项核算的，ClsID必须为Dummy,核算项目代码必须为Dummy

                    strSQLWhere = strSQLWhere & " AND Balance.DetailNumber= '" & Utility.idsDummy & "' and Balance.ClsID='" & Utility.idsDummy & "'"
                End If
            End With

            '生成抬头栏
            Dim strTitle As String
            ' For example, start 3 and end 5 in the same year yields "…第3期-5期", while a span
            ' across years repeats the end year.
            strTitle = "会计期间：" & iStartYear & "年第" & iStartPeriod & "期"

            ' The print header texts are set before the query runs, so they reflect the filter
            ' even when no rows come back.
            strCy = "币别：" & Trim(SlFilterTemp.cbCury.Text)
            SubNotePrint.MSG2 = strCy

            If iStartYear = iEndYear And iStartPeriod = iEndPeriod Then
                strYearPeriod = strTitle
            ElseIf iStartYear = iEndYear And iStartPeriod <> iEndPeriod Then 
                strYearPeriod = strTitle & "-" & iEndPeriod & "期"
            Else
                strYearPeriod = strTitle & "-" & iEndYear & "年第" & iEndPeriod & "期"
            End If

            SubNotePrint.MSG1 = strYearPeriod

            '路径乘接
            strSQLSelectAcct = strSQLSelectAcct & strSQLWhere

            '建立DA,DT
            dtSubAcct = SelectRecord(strSQLSelectAcct).Tables(0)
            ' A missing table returns False without touching the tree or the navigation state.
            If dtSubAcct Is Nothing Then Return False
            SubAcctCount = dtSubAcct.Rows.Count
            If SubAcctCount = 0 Then
                InitRefreshLedger()
                Return False
            End If
            ' A single row leaves nothing to navigate, so all four commands are disabled and the
            ' row loads here. The function still returns False, so callers must not treat False as
            ' no data.
            If SubAcctCount = 1 Then
                gMainform.MenuItems("First").Enabled = False
                gMainform.MenuItems("Pre").Enabled = False
                gMainform.MenuItems("Next").Enabled = False
                gMainform.MenuItems("Last").Enabled = False
                SubNotePrint.ShowFirst = False
                SubNotePrint.ShowPre = False
                SubNotePrint.ShowNext = False
                SubNotePrint.ShowLast = False
                Me.TreeView.Nodes.Clear()
                ' If getmDetailNumber yields idsEmpty, the node text stays "[code]name" with no
                ' detail suffix.
                strACctID = Trim(VIsDBNulls(dtSubAcct.Rows(0).Item("AccountID"), 0))
                strAcctName = Trim(VIsDBNulls(dtSubAcct.Rows(0).Item("Name"), 0))
                strDetailID = getmDetailNumber(Trim(VIsDBNulls(dtSubAcct.Rows(0).Item("DetailNumber"), 0)))
                strNodeText = "[" & strACctID & "]" & strAcctName
                If strDetailID <> Utility.idsEmpty Then strNodeText = strNodeText & " -" & strDetailID

                Dim Node As New TreeNode(strNodeText)
                Me.TreeView.Nodes.Add(Node)
                ' Tag is the row index that RefreshLedgerData receives; here 0 is the only row.
                Node.Tag = 0

                Acctblnl = False
                RefreshLedgerData(CInt(Node.Tag))
                Return False
            ElseIf SubAcctCount > 1 Then 
                Me.TreeView.BeginUpdate()
                Me.TreeView.Nodes.Clear()
                Dim j As Integer
                For j = 0 To SubAcctCount - 1
                    strACctID = Trim(CStr(dtSubAcct.Rows(j).Item("AccountID")))
                    strAcctName = Trim(VIsDBNulls(dtSubAcct.Rows(j).Item("Name"), 0))
                    strDetailID = getmDetailNumber(Trim(VIsDBNulls(dtSubAcct.Rows(j).Item("DetailNumber"), 0)))
                    strNodeText = "[" & strACctID & "]" & strAcctName
                    If strDetailID <> Utility.idsEmpty Then strNodeText = strNodeText & " -" & strDetailID

                    Dim Node As New TreeNode(strNodeText)
                    Me.TreeView.Nodes.Add(Node)
                    ' Each Tag is its row index j, so the node order must match the row order of
                    ' dtSubAcct.
                    Node.Tag = j
                Next

                Me.TreeView.EndUpdate()
            End If
            Return True
        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Sets only the enabled state of the menu items and print buttons, comparing the new index
    ''' with the previous one kept in ActiveAcctRow2 and saved at the end. A negative index or an
    ''' empty list returns before ActiveAcctRow2 changes.
    ''' </summary>
    Private Sub RefreshLedger(ByVal mActiveAcctRow As Integer)
        Try
            '判断科目选择范围
            If mActiveAcctRow < 0 Then Exit Sub
            If SubAcctCount = 0 Then Exit Sub
            '按照移动方向设置快捷键及按钮
            If mActiveAcctRow = 0 Then
                gMainform.MenuItems("First").Enabled = False
                gMainform.MenuItems("Pre").Enabled = False
                gMainform.MenuItems("Next").Enabled = True
                gMainform.MenuItems("Last").Enabled = True
                SubNotePrint.ShowFirst = False
                SubNotePrint.ShowPre = False
                SubNotePrint.ShowNext = True
                SubNotePrint.ShowLast = True
            ElseIf mActiveAcctRow < ActiveAcctRow2 Then 
                gMainform.MenuItems("Next").Enabled = True
                gMainform.MenuItems("Last").Enabled = True
                SubNotePrint.ShowNext = True
                SubNotePrint.ShowLast = True
                If mActiveAcctRow = 0 Then
                    gMainform.MenuItems("First").Enabled = False
                    gMainform.MenuItems("Pre").Enabled = False
                    SubNotePrint.ShowFirst = False
                    SubNotePrint.ShowPre = False
                End If
            ElseIf mActiveAcctRow > ActiveAcctRow2 Then 
                gMainform.MenuItems("First").Enabled = True
                gMainform.MenuItems("Pre").Enabled = True
                SubNotePrint.ShowFirst = True
                SubNotePrint.ShowPre = True
                If mActiveAcctRow = SubAcctCount - 1 Then
                    gMainform.MenuItems("Next").Enabled = False
                    gMainform.MenuItems("Last").Enabled = False
                    SubNotePrint.ShowNext = False
                    SubNotePrint.ShowLast = False
                End If
            ElseIf mActiveAcctRow = SubAcctCount - 1 Then 
                gMainform.MenuItems("First").Enabled = True
                gMainform.MenuItems("Pre").Enabled = True
                gMainform.MenuItems("Next").Enabled = False
                gMainform.MenuItems("Last").Enabled = False
                SubNotePrint.ShowFirst = True
                SubNotePrint.ShowPre = True
                SubNotePrint.ShowNext = False
                SubNotePrint.ShowLast = False
            End If
            ActiveAcctRow2 = mActiveAcctRow
        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "25005", "生成数据失败。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the view to its empty state: no account message, navigation off, an empty tree,
    ''' SubCounts 0 and default column widths.
    ''' </summary>
    Private Sub InitRefreshLedger()
        SubNotePrint.AcctMSG = ""
        gMainform.MenuItems("First").Enabled = False
        gMainform.MenuItems("Pre").Enabled = False
        gMainform.MenuItems("Next").Enabled = False
        gMainform.MenuItems("Last").Enabled = False
        SubNotePrint.ShowFirst = False
        SubNotePrint.ShowPre = False
        SubNotePrint.ShowNext = False
        SubNotePrint.ShowLast = False
        TreeView.Nodes.Clear()
        SubCounts = 0
        InitLdgColWidth()
        ' Cutting the grid to the two header rows before SetLdgColMerged lets the spans be
        ' reapplied to a fresh header.
        Subldg.Face.Rows = 2
        SetLdgColMerged()
    End Sub

    Private Sub TheadRefreshLedger()
        Try
            SubNotePrint.Enabled = False
            Subldg.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            ' Turning this off stops the framework from raising an exception when the worker
            ' thread touches form controls.
            CheckForIllegalCrossThreadCalls = False
            thSubLdg = New System.Threading.Thread(AddressOf TheadSaveToSubLdg)
            thSubLdg.Start()
            ' The loop polls every 50 ms and calls DoEvents so paint and input messages keep
            ' flowing. Once _IsSubLdg is True, it restores the UI and returns without waiting for
            ' the thread to stop.
            Do While thSubLdg.ThreadState <> Threading.ThreadState.Stopped
                If _IsSubLdg = True Then
                    SetMsgString("")
                    Me.Cursor = Cursors.Default
                    SubNotePrint.Enabled = True
                    Subldg.Enabled = True
                    Exit Sub
                Else
                    SetMsgString("正在生成明细账,请稍候...")
                End If
                Application.DoEvents()
                System.Threading.Thread.Sleep(50)
            Loop
            ' After the thread stops, the cursor, status text and controls are restored;
            ' exceptions are swallowed without logging.
            Me.Cursor = Cursors.Default
            SetMsgString("")
            SubNotePrint.Enabled = True
            Subldg.Enabled = True

        Catch ex As System.Exception
        End Try
    End Sub
End Class
