Imports System.Threading
Partial Public Class frmItemSubLdg
    Inherits UnPrint.frmCommon

#Region "变量定义"

#End Region

#Region "项目明细账"
    ''' <summary>
    ''' 创建项目明细账数据
    ''' </summary>
    Private Sub LoadItemSub()
        Dim AcctMsg As String = String.Empty
        Dim mDispAcctName As String = String.Empty
        Dim strYear As String
        Dim strSQL As String
        Dim Condition As String
        Dim ItemClsCol As String
        Dim ItemStartFullID As String
        Dim ItemEndFullID As String
        Try
            ' Acctblnl is set to False again only in the single-item branch below. It stays True
            ' for every other result, including a load that exits early.
            Acctblnl = True
            iStartYear = ""
            iEndYear = ""
            iStartPeriod = ""
            iEndPeriod = ""
            ActiveAcctRow = 0
            ' The Account join is needed because the Levenl filter appended at the end refers to
            ' Account.Levenl. The condition built below is appended after the FROM clause. ClsID
            ' is read as ItemID, and both ItemID and DetailNumber are rewritten per row after the
            ' insert.
            strSQL = "SELECT distinct Balance.AccountID,Balance.ClsID as ItemID,Balance.DetailNumber" _
                & " FROM (Balance " _
                & " LEFT JOIN Account ON Account.NumberID=Balance.AccountID) " _
                & " LEFT JOIN V_Vchdate ON (V_Vchdate.fyear=Balance.fYear) AND (V_Vchdate.period=balance.period)"

            With ItemSubFtTemp
                iStartYear = .NumUpDoYear1.Value
                iEndYear = .NumUpDoYear2.Value
                iStartPeriod = .NumUpDoPeriod1.Value
                iEndPeriod = .NumUpDoPeriod2.Value
                ' Periods are taken as calendar months and dates are compared as yyyy-MM-dd text,
                ' so text order equals date order. For example, a start of period 3 gives day 01
                ' of month 03, and an end of period 2 in a non-leap year gives day 28.
                Condition = " where format(StartDate,'YYYY-MM-dd')>='" _
                    & Format(CDate(iStartYear & "-" & iStartPeriod & "-01"), "yyyy-MM-dd") _
                    & "' and  format(EndDate,'YYYY-MM-dd')<='" _
                    & Format(CDate(iEndYear & "-" & iEndPeriod & "-" _
                    & System.DateTime.DaysInMonth(CInt(iEndYear), CInt(iEndPeriod))), "yyyy-MM-dd") _
                    & "'"

                ' Both account bounds are inclusive string comparisons on AccountID, and an empty
                ' box leaves that side open.
                If Not GLApp.IsEmptyStr(.cbStartAcct.Text) Then
                    Condition = Condition & " AND Balance.AccountID>= '" & CheckSQL(.cbStartAcct.Text.Trim) & "'"
                End If
                If Not GLApp.IsEmptyStr(.cbEndAcct.Text) Then
                    Condition = Condition & " AND Balance.AccountID<= '" & CheckSQL(.cbEndAcct.Text.Trim) & "'"
                End If
                ' A currency filter is added only when one currency is chosen. The two
                ' all-currency modes read every CurrencyID.
                If iCyMode <> Utility.glTypeAllCyMoreCol And iCyMode <> Utility.glTypeAllCy Then
                    Condition = Condition & " AND Balance.CurrencyID='" & CheckSQL(GetCyIDFromList(.cbCury.Text, "")) & "'"
                End If
                If .chkOnlyShowDC.Checked Then
                    Condition = Condition & " And (Balance.Debit <> 0 Or Balance.Credit <> 0) "
                End If

                ItemClsCol = getStrItemClass(.cbItemClass.Text, "")
                mItemClsName = .cbItemClass.Text
                g_DataV.mClsID = ItemClsCol
                ' idsDummy and idsEmpty mean no class was chosen, so ClsID is not filtered. With
                ' the trailing comma, class 1 matches '1,' but not '12,'.
                If ItemClsCol <> idsDummy And ItemClsCol <> idsEmpty Then
                    If chkBalance_ClsID() Then                                  'Balance数据表是否包含ClsID字段
                        Condition = Condition & " AND Balance.ClsID like '%" & CheckSQL(ItemClsCol) & ",%'"
                    Else
                        Condition = Condition & " AND Balance.ClsID like '%" & CheckSQL(ItemClsCol) & "%'"
                    End If

                End If

                ' g_SoftTag 1 matches full detail ID lists with IN. Any other value matches the
                ' typed text as a substring with LIKE.
                Select Case g_SoftTag                                                   '项目起止
                    Case 1
                        ItemStartFullID = GetItemDetailID(ItemClsCol, CStr(.cbItemStartID.Text))
                        ItemEndFullID = GetItemDetailID(ItemClsCol, CStr(.cbItemEndID.Text))

                        ' No item filter is added unless both the start and the end resolve to
                        ' non-empty ID lists. Only the two endpoint lists are matched, not items
                        ' between them.
                        If ItemStartFullID <> "" And ItemEndFullID <> "" Then
                            If Not GLApp.IsEmptyStr(.cbItemStartID.Text) And Not GLApp.IsEmptyStr(.cbItemEndID.Text) Then
                                If .cbItemStartID.Text = .cbItemEndID.Text Then
                                    Condition = Condition & " AND Balance.DetailNumber in (" & ItemStartFullID & ")"
                                Else
                                    Condition = Condition & " AND (Balance.DetailNumber in (" & ItemStartFullID & ")"
                                    Condition = Condition & " OR Balance.DetailNumber in (" & ItemEndFullID & "))"
                                End If
                            ElseIf Not GLApp.IsEmptyStr(.cbItemStartID.Text) Then
                                Condition = Condition & " AND Balance.DetailNumber in (" & ItemStartFullID & ")"
                            ElseIf Not GLApp.IsEmptyStr(.cbItemEndID.Text) Then
                                Condition = Condition & " AND Balance.DetailNumber in (" & ItemEndFullID & ")"
                            End If
                        End If
                    ' When both boxes are filled, both LIKE clauses are ANDed, so DetailNumber
                    ' must contain both texts.
                    Case Else
                        If Not GLApp.IsEmptyStr(.cbItemStartID.Text) Then _
                               Condition = Condition & " AND Balance.DetailNumber like '%" & CheckSQL(.cbItemStartID.Text.Trim) & "%'"
                        If Not GLApp.IsEmptyStr(.cbItemEndID.Text) Then _
                               Condition = Condition & " AND Balance.DetailNumber like '%" & CheckSQL(.cbItemEndID.Text.Trim) & "%'"
                End Select


            End With

            strYear = "会计期间：" & iStartYear & "年第" & iStartPeriod & "期"     '生成年度与期间
            strCy = "币别：" & Trim(ItemSubFtTemp.cbCury.Text)                     '生成币别
            ISubNotePrint.MSG2 = strCy
            ' Same year and period gives a single period label. Same year with different periods
            ' appends only the end period, and different years repeat the year before the end
            ' period.
            If iStartYear = iEndYear And iStartPeriod = iEndPeriod Then     '生成年度期头
                strYearPeriod = strYear
            ElseIf iStartYear = iEndYear And iStartPeriod <> iEndPeriod Then
                strYearPeriod = strYear & "-" & iEndPeriod & "期"
            Else
                strYearPeriod = strYear & "-" & iEndYear & "年第" & iEndPeriod & "期"
            End If
            ISubNotePrint.MSG1 = strYearPeriod  '此句打印期间
            ' '*' detail rows and level-1 accounts are excluded for every filter combination.
            Condition = Condition & " AND Balance.DetailNumber<>'*' And Account.Levenl>1"

            strSQL = strSQL & Condition
            ' ItemsTemp is emptied before it is filled. If either statement fails, the method
            ' exits before setting _IsISubLdg, so the caller's polling loop runs until the thread
            ' stops.
            If Not ExecuteAccess("delete from ItemsTemp", True) Then Exit Sub
            If Not ExecuteAccess("insert into ItemsTemp  " & strSQL, True) Then Exit Sub

            Dim dtItemSTempT As DataTable
            dtItemSTempT = SelectRecord("select * from ItemsTemp order by UID").Tables(0)
            If dtItemSTempT Is Nothing Then Exit Sub
            ' With no rows the tree and navigation are reset. The loop below then does nothing,
            ' SubAcctCount becomes 0, neither branch runs, and the load still counts as
            ' successful.
            If dtItemSTempT.Rows.Count = 0 Then
                InitRefreshLedger()
            End If
            For iRecord As Integer = 0 To dtItemSTempT.Rows.Count - 1
                ' g_DataV.mDetailID is set before GetStrDetail and GetItemDetailID2 run. Each row
                ' is then rewritten by UID with that item ID and the detail ID for the class
                ' stored in g_DataV.mClsID above.
                g_DataV.mDetailID = CStr(VIsDBNulls(dtItemSTempT.Rows(iRecord).Item("DetailNumber"), 0))
                mItemID = GetStrDetail(1)
                If Not ExecuteAccess("Update ItemsTemp Set ItemID='" & GetStrDetail(1) _
                                     & "',DetailNumber='" & GetItemDetailID2(g_DataV.mClsID, mItemID) _
                                     & "' where UID=" & VIsDBNulls(dtItemSTempT.Rows(iRecord).Item("UID"), 1), True) Then Exit Sub
            Next
            ' dtItemSub holds one row per distinct item, and each becomes a tree node. dtItemSTemp
            ' keeps every item, account and detail combination in item order.
            dtItemSub = SelectRecord("select distinct ItemID from ItemsTemp order by ItemID").Tables(0)
            dtItemSTemp = SelectRecord("select distinct AccountID,ItemID,DetailNumber from ItemsTemp order by ItemID,AccountID").Tables(0)
            If dtItemSub Is Nothing Then Exit Sub
            If dtItemSTemp Is Nothing Then Exit Sub
            SubAcctCount = dtItemSub.Rows.Count
            ' With a single item all four navigation entries are off and the tree holds one node
            ' tagged 0.
            If SubAcctCount = 1 Then
                gMainform.MenuItems("ItemFirst").Enabled = False
                gMainform.MenuItems("ItemPre").Enabled = False
                gMainform.MenuItems("ItemNext").Enabled = False
                gMainform.MenuItems("ItemLast").Enabled = False
                ISubNotePrint.ShowFirst = False
                ISubNotePrint.ShowPre = False
                ISubNotePrint.ShowNext = False
                ISubNotePrint.ShowLast = False

                TreeView.Nodes.Clear()
                mItemID = Trim(CStr(VIsDBNulls(dtItemSub.Rows(0)("ItemID"), 0)))

                AcctMsg = "[" & mItemID & "] " & GetItemName2(mItemID)
                Dim tn As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode(AcctMsg)
                TreeView.Nodes.Add(tn)
                tn.Tag = 0
                Acctblnl = False
            ElseIf SubAcctCount > 1 Then

                ' BeginUpdate and EndUpdate batch the node additions. Each node's Tag is its row
                ' index in dtItemSub.
                TreeView.BeginUpdate()
                TreeView.Nodes.Clear()
                For i As Integer = 0 To SubAcctCount - 1
                    mItemID = Trim(CStr(VIsDBNulls(dtItemSub.Rows(i)("ItemID"), 0)))
                    AcctMsg = "[" & mItemID & "] " & GetItemName2(mItemID)
                    Dim tn As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode(AcctMsg)
                    TreeView.Nodes.Add(tn)
                    tn.Tag = i

                Next
                TreeView.EndUpdate()
            End If
            ' This flag tells the polling loop in TheadLoadItemSub that the load finished.
            _IsISubLdg = True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            '刷新失败
            _IsISubLdg = False
            MsgShow(ex, "31005", "生成数据失败。", "")
        End Try

    End Sub

    ''' <summary>
    ''' 根据TreeView 选择项，刷新序时账
    ''' </summary>
    ''' <param name="mActiveAcctRow">选择项的索引</param>
    ''' <remarks></remarks>
    Private Sub RefreshLedger(ByVal mActiveAcctRow As Integer)
        Try
            ' A negative index or an empty item list returns without touching the menus or
            ' ActiveAcctRow2.
            If mActiveAcctRow < 0 Then Exit Sub
            If SubAcctCount = 0 Then Exit Sub

            'ActiveAcctRow2是上一次的科目索引，不包括第一行的索引值
            If mActiveAcctRow = 0 Then
                ' Index 0 turns First and Pre off and Next and Last on, whatever SubAcctCount is.
                gMainform.MenuItems("ItemFirst").Enabled = False
                gMainform.MenuItems("ItemPre").Enabled = False
                gMainform.MenuItems("ItemNext").Enabled = True
                gMainform.MenuItems("ItemLast").Enabled = True
                ISubNotePrint.ShowFirst = False
                ISubNotePrint.ShowPre = False
                ISubNotePrint.ShowNext = True
                ISubNotePrint.ShowLast = True
            ElseIf mActiveAcctRow < ActiveAcctRow2 Then
                gMainform.MenuItems("ItemNext").Enabled = True
                gMainform.MenuItems("ItemLast").Enabled = True
                ISubNotePrint.ShowNext = True
                ISubNotePrint.ShowLast = True
                If mActiveAcctRow = 0 Then
                    gMainform.MenuItems("ItemFirst").Enabled = False
                    gMainform.MenuItems("ItemPre").Enabled = False
                    ISubNotePrint.ShowFirst = False
                    ISubNotePrint.ShowPre = False
                End If
            ElseIf mActiveAcctRow > ActiveAcctRow2 Then
                gMainform.MenuItems("ItemFirst").Enabled = True
                gMainform.MenuItems("ItemPre").Enabled = True
                ISubNotePrint.ShowFirst = True
                ISubNotePrint.ShowPre = True
                If mActiveAcctRow = SubAcctCount - 1 Then
                    gMainform.MenuItems("ItemNext").Enabled = False
                    gMainform.MenuItems("ItemLast").Enabled = False
                    ISubNotePrint.ShowNext = False
                    ISubNotePrint.ShowLast = False
                End If
            ElseIf mActiveAcctRow = SubAcctCount - 1 Then
                gMainform.MenuItems("ItemFirst").Enabled = True
                gMainform.MenuItems("ItemPre").Enabled = True
                gMainform.MenuItems("ItemNext").Enabled = False
                gMainform.MenuItems("ItemLast").Enabled = False
                ISubNotePrint.ShowFirst = True
                ISubNotePrint.ShowPre = True
                ISubNotePrint.ShowNext = False
                ISubNotePrint.ShowLast = False
            End If
            ' The index is stored for the comparison on the next call.
            ActiveAcctRow2 = mActiveAcctRow

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "31005", "生成数据失败。", "")
        End Try
    End Sub
    ''' <summary>
    ''' 初始化，刷新序时账
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitRefreshLedger()
        ISubNotePrint.AcctMSG = ""
        gMainform.MenuItems("ItemFirst").Enabled = False
        gMainform.MenuItems("ItemPre").Enabled = False
        gMainform.MenuItems("ItemNext").Enabled = False
        gMainform.MenuItems("ItemLast").Enabled = False
        ISubNotePrint.ShowFirst = False
        ISubNotePrint.ShowPre = False
        ISubNotePrint.ShowNext = False
        ISubNotePrint.ShowLast = False
        TreeView.Nodes.Clear()
        ItemSubCount = 0
        ' The ItemSLdg grid is cut back to two rows, so no old data rows remain.
        CType(ItemSLdg.Face, LEDGER50Lib.ILdgIFace_Face).Rows = 2

    End Sub
    ''' <summary>
    ''' 线程,创建项目明细账数据
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TheadLoadItemSub()
        ' The flag is cleared first so the loop below waits for LoadItemSub to set it.
        _IsISubLdg = False
        ISubNotePrint.Enabled = False
        ItemSLdg.Enabled = False
        Control.CheckForIllegalCrossThreadCalls = False
        ' The worker only marshals LoadItemSub back to the UI thread with Invoke and blocks until
        ' it finishes. The marshalled call is processed by Application.DoEvents in the loop below,
        ' so the load itself runs on the UI thread.
        Dim t1 As New Thread(Sub() Me.Invoke(New MethodInvoker(AddressOf LoadItemSub)))
        t1.Start()

        ' The loop leaves early once _IsISubLdg is True. If the load fails, the flag stays False
        ' and the loop ends when the thread stops, and both paths re-enable the controls.
        Do While t1.ThreadState <> ThreadState.Stopped
            If _IsISubLdg Then
                SetMsgString("")
                ISubNotePrint.Enabled = True
                ItemSLdg.Enabled = True
                Exit Sub
            End If
            SetMsgString("正在生成项目明细账,请稍候...")
            Application.DoEvents()
            Thread.Sleep(50)
        Loop
        SetMsgString("")
        ISubNotePrint.Enabled = True
        ItemSLdg.Enabled = True
    End Sub
    ''' <summary>
    ''' 线程，重新查询项目明细账数据
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TheadRefreshLedger()
        Try
            _IsISubLdg = False
            ISubNotePrint.Enabled = False
            ItemSLdg.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            Control.CheckForIllegalCrossThreadCalls = False
            ' Unlike TheadLoadItemSub, TheadSaveToItemSubLdg runs directly on this worker thread,
            ' which is kept in thISubLdg. That is why the cross-thread check is switched off
            ' first.
            thISubLdg = New Thread(AddressOf TheadSaveToItemSubLdg)
            thISubLdg.Start()

            ' The loop polls every 50 ms and pumps messages. It ends when _IsISubLdg becomes True
            ' or the thread stops.
            Do While thISubLdg.ThreadState <> ThreadState.Stopped
                If _IsISubLdg Then
                    SetMsgString("")
                    Me.Cursor = Cursors.Default
                    ISubNotePrint.Enabled = True
                    ItemSLdg.Enabled = True
                    Exit Sub
                End If
                SetMsgString("正在生成项目明细账,请稍候...")
                Application.DoEvents()
                Thread.Sleep(50)
            Loop

            ' These lines run when the thread stops without setting the flag, and they restore the
            ' cursor and controls the same way.
            Me.Cursor = Cursors.Default
            SetMsgString("")
            ISubNotePrint.Enabled = True
            ItemSLdg.Enabled = True
        Catch ex As Exception

        End Try
    End Sub
#End Region
End Class
