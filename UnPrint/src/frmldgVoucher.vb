''' <summary>
''' Shows a voucher-entry ledger for one period or for a filter, with a check-box tree of vouchers
''' that decides which vouchers the NotePrint1 component prints. LoadVoucherLedger runs
''' RefreshLedger on a worker thread. The worker fills the entry table tVch, the voucher-header set
''' rsVouch and several distinct-key tables; the tree is then built from those keys, and the ledger
''' control pulls its rows through the FillRow event. Tree check changes choose the print source:
''' every leaf checked means tVch, some checked means tVch2 queried by VoucherID, and none checked
''' means nothing. While printing, QueryRecordCounts supplies the number of entries for each
''' voucher, and QueryData fills the shared g_DataV record for each requested field.
''' </summary>
Public Class frmldgVoucher

    ''' <summary>
    ''' Numeric period used in the WHERE clause of RefreshLedger; MonthNumber sets it, and leaves it
    ''' unchanged when the month text is idsFilter or matches no abbreviation.
    ''' </summary>
    Private aPeriod As eMonth
    ''' <summary>
    ''' Either a three-letter month abbreviation or idsFilter; idsFilter means no period
    ''' restriction, and the Filter commands force it before reloading.
    ''' </summary>
    Private strMonth As String
    ''' <summary>
    ''' tVch holds every entry row of the current query in ledger order; tVch2 holds only the
    ''' entries of the checked tree leaves and is Nothing whenever the whole tree or none of it is
    ''' checked, which makes the print callbacks fall back to tVch.
    ''' </summary>
    Private tVch As DataTable, tVch2 As DataTable
    ''' <summary>
    ''' State that the next CallChekedShowTree call applies: True shows the tree panel, False hides
    ''' it.
    ''' </summary>
    Private CheckedShowTree As Boolean '是否显示树
    Private CheckErrorInfo As Boolean
    ''' <summary>
    ''' Filter dialog passed in by the caller; VoucherFilter shows it modally before each filtered
    ''' reload.
    ''' </summary>
    Friend VchFilterTemp As FrmFindVch


    ''' <summary>
    ''' Counts entry rows in tVch, not vouchers; the ledger has VchCount + 1 rows because row 1 is
    ''' the header.
    ''' </summary>
    Private VchCount As Integer '凭证数量
    ''' <summary>
    ''' Row count of tVch2, kept in step by TreeViewChecked and used by QueryDate to reach its last
    ''' row.
    ''' </summary>
    Private Vch2Count As Integer
    ''' <summary>
    ''' Debit and credit totals over all entries of the voucher most recently loaded by
    ''' GetVoucherEntry or GetOneVoucherEntry; the Total fields of QueryData read them.
    ''' </summary>
    Private mSumDeBal As Double, mSumCrBal As Double
    ''' <summary>
    ''' Distinct voucher headers (period, date, group name, group number, signers) in date, name,
    ''' number order; print record numbers index its rows, so its order is the voucher order for
    ''' printing.
    ''' </summary>
    Private rsVouch As DataSet
    ''' <summary>
    ''' Distinct (dt, groupname, groupnumber, VoucherID) rows; the leaf level of every tree layout
    ''' is read from here, with VoucherID as the leaf tag.
    ''' </summary>
    Private dts As DataTable
    ''' <summary>
    ''' Distinct formatted dates, the root level of both date-first tree layouts.
    ''' </summary>
    Private dtDt As DataTable
    ''' <summary>
    ''' dtGNa holds distinct (dt, groupname) pairs and dtGNum holds distinct (dt, groupnumber)
    ''' pairs, the second levels of the two date-first layouts.
    ''' </summary>
    Private dtGNa As DataTable
    Private dtGNum As DataTable
    ''' <summary>
    ''' dtGrNa holds distinct group names, the roots of the name-first layout, and dtGrNaNum holds
    ''' the (groupname, groupnumber) pairs under them.
    ''' </summary>
    Private dtGrNa As DataTable
    Private dtGrNaNum As DataTable
    ''' <summary>
    ''' Number of distinct vouchers, equal to the rsVouch row count; zero blocks the double-click
    ''' preview and makes the record-count callbacks return a single zero.
    ''' </summary>
    Private VchID As Integer '凭证张数求出

    ''' <summary>
    ''' True means every leaf is checked and tVch is the print source; False while tVch2 is Nothing
    ''' means nothing is selected for printing.
    ''' </summary>
    Private IsChkNodes As Boolean '是否有打印或预览节点
    ''' <summary>
    ''' True only while a double-click preview runs, so the print callbacks serve just the voucher
    ''' under the selected ledger row.
    ''' </summary>
    Private ChkDblLedgerPrintView As Boolean = False

    ''' <summary>
    ''' Scratch values the tree builders overwrite as they add nodes; afterwards they hold the last
    ''' date, group name and group number used.
    ''' </summary>
    Private Dt As String = String.Empty
    Private GrNa As String = String.Empty
    Private GrNum As String = String.Empty

    ''' <summary>
    ''' The MonthNumber call sets aPeriod before any load; CType throws if the form passed in is not
    ''' a FrmFindVch.
    ''' </summary>
    Public Sub New(ByVal frmVchFlt As Form, ByVal MonthTemp As String)
        InitializeComponent()
        VchFilterTemp = CType(frmVchFlt, FrmFindVch)
        strMonth = MonthTemp
        Call MonthNumber(strMonth)
    End Sub

    '按凭证字排序
    Private Sub LoadTreeGroupNameNumber()


        ' Builds the tree as group name, then group number, then date leaves, each leaf tagged
        ' with its VoucherID so TreeViewChecked can query the checked vouchers. Each level's
        ' Select uses the parent node tags as keys, so a number shared by two group names appears
        ' under each name with only its own leaves.
        Dim tNodeGN, tNodeGNum As TreeNode
        Dim dRows As DataRow()
        Dim dRow As DataRow()
        Dim rowI, rowJ, rowK As Integer
        Dim mTNodeDate As TreeNode

        Try
            TreeView.Nodes.Clear()
            ' Any earlier partial selection is dropped, so printing goes back to the full tVch
            ' until the user unchecks something.
            Call CleartVch2()

            ' With no group names the tree stays empty and IsChkNodes keeps its previous value.
            If dtGrNa Is Nothing Then
                Exit Sub
            ElseIf dtGrNa.Rows.Count = 0 Then
                Exit Sub
            End If

            ' Repainting is suspended while nodes are added; EndUpdate below repaints once.
            TreeView.BeginUpdate()
            For rowI = 0 To dtGrNa.Rows.Count - 1 '凭证字
                GrNa = dtGrNa.Rows(rowI).Item("GroupName")
                tNodeGN = New TreeNode(GrNa)
                tNodeGN.Tag = GrNa
                TreeView.Nodes.Add(tNodeGN)
                ' Every node starts checked, matching IsChkNodes = True at the end, so a fresh
                ' tree prints every voucher.
                tNodeGN.Checked = True
                ' The tag is quoted into the filter; for example, tag 记 gives GroupName='记' and
                ' returns every number used under that name.
                dRows = dtGrNaNum.Select("GroupName='" & tNodeGN.Tag & "'")
                ' A name with no numbers ends the whole build at this point, and IsChkNodes is not
                ' set.
                If dRows Is Nothing Then
                    Exit For
                ElseIf dRows.Length = 0 Then
                    Exit Sub
                End If

                For rowJ = 0 To dRows.Length - 1  '凭证号
                    GrNum = dRows(rowJ).Item("GroupNumber")
                    tNodeGNum = New TreeNode(GrNum)
                    tNodeGNum.Tag = GrNum
                    tNodeGN.Nodes.Add(tNodeGNum)
                    tNodeGNum.Checked = True
                    ' Leaves need both parent keys: the same number can exist under different
                    ' names, and one name and number pair on different dates gives one leaf per
                    ' date.
                    dRow = dts.Select("GroupName='" & tNodeGN.Tag & "' and " & _
                                                                        " GroupNumber='" & tNodeGNum.Tag & "'")
                    If dRow Is Nothing Then
                        Exit For
                    ElseIf dRow.Length = 0 Then
                        Exit Sub
                    End If
                    For rowK = 0 To dRow.Length - 1 '日期
                        Dt = dRow(rowK).Item("dt")
                        mTNodeDate = New TreeNode(Dt)
                        ' The tag is the VoucherID, not the date text; TreeViewChecked puts these
                        ' tags into an IN list.
                        mTNodeDate.Tag = dRow(rowK).Item("VoucherID")
                        tNodeGNum.Nodes.Add(mTNodeDate)
                        mTNodeDate.Checked = True
                    Next
                Next
            Next
            TreeView.EndUpdate()
            ' Reached only after the whole tree is built with every node checked, so the print
            ' source is tVch.
            IsChkNodes = True
        Catch ex As Exception
            ' Errors are logged, passed to MsgShow with code 23001 and recorded in CheckErrorInfo.
            Call WriteErrorLogs(ex.ToString)
            CheckErrorInfo = False
            MsgShow(ex, "23001", "凭证字号序节点错误。", "")
        End Try
    End Sub
    '按日期生成树
    Private Sub LoadTreeDateGroupNumber()
        ' Builds date, then group number, then group name leaves; the leaf label is the group name
        ' and its tag the VoucherID. The date keys are the yyyy-mm-dd text from the SQL Format
        ' call, so dtDt, dtGNum and dts must all use the same expression for these Selects to
        ' match.
        Dim tNodeGN, tNodeGnum As TreeNode
        Dim dRows As DataRow()
        Dim dRow As DataRow()
        Dim rowI, rowJ, rowK As Integer
        Dim mTNodeDate As TreeNode
        Dim ds As DataSet
        Try

            TreeView.Nodes.Clear()
            Call CleartVch2()

            If dtDt Is Nothing Then
                Exit Sub
            ElseIf dtDt.Rows.Count = 0 Then
                Exit Sub
            End If
            TreeView.BeginUpdate()
            For rowI = 0 To dtDt.Rows.Count - 1 '日期
                Dt = dtDt.Rows(rowI).Item("dt")
                tNodeGN = New TreeNode(Dt)
                tNodeGN.Tag = Dt
                TreeView.Nodes.Add(tNodeGN)
                tNodeGN.Checked = True
                ' A date node's tag returns every group number used on that date, whatever its
                ' group name.
                dRows = dtGNum.Select("dt='" & tNodeGN.Tag & "'")
                If dRows Is Nothing Then
                    Exit For
                ElseIf dRows.Length = 0 Then
                    Exit Sub
                End If

                For rowJ = 0 To dRows.Length - 1  '凭证号
                    GrNum = dRows(rowJ).Item("GroupNumber")
                    tNodeGnum = New TreeNode(GrNum)
                    tNodeGnum.Tag = GrNum
                    tNodeGN.Nodes.Add(tNodeGnum)
                    tNodeGnum.Checked = True
                    ' Different group names reusing one number on the same day give several rows
                    ' here, and each becomes its own leaf.
                    dRow = dts.Select("dt='" & tNodeGN.Tag & "' and " & _
                                                                        " GroupNumber='" & tNodeGnum.Tag & "'")
                    If dRow Is Nothing Then
                        Exit For
                    ElseIf dRow.Length = 0 Then
                        Exit Sub
                    End If
                    For rowK = 0 To dRow.Length - 1 '凭证字
                        GrNa = dRow(rowK).Item("GroupName")
                        mTNodeDate = New TreeNode(GrNa)
                        mTNodeDate.Tag = dRow(rowK).Item("VoucherID")
                        tNodeGnum.Nodes.Add(mTNodeDate)
                        mTNodeDate.Checked = True
                    Next
                Next
            Next
            TreeView.EndUpdate()
            IsChkNodes = True
        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
            CheckErrorInfo = False
            MsgShow(ex, "23002", "日期凭证号序节点错误。", "")
        End Try
    End Sub

    '按日期排序
    Private Sub LoadTreeDateGroupName()
        ' Builds date, then group name, then group number leaves, the default layout used after
        ' every load and matched by ShowLedgerState checking MI_DateName. Unlike the other
        ' builders, it also returns early when dtGNa or dts is Nothing.
        Dim tNodeGN, tNodeGN2 As TreeNode
        Dim dRows As DataRow()
        Dim dRow As DataRow()
        Dim VchNoName As String
        Dim rowI, rowJ, rowK As Integer
        Dim mTNodeDate As TreeNode

        Try
            TreeView.Nodes.Clear()
            Call CleartVch2()

            If dtDt Is Nothing Then
                Exit Sub
            ElseIf dtDt.Rows.Count = 0 Then
                Exit Sub
            ElseIf dtGNa Is Nothing Then
                Exit Sub
            ElseIf dts Is Nothing Then
                Exit Sub
            End If
            TreeView.BeginUpdate()
            For rowI = 0 To dtDt.Rows.Count - 1 '日期
                Dt = dtDt.Rows(rowI).Item("dt")
                tNodeGN = New TreeNode(Dt)
                tNodeGN.Tag = Dt
                TreeView.Nodes.Add(tNodeGN)
                tNodeGN.Checked = True
                dRows = dtGNa.Select("dt='" & tNodeGN.Tag & "'")
                If dRows Is Nothing Then
                    Exit For
                ElseIf dRows.Length = 0 Then
                    Exit Sub
                End If

                For rowJ = 0 To dRows.Length - 1  '凭证字
                    GrNa = dRows(rowJ).Item("GroupName")
                    tNodeGN2 = New TreeNode(GrNa)
                    tNodeGN2.Tag = GrNa
                    tNodeGN.Nodes.Add(tNodeGN2)
                    tNodeGN2.Checked = True
                    ' Leaves are filtered by both the group name and the parent date, so one group
                    ' name used on several days yields separate branches.
                    dRow = dts.Select("GroupName='" & tNodeGN2.Tag & "' and " & _
                                                                        " dt='" & tNodeGN.Tag & "'")
                    If dRow Is Nothing Then
                        Exit For
                    ElseIf dRow.Length = 0 Then
                        Exit Sub
                    End If
                    For rowK = 0 To dRow.Length - 1 '凭证号
                        GrNum = dRow(rowK).Item("GroupNumber")
                        mTNodeDate = New TreeNode(GrNum)
                        ' The leaf label is the group number, but the tag is the VoucherID that
                        ' TreeViewChecked collects.
                        mTNodeDate.Tag = dRow(rowK).Item("VoucherID")
                        tNodeGN2.Nodes.Add(mTNodeDate)
                        mTNodeDate.Checked = True
                    Next
                Next
            Next
            TreeView.EndUpdate()
            IsChkNodes = True
        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
            CheckErrorInfo = False
            MsgShow(ex, "23003", "日期凭证字序节点错误。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Maps a three-letter month abbreviation to its eMonth value; text that matches no case leaves
    ''' aPeriod unchanged.
    ''' </summary>
    Private Sub MonthNumber(ByVal Num As String)

        ' idsFilter means the filter dialog supplies the conditions instead of a month, so aPeriod
        ' is not touched.
        If Num = idsFilter Then Exit Sub
        Select Case Num
            Case "Jan"
                aPeriod = eMonth.Jan
            Case "Feb"
                aPeriod = eMonth.Feb
            Case "Mar"
                aPeriod = eMonth.Mar
            Case "Apr"
                aPeriod = eMonth.Apr
            Case "May"
                aPeriod = eMonth.May
            Case "Jun"
                aPeriod = eMonth.Jun
            Case "Jul"
                aPeriod = eMonth.Jul
            Case "Aug"
                aPeriod = eMonth.Aug
            Case "Sep"
                aPeriod = eMonth.Sep
            Case "Oct"
                aPeriod = eMonth.Oct
            Case "Nov"
                aPeriod = eMonth.Nov
            Case "Dec"
                aPeriod = eMonth.Dec
        End Select
    End Sub
    Private Sub VoucherFilter()
        ' No new load starts while a previous load's worker thread is still alive, because both
        ' would write the same tables.
        If thVchLdg IsNot Nothing AndAlso thVchLdg.IsAlive Then Exit Sub
        If VchFilterTemp.ShowDialog = Windows.Forms.DialogResult.OK Then
            Call LoadVoucherLedger(strMonth)
            ' Row 1 is the header, so row 2 selects the first entry; getOneVchRecords and
            ' GetOneVoucherEntry read the selected row.
            VchLdg.Sel.Row = 2
        End If
    End Sub
    '是否显示控件
    Private Sub CallChekedShowTree()
        ' Toggles the tree panel, and refills the ledger into the free space when the panel is
        ' shown. Example: Load sets the flag True and calls here, so the panel starts visible and
        ' the next click hides it.
        If CheckedShowTree Then
            Panel1.Visible = True
            VchLdg.Dock = DockStyle.Fill '重新设置序时薄的高度
            CheckedShowTree = False
        Else
            Panel1.Visible = False
            CheckedShowTree = True
        End If
    End Sub
    '工具箱菜单
    Private Sub NotePrint1_BottonClick(ByVal btn As UnPrint.ButtonValue) Handles NotePrint1.BottonClick
        Try

            ' Toolbar buttons mirror the main-menu commands in MenuItem_Click; Filter forces
            ' strMonth to idsFilter so the reload uses the dialog's conditions instead of a month.
            Select Case btn
                Case UnPrint.ButtonValue.Filter
                    strMonth = idsFilter
                    Call VoucherFilter()
                Case UnPrint.ButtonValue.ShowTree '显示／隐藏树
                    Call CallChekedShowTree()
                Case UnPrint.ButtonValue.Refresh '刷新
                    VchLdg.Face.ForceRefresh()
                Case UnPrint.ButtonValue.Exit '关闭
                    Me.Close()
            End Select
        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
            MsgShow(ex, "23004", "工具箱加载错误。", "")
        End Try
    End Sub

    Private Sub frmldgVoucher_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Before the form closes, the main form's VoucherPeriod_Prop is called with
        ' Period_Prop.m_Checked.
        Call gMainform.VoucherPeriod_Prop(Period_Prop.m_Checked)
    End Sub

    Private Sub frmldgVoucher_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Detaches the handler added in Load; without this, the shared main menu would keep
        ' calling into a closed form.
        RemoveHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
    End Sub

    Private Sub frmldgVoucher_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim msg As String
        Try
            CheckErrorInfo = True
            CheckedToolBar = False '检查是否已经加载工具栏 
            If CheckErrorInfo = False Then Exit Sub
            ' Setting the flag True and then toggling shows the tree panel when the form opens.
            CheckedShowTree = True
            Call CallChekedShowTree()

            With NotePrint1
                .ShowDirection = False
                .NoteType = eNoteType.Voucher
                .TreeBtnTip = "凭证树"
                .NoteName = "会计分录序时簿"
            End With

            ' The main menu is shared by child forms, so MenuItem_Click checks that this form is
            ' the active child.
            AddHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
            MsgShow(ex, "23005", "读取数据失败。", "")
            Exit Sub
        End Try

    End Sub
    Private Sub MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Only the active ledger window reacts to a shared menu click.
        If gMainform.ISActiveChild(Me) = False Then Exit Sub
        Dim mMnu As UMenuItem
        mMnu = CType(sender, UMenuItem)
        Try
            Select Case mMnu.Name
                Case "NotePrintSet"
                    NotePrint1.ButtonClick(NotePrint.MenuValue.PrintSet)  '套打设置
                Case "Design"
                    NotePrint1.ButtonClick(NotePrint.MenuValue.Design) '套打设计
                Case "NotePrintSetup"
                    NotePrint1.ButtonClick(NotePrint.MenuValue.Print) ' 打印
                Case "NotePrintView"
                    NotePrint1.ButtonClick(NotePrint.MenuValue.PrintView) '预览
                Case "Filter"
                    strMonth = idsFilter
                    Call VoucherFilter() '过滤

                Case "ShowTree"
                    Call CallChekedShowTree() '显示／隐藏树
                Case "Refresh"
                    VchLdg.Face.ForceRefresh() '刷新
                Case "LedgerFont" ' '序时簿默认字型
                    ' The font is left alone while the ledger has no entry rows.
                    If VchCount = 0 Then Exit Sub
                    VchLdg.Font = SetLedgerFont("VchLdg")
                Case "ResetColWidth"
                    Call InitLdgColWidth()
                Case "ToolBars" ' '工具条
                    ShowToolBars(NotePrint1)
                Case "ExportExcel"
                    ' Exports tVch, the full query result, whatever the tree checks are.
                    SaveToExcel(tVch, FTypes.Vch, Nothing, 0, "", "")
            End Select
        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
            MsgShow(ex, "23006", "菜单处理出错。", "")
        End Try

    End Sub
    ''' <summary>
    ''' Recursively sets every descendant to the given state; the Checked changes made here raise
    ''' AfterCheck with Action Unknown, which TreeView_AfterCheck ignores, so the handler is not
    ''' re-entered.
    ''' </summary>
    Private Sub CheckAllChildNodes(ByVal treeNode As TreeNode, ByVal nodeChecked As Boolean)
        Dim node As TreeNode
        Try
            For Each node In treeNode.Nodes
                node.Checked = nodeChecked
                If node.Nodes.Count > 0 Then
                    ' 如果当前节点有子节点，则递归调用此函数            
                    Call CheckAllChildNodes(node, nodeChecked)
                End If
            Next

        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Walks upward from a node: a parent stays checked while any child is checked and is unchecked
    ''' only when all its children are. Example: unchecking one of three checked leaves leaves mixed
    ''' siblings, so the parent stays checked; unchecking the last checked leaf unchecks the parent,
    ''' and the grandparent is then tested the same way.
    ''' </summary>
    Private Sub CheckAllFatherNodes(ByVal treeNode As TreeNode, ByVal nodeChecked As Boolean)
        Dim flag As Boolean, node As TreeNode
        Try
            flag = True
            If Not treeNode.Parent Is Nothing Then
                For Each node In treeNode.Parent.Nodes
                    If node.Checked <> nodeChecked Then
                        flag = False
                        Exit For
                    End If
                Next
                If flag = False Then
                    treeNode.Parent.Checked = True
                Else
                    treeNode.Parent.Checked = nodeChecked
                End If
                ' Recurses with the parent's new state, so the rule is applied at each level until
                ' Parent is Nothing at a root.
                CheckAllFatherNodes(treeNode.Parent, treeNode.Parent.Checked)
            End If
            node = Nothing
        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
        End Try
    End Sub


#Region "加载序时薄"

    '加载序时薄
    Public Sub LoadVoucherLedger(ByRef mstrMonth As String)

        ' Order matters: aPeriod must be set before the worker builds its WHERE clause,
        ' TheadRefreshLedger blocks until the tables exist, and only then can the tree and column
        ' formats be built from them.
        Call MonthNumber(mstrMonth)
        strMonth = mstrMonth
        VchCount = 0
        VchID = 0
        NotePrint1.MSG1 = ""

        ' Header only until ShowLedgerState sets the real row count.
        VchLdg.Face.Rows = 1
        Call InitLdgColWidth()
        ' Blocks here while the worker thread runs.
        Call TheadRefreshLedger()
        ' Uses the default date and group-name layout, matching the menu check that
        ' ShowLedgerState sets.
        Call LoadTreeDateGroupName()
        Call SetLdgFormat()
        ' The saved ledger font is applied only when there are rows.
        If VchCount > 0 Then VchLdg.Font = getLedgerFont("VchLdg")
    End Sub
    ''' <summary>
    ''' Wraps a column list in a DISTINCT query over Voucher left-joined to VoucherEntry, and
    ''' callers append their own condition; because of the left join, a voucher without entries
    ''' still yields a row.
    ''' </summary>
    Private Function SQLStrings(ByVal mFilts As String) As String
        SQLStrings = "SELECT distinct " & mFilts & _
        "  FROM Voucher Left JOIN VoucherEntry ON Voucher.VoucherID=VoucherEntry.VoucherID"
    End Function

    ''' <summary>
    ''' Runs RefreshLedger on a worker thread while this thread waits in a polling loop. The
    ''' DoEvents call is required: the worker ends with Me.Invoke, which waits for this thread to
    ''' process the call, so without pumping messages the worker would never reach Stopped.
    ''' </summary>
    Private Sub TheadRefreshLedger()
        Try
            ' Inputs are disabled so no click starts another load or a print while the tables are
            ' being replaced.
            NotePrint1.Enabled = False
            VchLdg.Enabled = False
            Cursor = Cursors.WaitCursor
            ' The worker sets VchLdg.Face.Rows, NotePrint1.MSG1 and the menu check marks
            ' through Invoke on this thread.
            CheckForIllegalCrossThreadCalls = False
            thVchLdg = New System.Threading.Thread(AddressOf RefreshLedger)
            thVchLdg.Start()
            ' Polls every 50 ms until the thread has finished.
            Do While thVchLdg.ThreadState <> System.Threading.ThreadState.Stopped
                SetMsgString("正在查询,请稍候...")
                Application.DoEvents()
                Threading.Thread.Sleep(50) '50 millisecond
            Loop
            Cursor = Cursors.Default
            SetMsgString("")
            NotePrint1.Enabled = True
            VchLdg.Enabled = True
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Queries every ledger table on the worker thread. A non-empty strSqlWhere supplies the filter
    ''' condition, including its own WHERE keyword, since it is appended directly after table names;
    ''' otherwise either every period (strMonth = idsFilter) or Voucher.Period = aPeriod is used.
    ''' </summary>
    Private Sub RefreshLedger()
        Dim mFilts As String, mFilts2 As String
        Dim mFilts3 As String
        Dim strMFilts4 As String, strMFilts5 As String, strMFilts6 As String, sOrderBy2 As String
        Dim sOrderBy As String, sWhere As String, sOrderBy3 As String
        Dim mFilt As String
        Dim mStrDate As String, mStrGroupName As String, mStrGroupNum As String
        Dim mUnionAll As String
        Dim strSeleSqlGroupN As String, strSeleSqlDateN As String
        Dim StrSeleSqlGrouN As String, strSelectSql As String
        Dim strSeleSqlGroNum As String
        Dim strFilts As String


        strFilts = strSqlWhere
        ' In SQL, DESC binds only to the last column, so date, name and number ascend; NotePrint1
        ' record numbers index rsVouch in this order.
        sOrderBy2 = " Order By Voucher.dtdate,Voucher.groupname,Voucher.groupnumber,Voucher.Period desc"


        ' The entry order within each voucher depends on g_SoftTag; in each variant only the last
        ' key is descending.
        Select Case g_SoftTag
            Case 13
                sOrderBy = " Order By Voucher.dtdate,Voucher.groupname,Voucher.groupnumber,VoucherEntry.EntryID desc"

                '按贷方金额、借方金额排序
            Case 25, 26
                ' With tags 25 and 26, entries are ordered by credit amount, then debit amount,
                ' before EntryID.
                sOrderBy = " Order By Voucher.dtdate,Voucher.groupname,Voucher.groupnumber,VoucherEntry.CreditTotal,VoucherEntry.DebitTotal,VoucherEntry.EntryID desc"
            Case Else
                sOrderBy = " Order By Voucher.dtdate,Voucher.groupname,Voucher.groupnumber,VoucherEntry.EntryID,Voucher.Period desc"
        End Select

        ' Only header columns are selected with DISTINCT, so each voucher gives one row; the row
        ' count becomes VchID.
        mFilts3 = "SELECT distinct Voucher.period,Voucher.dtdate,Voucher.groupname,Voucher.groupnumber,Voucher.Preparer,Voucher.Checker,Voucher.Poster,Voucher.Cashier" & _
                   "  FROM Voucher Left JOIN VoucherEntry ON Voucher.VoucherID=VoucherEntry.VoucherID"
        ' Every key table formats the date with the same expression, so the dt texts in dts, dtDt,
        ' dtGNa and dtGNum match exactly in the tree Selects.
        strMFilts4 = SQLStrings("Format(Voucher.dtDate,'YYYY-mm-dd')as dt,Voucher.groupname,Voucher.groupnumber,Voucher.VoucherID")
        strMFilts5 = SQLStrings("Format(Voucher.dtDate,'YYYY-mm-dd')as dt")
        strMFilts6 = SQLStrings("Format(Voucher.dtDate,'YYYY-mm-dd')as dt,Voucher.groupname")
        strSeleSqlDateN = SQLStrings("Format(Voucher.dtDate,'YYYY-mm-dd')as dt,Voucher.groupnumber")
        '	1.按日期和凭证字号排序
        StrSeleSqlGrouN = SQLStrings("Voucher.groupname")
        strSeleSqlGroNum = SQLStrings("Voucher.groupname,Voucher.groupnumber")

        Try
            If strFilts = "" Then
                If strMonth = idsFilter Then
                    tVch = SelectRecord(strSqlVch & sOrderBy).Tables(0)
                    rsVouch = SelectRecord(mFilts3 & sOrderBy2)
                    dts = SelectRecord(strMFilts4).Tables(0)
                    dtDt = SelectRecord(strMFilts5).Tables(0)
                    dtGNa = SelectRecord(strMFilts6).Tables(0)
                    dtGNum = SelectRecord(strSeleSqlDateN).Tables(0)
                    dtGrNa = SelectRecord(StrSeleSqlGrouN).Tables(0)
                    dtGrNaNum = SelectRecord(strSeleSqlGroNum).Tables(0)
                Else
                    ' aPeriod is an enum, so it is concatenated as its underlying integer value.
                    sWhere = " where " & " Voucher.Period=" & aPeriod & ""
                    tVch = SelectRecord(strSqlVch & sWhere & sOrderBy).Tables(0)
                    rsVouch = SelectRecord(mFilts3 & sWhere & sOrderBy2)
                    dts = SelectRecord(strMFilts4 & sWhere).Tables(0)
                    dtDt = SelectRecord(strMFilts5 & sWhere).Tables(0)
                    dtGNa = SelectRecord(strMFilts6 & sWhere).Tables(0)
                    dtGNum = SelectRecord(strSeleSqlDateN & sWhere).Tables(0)
                    dtGrNa = SelectRecord(StrSeleSqlGrouN & sWhere).Tables(0)
                    dtGrNaNum = SelectRecord(strSeleSqlGroNum & sWhere).Tables(0)
                End If
            Else

                ' The entry query restricts by VoucherID through a subquery on v_Voucher with the
                ' filter text, while the key tables apply strFilts directly to the joined tables.
                tVch = SelectRecord(strSqlVch & " where VoucherID in (select voucherID from v_Voucher" & strFilts & ")" & sOrderBy).Tables(0)
                rsVouch = SelectRecord(mFilts3 & strFilts & sOrderBy2)
                dts = SelectRecord(strMFilts4 & strFilts).Tables(0)
                dtDt = SelectRecord(strMFilts5 & strFilts).Tables(0)
                dtGNa = SelectRecord(strMFilts6 & strFilts).Tables(0)
                dtGNum = SelectRecord(strSeleSqlDateN & strFilts).Tables(0)
                dtGrNa = SelectRecord(StrSeleSqlGrouN & strFilts).Tables(0)
                dtGrNaNum = SelectRecord(strSeleSqlGroNum & strFilts).Tables(0)
            End If
            '默认按日期排序

            Me.Invoke(New MethodInvoker(AddressOf ShowLedgerState))
        Catch ex As Exception
            ' On failure every table is set to Nothing and the counts to zero, so the tree
            ' builders and print callbacks treat the ledger as empty; the error is reported on the
            ' UI thread.
            Call WriteErrorLogs(ex.ToString)
            CheckErrorInfo = False
            tVch = Nothing
            rsVouch = Nothing
            dts = Nothing
            dtDt = Nothing
            dtGNa = Nothing
            dtGNum = Nothing
            dtGrNa = Nothing
            dtGrNaNum = Nothing
            VchCount = 0
            VchID = 0
            Me.Invoke(New Action(Of Exception)(AddressOf ShowLedgerError), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread through Invoke; it sets the default layout check, sizes the ledger and
    ''' shows the voucher count. Example: three vouchers with 2, 3 and 1 entries give VchCount 6, 7
    ''' ledger rows and MSG1 "凭证张数：3".
    ''' </summary>
    Private Sub ShowLedgerState()
        MI_DateNum.Checked = False
        MI_DateName.Checked = True
        MI_NameNum.Checked = False

        VchCount = 0
        VchID = 0
        NotePrint1.MSG1 = ""

        VchLdg.Face.Rows = 1

        If Not tVch Is Nothing Then
            VchCount = tVch.Rows.Count
            ' With no entries, the count text stays empty.
            If VchCount = 0 Then Exit Sub
            VchLdg.Face.Rows = VchCount + 1
        End If
        If Not rsVouch Is Nothing Then
            VchID = rsVouch.Tables(0).Rows.Count
        End If
        NotePrint1.MSG1 = "凭证张数：" & VchID
    End Sub

    Private Sub ShowLedgerError(ByVal ex As Exception)
        VchLdg.Face.Rows = 1
        MsgShow(ex, "23005", "读取数据失败。", "")
    End Sub
    ''' <summary>
    ''' Copies tVch row j into the shared g_DataV record for LoadVchLdgFillRow; numeric columns are
    ''' read with VIsDBNulls flag 1, and text and date columns with 0. Account name, detail, unit,
    ''' transfer and serial fields are not set here; only the print path fills them.
    ''' </summary>
    Private Sub GetDataRecordValue(ByRef j As Integer)
        If Not tVch Is Nothing Then
            If tVch.Rows.Count = 0 Then Exit Sub
            With tVch.Rows(j)
                g_DataV.mPeriod = VIsDBNulls(.Item("period"), 1)
                g_DataV.mdtDate = VIsDBNulls(.Item("dtdate"), 0)
                g_DataV.mGroupName = VIsDBNulls(.Item("groupname"), 0)
                g_DataV.mGroupNum = VIsDBNulls(.Item("groupnumber"), 0)
                g_DataV.mExp = VIsDBNulls(.Item("Explanation"), 0)
                g_DataV.mAcctID = VIsDBNulls(.Item("AccountID"), 0)
                g_DataV.mFullName = GetAccountFullName(g_DataV.mAcctID)
                g_DataV.mCyID = VIsDBNulls(.Item("CurrencyID"), 0)
                g_DataV.mAmountFor = VIsDBNulls(.Item("AmountFor"), 1)
                g_DataV.mDebit = VIsDBNulls(.Item("DebitTotal"), 1)
                g_DataV.mCredit = VIsDBNulls(.Item("CreditTotal"), 1)
                g_DataV.mQuantity = VIsDBNulls(.Item("Quantity"), 1)
                g_DataV.mUnitPrice = VIsDBNulls(.Item("UnitPrice"), 1)
                g_DataV.mExchangeRate = VIsDBNulls(.Item("ExchangeRate"), 1)
                g_DataV.mPreparer = VIsDBNulls(.Item("Preparer"), 0)
                g_DataV.mChecker = VIsDBNulls(.Item("Checker"), 0)
                g_DataV.mPoster = VIsDBNulls(.Item("Poster"), 0)
                g_DataV.mCashier = VIsDBNulls(.Item("Cashier"), 0)
                g_DataV.mSettleType = VIsDBNulls(.Item("SettleType"), 0)
                g_DataV.mSettleNo = VIsDBNulls(.Item("SettleNo"), 0)
                g_DataV.mAttachments = VIsDBNulls(.Item("Attachments"), 1)
            End With
        End If

    End Sub
    ''' <summary>
    ''' Builds one ledger row as text for FillRow. Ledger row lRow maps to tVch index lRow - 2
    ''' because row 1 is the header; the field order must match the header captions in
    ''' vchldg_Fillrow and the 19 columns of InitLdgColWidth.
    ''' </summary>
    Private Sub LoadVchLdgFillRow(ByRef lRow As Integer, ByRef strRowData As String)
        Dim j As Integer, lDateG As String = String.Empty
        Dim lDate As String
        Dim strName As String

        If lRow > VchCount + 1 Then Exit Sub
        j = lRow - 2

        Call GetDataRecordValue(j)
        strRowData = g_DataV.mPeriod & Z_  '期间
        ' The previous entry's date and voucher-number text is built in the same shape as the
        ' current one; for the first entry (j = 0) it stays empty, so the first row always shows
        ' them.
        If j > 0 AndAlso Not tVch Is Nothing Then
            With tVch.Rows(j - 1)
                lDateG = Format(VIsDBNulls(.Item("dtdate"), 0), "yyyy-MM-dd") & Z_
                strName = Trim(.Item("groupname"))
                If Not IsEmptyStr(strName) Then lDateG = lDateG & Trim(.Item("groupname")) & "-"
                lDateG = lDateG & VIsDBNulls(.Item("groupnumber"), 0) & Z_
            End With
        End If
        lDate = FormatFDate() & Z_
        strName = Trim(g_DataV.mGroupName)
        If Not IsEmptyStr(strName) Then lDate = lDate & Trim(g_DataV.mGroupName) & "-"

        lDate = lDate & g_DataV.mGroupNum & Z_


        ' Date and number appear only on a voucher's first entry. Example: two entries of 记-5 on
        ' the same day give equal keys, so the second row gets two empty cells. The comparison
        ' depends on FormatFDate() returning the same yyyy-MM-dd text used above.
        If lDateG = lDate Then
            strRowData = strRowData & Z_ & Z_
        Else
            strRowData = strRowData & lDate
        End If

        strRowData = strRowData & g_DataV.mExp & Z_
        strRowData = strRowData & g_DataV.mAcctID & Z_
        strRowData = strRowData & g_DataV.mFullName & Z_
        strRowData = strRowData & GetCyIDFromList("", g_DataV.mCyID) & Z_
        ' The exchange rate is left blank for a currency that CheckCurrencyIsBWB accepts, and for
        ' a zero rate.
        If CheckCurrencyIsBWB(g_DataV.mCyID) Or g_DataV.mExchangeRate = 0.0# Then
            strRowData = strRowData & idsEmpty & Z_
        Else
            strRowData = strRowData & g_DataV.mExchangeRate & Z_
        End If

        ' Zero amounts, quantities and prices are written as idsEmpty instead of 0.
        If g_DataV.mAmountFor = 0.0# Then
            strRowData = strRowData & idsEmpty & Z_
        Else
            strRowData = strRowData & g_DataV.mAmountFor & Z_
        End If

        If g_DataV.mDebit = 0.0# Then
            strRowData = strRowData & idsEmpty & Z_
        Else
            strRowData = strRowData & g_DataV.mDebit & Z_
        End If

        If g_DataV.mCredit = 0.0# Then
            strRowData = strRowData & idsEmpty & Z_
        Else
            strRowData = strRowData & g_DataV.mCredit & Z_
        End If

        strRowData = strRowData & g_DataV.mPreparer & Z_
        strRowData = strRowData & g_DataV.mChecker & Z_
        strRowData = strRowData & g_DataV.mPoster & Z_
        strRowData = strRowData & g_DataV.mSettleType & Z_
        strRowData = strRowData & g_DataV.mSettleNo & Z_
        If g_DataV.mQuantity = 0.0# Then
            strRowData = strRowData & idsEmpty & Z_
        Else
            strRowData = strRowData & g_DataV.mQuantity & Z_
        End If

        If g_DataV.mUnitPrice = 0.0# Then
            strRowData = strRowData & idsEmpty & Z_
        Else
            strRowData = strRowData & g_DataV.mUnitPrice & Z_
        End If

        If g_DataV.mAttachments = 0 Then
            strRowData = strRowData & idsEmpty & Z_
        Else
            strRowData = strRowData & g_DataV.mAttachments & Z_
        End If

    End Sub
#End Region
    '双击凭证
    Private Sub VchLdg_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles VchLdg.DblClick
        ' Ignored when no vouchers are loaded. The flag is true only during the ButtonClick call,
        ' so the preview's data callbacks must run within that call to use the single-voucher
        ' path.
        If VchID = 0 Then Exit Sub
        ChkDblLedgerPrintView = True
        NotePrint1.ButtonClick(NotePrint.MenuValue.PrintView)
        ChkDblLedgerPrintView = False
    End Sub
    Private Sub vchldg_Fillrow(ByVal sender As System.Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FillRowEvent) Handles VchLdg.FillRow
        Try

            ' Row 1 is the header; its 19 captions set the column order that LoadVchLdgFillRow
            ' must follow.
            If e.lRow = 1 Then
                e.strRowData = "期间|日期|凭证字号|摘要|科目代码|科目名称|币别|汇率|原币金额|借方金额|贷方金额|制单人|审核人|过账人|结算方式|结算号|数量|单价|附件数|"
            Else
                ' Every data row takes its background from SepLdgRowColor for its row number.
                e.clrBack = SepLdgRowColor(e.lRow) '分界颜色
                Call LoadVchLdgFillRow(e.lRow, e.strRowData)
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "23009", "读取序时簿数据失败。", "")
        End Try
    End Sub

#Region "序时薄格式"
    '设置格式
    Private Sub SetLdgFormat()
        ' Applies alignment and number formats by 1-based column index matching the header: 8 is
        ' the rate, 9 to 11 the amounts, 17 the quantity and 18 the unit price. The formats are
        ' later applied by vchldg_FormatValue, and InitLdgColWidth must already have set 19
        ' columns.
        Try
            With VchLdg
                .Face.PrefixHeight = 0 '统一设为0
                .Face.Switch(LEDGER50Lib.E_LDG_LdgFlag.LDG_SHOWPREFIX) = True
                .Face.Switch(LEDGER50Lib.E_LDG_LdgFlag.LDG_HILITE) = False
                .Face.Switch(LEDGER50Lib.E_LDG_LdgFlag.LDG_SHOWCURRENTCELL) = True
                .Col(1).Align = LEDGER50Lib.E_LDG_Align.LDG_CENTER
                .Col(2).Align = LEDGER50Lib.E_LDG_Align.LDG_CENTER
                .Col(3).Align = LEDGER50Lib.E_LDG_Align.LDG_CENTER

                .Col(8).Format = idsExchrateFmt '汇率格式
                .Col(8).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT

                .Col(9).Format = idsCurFmt '原币金额
                .Col(9).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT

                .Col(10).Format = idsCurFmt '借方金额
                .Col(10).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT

                .Col(11).Format = idsCurFmt '贷方金额
                .Col(11).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT

                .Col(17).Format = idsIntCurFmt '数量
                .Col(17).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT

                .Col(18).Format = idsCurFmt
                .Col(18).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT

                .Face.ForceRefresh()

            End With
        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
            CheckErrorInfo = False
            MsgShow(ex, "23010", "设置格式出错。", "")
        End Try
    End Sub
    '预设列宽
    Private Sub InitLdgColWidth()
        ' Widths scale with the current font size; for example, at size 9 the summary column is 20
        ' × 9 = 180. Cols = 19 must match the header captions, and the first three columns are
        ' marked fixed.
        Dim mSize As Single
        Try
            mSize = VchLdg.Font.Size '字号
            With VchLdg
                .Face.Cols = 19 '总的列数
                .Face.FixedCols = 3

                .Col(1).Width = 4 * mSize '期间
                .Col(2).Width = 8 * mSize '日期
                .Col(3).Width = 8 * mSize '凭证字号
                .Col(4).Width = 20 * mSize '摘要

                .Col(5).Width = 10 * mSize '科目代码
                .Col(6).Width = 20 * mSize '科目名称

                .Col(7).Width = 6 * mSize '币别
                .Col(8).Width = 6 * mSize '汇率
                .Col(9).Width = 12 * mSize  '原币金额
                .Col(10).Width = 12 * mSize  '借方金额
                .Col(11).Width = 12 * mSize '贷方金额
                .Col(12).Width = 9 * mSize '制单人
                .Col(13).Width = 9 * mSize '审核人
                .Col(14).Width = 9 * mSize '过账人
                .Col(15).Width = 9 * mSize '结算方式
                .Col(16).Width = 9 * mSize '结算号
                .Col(17).Width = 10 * mSize '数量
                .Col(18).Width = 10 * mSize '单价
                .Col(19).Width = 8 * mSize '附件数
            End With
        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
            CheckErrorInfo = False
            MsgShow(ex, "23011", "预设列宽出错。", "")
        End Try

    End Sub
#End Region

#Region "各菜单"

    Private Sub vchldg_FormatValue(ByVal sender As Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FormatValueEvent) Handles VchLdg.FormatValue
        ' The format string a column received in SetLdgFormat is applied with the VB Format
        ' function.
        e.strResult = Format(e.varValue, e.strFormat) '格式化值
    End Sub
    '按日期、凭证号排序
    Private Sub MI_DateNum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI_DateNum.Click
        ' A rebuilt tree rechecks every node and clears tVch2, so switching layouts discards any
        ' partial selection.
        Call LoadTreeDateGroupNumber()
        MI_DateNum.Checked = True
        MI_DateName.Checked = False
        MI_NameNum.Checked = False
    End Sub
    Private Sub MI_DateName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI_DateName.Click
        Call LoadTreeDateGroupName()
        MI_DateNum.Checked = False
        MI_DateName.Checked = True
        MI_NameNum.Checked = False
    End Sub
    Private Sub MI_NameNum_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI_NameNum.Click
        Call LoadTreeGroupNameNumber()
        MI_DateNum.Checked = False
        MI_DateName.Checked = False
        MI_NameNum.Checked = True
    End Sub

    Private Sub MI_TreeExpa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI_TreeExpa.Click
        TreeView.ExpandAll() '展开
    End Sub

    Private Sub MI_TreeColl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI_TreeColl.Click
        TreeView.CollapseAll() '折叠
    End Sub

    Private Sub frmldgVoucher_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        ' Each activation switches the main form's menus to the voucher state.
        gMainform.ChangeMenuState(MenuState.Voucher)
    End Sub
#End Region


#Region "取打印的数据"

    ''' <summary>
    ''' NotePrint1 calls this once per field; nRecordNo picks the voucher and nEntryNo the entry
    ''' within it, both 1-based and shifted to 0-based here. The data source follows the same rule
    ''' as QueryRecordCounts so the two agree: the double-clicked voucher first, then tVch2, then
    ''' tVch when every leaf is checked.
    ''' </summary>
    Private Sub NotePrint1_QueryData(ByVal szKey As String, ByVal nRecordNo As Long, ByVal nEntryNo As Long, ByRef szText As String, ByVal nRcdNo As Integer) Handles NotePrint1.QueryData
        Dim arrA() As String, SQLTmp As String, strTemp As String, strSubAcct As String
        Dim arr() As String, arr2() As String, strItem As String, strItemNumber As String, strItemSimple As String
        Dim arr3() As String
        Try
            If ChkDblLedgerPrintView Then
                GetOneVoucherEntry(nEntryNo - 1)
            Else
                If Not tVch2 Is Nothing Then
                    GetVoucherEntry(tVch2, nEntryNo - 1, nRecordNo - 1)
                ElseIf IsChkNodes Then
                    If Not tVch Is Nothing Then GetVoucherEntry(tVch, nEntryNo - 1, nRecordNo - 1)
                End If
            End If
            Select Case szKey
                Case "VchDate"
                    szText = FormatFDate()
                Case "VchDate1"  '日期汉字样式
                    szText = Format(g_DataV.mdtDate, "yyyy年MM月dd日")
                Case "VchGroup"
                    szText = g_DataV.mGroupName
                Case "VchNumber"
                    szText = g_DataV.mGroupNum
                Case "VchNo"
                    szText = GetGroupNameNumber()
                Case "VchYear"
                    szText = g_DataV.mdtDate.Year
                Case "VchMonth"
                    szText = g_DataV.mdtDate.Month
                Case "VchDay"
                    szText = g_DataV.mdtDate.Day
                Case "TotalDebit"
                    ' A zero total leaves szText unchanged.
                    If mSumDeBal <> 0.0# Then szText = mSumDeBal '凭证分录合计
                Case "TotalCredit"
                    If mSumCrBal <> 0.0# Then szText = mSumCrBal
                Case "Total"
                    ' Prefers the debit sum: debits and credits of 500 each give 500, and a zero
                    ' debit sum falls back to the credit sum.
                    szText = IIf(Not mSumDeBal = 0.0#, mSumDeBal, mSumCrBal)
                Case "TotalForCy"
                    szText = 0  '外币合计
                    ' Foreign totals stay 0 when CheckCurrencyIsBWB accepts the entry's currency.
                    If CheckCurrencyIsBWB(g_DataV.mCyID) = False Then
                        szText = IIf(Not mSumDeBal = 0.0#, mSumDeBal, mSumCrBal)
                    End If
                Case "VchForCyNum"
                    szText = 0  '外币
                    If CheckCurrencyIsBWB(g_DataV.mCyID) = False Then
                        szText = g_DataV.mAmountFor
                    End If
                Case "Attachment"
                    szText = g_DataV.mAttachments
                Case "AttachmentBig"
                    szText = GetChineseNumber(g_DataV.mAttachments, cnNumberType.cnNumberNormal, -1, "", "")
                Case "Approver"
                    szText = g_DataV.mChecker
                Case "Poster"
                    szText = g_DataV.mPoster
                Case "Cashier"
                    szText = g_DataV.mCashier
                Case "Preparer"
                    szText = g_DataV.mPreparer
                Case "Checker"
                    szText = g_DataV.mChecker
                Case "Settle"
                    szText = g_DataV.mSettleType & " " & g_DataV.mSettleNo
                Case "Exp"
                    szText = g_DataV.mExp
                Case "SubAcctName" '科目名称
                    szText = g_DataV.mAcctName
                Case "SubAcctNumber" '科目编码
                    szText = ""
                    ' Only accounts above level 1 show a code here.
                    If getAcctLevenl(g_DataV.mAcctID) > 1 Then
                        szText = g_DataV.mAcctID
                    End If

                    '----------------------------- 
                Case "VchAcctFL"
                    ' Keeps the first and last segments of the "_"-separated full name, so "A_B_C"
                    ' becomes "A_C"; a name without "_" is used unchanged.
                    arrA = g_DataV.mFullName.Split("_")
                    szText = g_DataV.mFullName
                    If arrA.Length > 1 Then szText = arrA(0).ToString & "_" & arrA(arrA.Length - 1).ToString
                Case "GenAcct"
                    szText = StrmAcctFullName()
                    ' For accounts above level 1, the first segment of the full name is looked up
                    ' through getAcctIDName and printed together with that segment; other accounts
                    ' use StrmAcctFullName().
                    If getAcctLevenl(g_DataV.mAcctID) > 1 Then
                        arr = g_DataV.mFullName.Split("_")
                        szText = getAcctIDName("", arr(0).ToString) & " " & arr(0).ToString
                    End If
                Case "GenAcctName"
                    szText = g_DataV.mFullName
                    If getAcctLevenl(g_DataV.mAcctID) > 1 Then
                        arr2 = g_DataV.mFullName.Split("_")
                        szText = arr2(0).ToString
                    End If
                Case "GenAcctNumber"
                    szText = g_DataV.mAcctID
                    If getAcctLevenl(g_DataV.mAcctID) > 1 Then
                        arr3 = g_DataV.mFullName.Split("_")
                        szText = getAcctIDName("", arr3(0).ToString)
                    End If

                Case "DC"
                    szText = GetAccountDC(g_DataV.mAcctID)

                Case "VchAcctNum" '科目编码
                    szText = g_DataV.mAcctID
                Case "VchAcctName" '科目名称
                    szText = g_DataV.mFullName
                Case "SubAcct"
                    szText = g_DataV.mAcctID & " " & g_DataV.mAcctName '科目和明细
                Case "SubAcctItem"
                    szText = ""
                    szText = g_DataV.mAcctID & " " & g_DataV.mAcctName & GetVchAcctItem(g_DataV.mDetailID, 1)
                Case "SubAcctItemSimple"
                    szText = g_DataV.mAcctName & GetVchAcctItem(g_DataV.mDetailID, 0)
                Case "VchAcct"
                    szText = StrmAcctFullName()
                Case "VchAcctExt", "VchAcctItem" '科目带明细
                    szText = StrmAcctFullName() & _
                                                GetVchAcctItem(g_DataV.mDetailID, 1)
                Case "VchAcctExtSimple", "VchAcctItemSimple" '科目带明细
                    szText = StrmAcctFullName() & _
                                                GetVchAcctItem(g_DataV.mDetailID, 0)
                Case "VchCyCode"
                    szText = g_DataV.mCyID
                Case "VchCy"
                    If CheckCurrencyIsBWB(g_DataV.mCyID) = False Then
                        szText = GetCyIDFromList("", g_DataV.mCyID)
                    End If
                Case "VchItem"
                    szText = ""
                    strItem = GetVchAcctItem(g_DataV.mDetailID, 1)

                    If Not strItem = "" Then
                        ' Overwrites the first character of the item text with a space and trims,
                        ' dropping the single character GetVchAcctItem puts in front.
                        Mid(strItem, 1, 1) = " "
                        szText = Trim(strItem)
                    End If
                Case "VchItemNumberOnly"
                    szText = ""
                    strItemNumber = GetVchAcctItem(g_DataV.mDetailID, 2)
                    If Not strItemNumber = "" Then
                        Mid(strItemNumber, 1, 1) = " "
                        szText = Trim(strItemNumber)
                    End If
                    '无类别的项目
                Case "VchItemSimple"
                    szText = ""
                    strItemSimple = GetVchAcctItem(g_DataV.mDetailID, 0)
                    If Not strItemSimple = "" Then
                        Mid(strItemSimple, 1, 1) = " "
                        szText = Trim(strItemSimple)
                    End If

                Case "VchSerial"
                    szText = g_DataV.mSerialNum
                Case "VchRate"
                    If Not CheckCurrencyIsBWB(g_DataV.mCyID) Then szText = g_DataV.mExchangeRate
                Case "MeasureUnit"
                    szText = g_DataV.mUnit
                Case "Quantity"
                    szText = g_DataV.mQuantity
                Case "UnitPrice"
                    szText = g_DataV.mUnitPrice
                Case "Debit"
                    szText = g_DataV.mDebit
                Case "Credit"
                    szText = g_DataV.mCredit
                Case "TransNo"
                    szText = g_DataV.mTransNo
            End Select
        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
            MsgShow(ex, "23012", "套打请求数据出错。", "")
        End Try
    End Sub
    ''' <summary>
    ''' Reports the date range of the print source: the first and last dtdate of tVch2 or, when
    ''' every leaf is checked, of tVch. Both tables are ordered by date first, so these are the
    ''' earliest and latest dates. On Error Resume Next leaves the dates unchanged if a row is
    ''' missing.
    ''' </summary>
    Private Sub NotePrint1_QueryDate(ByRef BeginDate As Date, ByRef EndDate As Date) Handles NotePrint1.QueryDate
        On Error Resume Next
        If Not tVch2 Is Nothing Then
            BeginDate = tVch2.Rows(0).Item("dtdate")
            EndDate = tVch2.Rows(Vch2Count - 1).Item("dtdate")
        Else
            If IsChkNodes Then
                If VchCount = 0 Then Exit Sub
                If Not tVch Is Nothing Then
                    BeginDate = tVch.Rows(0).Item("dtdate")
                    EndDate = tVch.Rows(VchCount - 1).Item("dtdate")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns a one-element array holding the entry count of the voucher under the selected ledger
    ''' row, found by matching its date, group name and number in tVch. Example: selecting any row
    ''' of a voucher with 4 entries returns {4}.
    ''' </summary>
    Private Function getOneVchRecords() As Long() '取一张凭证的条数
        Dim Counts() As Long
        Dim DateN As String, GroupNam As String, GroupNum As String
        Dim str As String
        Dim dRows As DataRow()
        Dim m As Integer
        Try

            ReDim Counts(0)
            Counts(0) = 0

            If tVch Is Nothing Then
                getOneVchRecords = Counts
                Exit Function
            ElseIf VchID = 0 Then
                getOneVchRecords = Counts
                Exit Function
            End If
            m = VchLdg.Sel.Row - 2
            str = "dtdate='" & VIsDBNulls(tVch.Rows(m).Item("dtdate"), 0) & "'" & _
                            "  and GroupName='" & VIsDBNulls(tVch.Rows(m).Item("groupname"), 0) & "'" & _
                            " and  groupnumber='" & VIsDBNulls(tVch.Rows(m).Item("groupnumber"), 0) & "'"
            dRows = tVch.Select(str)
            If Not dRows.Length = 0 Then
                Counts(0) = dRows.Length
            End If
            getOneVchRecords = Counts
        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
            MsgShow(ex, "23013", "套打请求数据出错。", "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Tells NotePrint1 how many entries each voucher has; rCounts(i) belongs to rsVouch row i, the
    ''' same index QueryData passes to GetVoucherEntry as nRecordNo - 1.
    ''' </summary>
    Private Sub NotePrint1_QueryRecordCounts(ByRef rCounts() As Long, ByVal PerEntrys As Integer) Handles NotePrint1.QueryRecordCounts
        Try


            If ChkDblLedgerPrintView Then
                rCounts = getOneVchRecords()
            Else


                If Not tVch2 Is Nothing Then
                    rCounts = getVchRecords(tVch2)
                ElseIf IsChkNodes Then
                    If Not tVch Is Nothing Then rCounts = getVchRecords(tVch)
                Else

                    Dim Counts(0) As Long
                    Counts(0) = 0

                    ' With no leaf checked, a single zero count leaves nothing to print.
                    rCounts = Counts
                End If
            End If
        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
        End Try

    End Sub

#End Region
#Region "acctTreeView"
    '点击节点文字，自动选中选择项
    Private Sub TreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView.AfterSelect
        ' Clicking a node's text toggles its box. The Checked change raises AfterCheck with Action
        ' Unknown, which is ignored there, so AfterCheck is then called directly with this select
        ' event, whose action comes from the user.
        Dim bCheck As Boolean
        bCheck = e.Node.Checked
        If bCheck = False Then
            bCheck = True
        Else
            bCheck = False
        End If
        e.Node.Checked = bCheck
        Call TreeView_AfterCheck(sender, e)
    End Sub
    Private Sub TreeView_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView.AfterCheck
        On Error Resume Next
        ' Programmatic changes (Action Unknown) from the propagation helpers and the select-all
        ' commands would otherwise re-enter this handler for every node.
        If e.Action = TreeViewAction.Unknown Then Exit Sub
        ' 如果是因用户点击而发生的事件，则检查所有子节点            
        If e.Node.Nodes.Count > 0 Then
            Call CheckAllChildNodes(e.Node, e.Node.Checked)
        End If
        Call CheckAllFatherNodes(e.Node, e.Node.Checked)
        ' The old subset is dropped before the new print source is decided.
        Call CleartVch2()

        ' All leaves checked means printing tVch, none checked means printing nothing, and a mixed
        ' selection queries the checked vouchers into tVch2.
        If TCheckNodes() Then
            IsChkNodes = True
        ElseIf FCheckNodes() = False Then
            IsChkNodes = False
        Else
            Call TreeViewChecked()
        End If

    End Sub

    ''' <summary>
    ''' True when every third-level leaf is checked, and also for an empty tree; the check states of
    ''' parent nodes are not examined.
    ''' </summary>
    Private Function TCheckNodes() As Boolean
        Dim IsChecked As Boolean
        Dim i, j As Integer
        Dim treenode As TreeNode

        Try
            IsChecked = True
            For i = 0 To TreeView.GetNodeCount(False) - 1
                For j = 0 To TreeView.Nodes(i).GetNodeCount(False) - 1
                    For Each treenode In TreeView.Nodes(i).Nodes(j).Nodes
                        If treenode.Checked = False Then
                            IsChecked = False
                            Exit For
                        End If
                    Next
                Next
            Next
            TCheckNodes = IsChecked
        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' True when at least one leaf is checked; an empty tree gives False.
    ''' </summary>
    Private Function FCheckNodes() As Boolean
        Dim IsChecked As Boolean
        Dim i, j As Integer
        Dim treenode As TreeNode

        Try
            IsChecked = False
            For i = 0 To TreeView.GetNodeCount(False) - 1
                For j = 0 To TreeView.Nodes(i).GetNodeCount(False) - 1
                    For Each treenode In TreeView.Nodes(i).Nodes(j).Nodes
                        If treenode.Checked = True Then
                            IsChecked = True
                            Exit For
                        End If
                    Next
                Next
            Next
            FCheckNodes = IsChecked
        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Collects the VoucherID tags of checked leaves into a quoted list; tags 7 and 9 give
    ''' ",'7','9'", and the Mid call turns the leading comma into a space. The entries are queried
    ''' again ordered by date, name, number and EntryID, so dates ascend as QueryDate expects.
    ''' </summary>
    Private Sub TreeViewChecked()
        Dim AcctNumArray As String
        Dim strTemp As String
        Dim i As Integer, j As Integer
        Dim treenode As TreeNode
        Try
            AcctNumArray = ""
            For i = 0 To TreeView.GetNodeCount(False) - 1
                For j = 0 To TreeView.Nodes(i).GetNodeCount(False) - 1
                    For Each treenode In TreeView.Nodes(i).Nodes(j).Nodes
                        If treenode.Checked Then
                            ' Single quotes inside a tag are doubled before it goes into the SQL
                            ' list.
                            AcctNumArray = AcctNumArray & ",'" & Replace(treenode.Tag & "", "'", "''") & "'"
                        End If
                    Next
                Next
            Next
            If AcctNumArray = "" Then Exit Sub
            ' A WHERE keyword is appended directly after strSqlVch, so strSqlVch must not already
            ' contain one.
            strTemp = strSqlVch
            strTemp = strTemp & " WHERE "
            Mid(AcctNumArray, 1, 1) = " "
            strTemp = strTemp & " VoucherID in (" & AcctNumArray & ")"
            strTemp = strTemp & " order by dtdate,groupname,groupnumber,EntryID,Period desc"
            tVch2 = SelectRecord(strTemp).Tables(0)

            ' Vch2Count is kept in step with tVch2 for QueryDate.
            If Not tVch2 Is Nothing Then Vch2Count = tVch2.Rows.Count

        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
            ' On failure, the print source falls back to nothing selected.
            IsChkNodes = False
            MsgShow(ex, "23013", "套打请求数据出错。", "")
        End Try
    End Sub
#End Region

#Region "acctyVch2"
    ''' <summary>
    ''' Fills g_DataV for entry EntryNo of the voucher under the selected ledger row. Header fields
    ''' come from that tVch row, which may be any entry of the voucher; all of its entries are then
    ''' found by date, trimmed group name and number, and their debits and credits are summed again
    ''' into mSumDeBal and mSumCrBal on every call.
    ''' </summary>
    Private Sub GetOneVoucherEntry(ByRef EntryNo As Integer)
        Dim str As String, dRows() As DataRow, drEntryNo As DataRow, k As Integer, m As Integer
        Try

            If EntryNo < 0 Then Exit Sub
            mSumDeBal = 0.0#
            mSumCrBal = 0.0#

            k = VchLdg.Sel.Row - 2
            g_DataV.mPeriod = VIsDBNulls(tVch.Rows(k).Item("period"), 1)
            g_DataV.mdtDate = VIsDBNulls(tVch.Rows(k).Item("dtdate"), 0)
            g_DataV.mGroupName = Trim(VIsDBNulls(tVch.Rows(k).Item("groupname"), 0))
            g_DataV.mGroupNum = Trim(VIsDBNulls(tVch.Rows(k).Item("groupnumber"), 0))
            g_DataV.mPreparer = VIsDBNulls(tVch.Rows(k).Item("Preparer"), 0)
            g_DataV.mChecker = VIsDBNulls(tVch.Rows(k).Item("Checker"), 0)
            g_DataV.mPoster = VIsDBNulls(tVch.Rows(k).Item("Poster"), 0)
            g_DataV.mCashier = VIsDBNulls(tVch.Rows(k).Item("Cashier"), 0)

            '不合并，不同科目分录统计
            str = "dtdate='" & g_DataV.mdtDate & "'" & _
                  "  and GroupName='" & g_DataV.mGroupName & "'" & _
                  " and  groupnumber='" & g_DataV.mGroupNum & "'"
            dRows = tVch.Select(str)
            If dRows Is Nothing Then
                Exit Sub
            ElseIf dRows.Length = 0 Then
                Exit Sub
            End If


            ' EntryNo indexes the voucher's entries in tVch order, which is also the ledger order.
            drEntryNo = dRows(EntryNo)

            For m = 0 To dRows.Length - 1 '统计总的借贷方合计

                mSumDeBal = mSumDeBal + dRows(m).Item("DebitTotal")
                mSumCrBal = mSumCrBal + dRows(m).Item("CreditTotal")
            Next
            g_DataV.mDetailID = VIsDBNulls(drEntryNo.Item("DetailNumber"), 0)
            g_DataV.mExp = VIsDBNulls(drEntryNo.Item("Explanation"), 0)
            g_DataV.mAcctID = VIsDBNulls(drEntryNo.Item("AccountID"), 0)
            g_DataV.mAcctName = getAcctIDName(g_DataV.mAcctID, "")
            g_DataV.mFullName = GetAccountFullName(g_DataV.mAcctID)
            g_DataV.mCyID = VIsDBNulls(drEntryNo.Item("CurrencyID"), 0)
            g_DataV.mAmountFor = VIsDBNulls(drEntryNo.Item("AmountFor"), 1)
            g_DataV.mDebit = VIsDBNulls(drEntryNo.Item("DebitTotal"), 1)
            g_DataV.mCredit = VIsDBNulls(drEntryNo.Item("CreditTotal"), 1)
            g_DataV.mQuantity = VIsDBNulls(drEntryNo.Item("Quantity"), 1)
            g_DataV.mUnitPrice = VIsDBNulls(drEntryNo.Item("UnitPrice"), 1)
            g_DataV.mExchangeRate = VIsDBNulls(drEntryNo.Item("ExchangeRate"), 1)
            g_DataV.mAttachments = VIsDBNulls(drEntryNo.Item("Attachments"), 1)
            g_DataV.mSettleType = VIsDBNulls(drEntryNo.Item("SettleType"), 0)
            g_DataV.mSettleNo = VIsDBNulls(drEntryNo.Item("SettleNo"), 0)
            g_DataV.mUnit = VIsDBNulls(drEntryNo.Item("Unit"), 0)
            g_DataV.mTransNo = VIsDBNulls(drEntryNo.Item("TransNo"), 0)
            g_DataV.mSerialNum = VIsDBNulls(drEntryNo.Item("SerialNum"), 0)

        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Works like GetOneVoucherEntry for print record RecordNo: the header comes from rsVouch row
    ''' RecordNo and the entries from dtVch (tVch or tVch2). A negative EntryNo fills only the
    ''' header. Example: entries with debits of 100 and 200 and a credit of 300 give mSumDeBal 300
    ''' and mSumCrBal 300.
    ''' </summary>
    Private Sub GetVoucherEntry(ByVal dtVch As DataTable, ByRef EntryNo As Integer, ByRef RecordNo As Integer)
        Dim str As String, dRows() As DataRow, drEntryNo As DataRow, k As Integer, m As Integer

        Try
            If Not rsVouch Is Nothing Then
                If rsVouch.Tables(0).Rows.Count = 0 Then Exit Sub
                With rsVouch.Tables(0).Rows(RecordNo)
                    g_DataV.mPeriod = VIsDBNulls(.Item("period"), 1)
                    g_DataV.mdtDate = VIsDBNulls(.Item("dtdate"), 0)
                    g_DataV.mGroupName = Trim(VIsDBNulls(.Item("groupname"), 0))
                    g_DataV.mGroupNum = Trim(VIsDBNulls(.Item("groupnumber"), 0))
                    g_DataV.mPreparer = VIsDBNulls(.Item("Preparer"), 0)
                    g_DataV.mChecker = VIsDBNulls(.Item("Checker"), 0)
                    g_DataV.mPoster = VIsDBNulls(.Item("Poster"), 0)
                    g_DataV.mCashier = VIsDBNulls(.Item("Cashier"), 0)
                End With
            End If

            If EntryNo < 0 Then Exit Sub
            mSumDeBal = 0.0#
            mSumCrBal = 0.0#


            '不合并，不同科目分录统计
            str = "dtdate='" & g_DataV.mdtDate & "'" & _
                  "  and GroupName='" & g_DataV.mGroupName & "'" & _
                  " and  groupnumber='" & g_DataV.mGroupNum & "'"
            dRows = dtVch.Select(str)
            If dRows Is Nothing Then
                Exit Sub
            ElseIf dRows.Length = 0 Then
                Exit Sub
            End If


            drEntryNo = dRows(EntryNo)

            For m = 0 To dRows.Length - 1 '统计总的借贷方合计

                mSumDeBal = mSumDeBal + dRows(m).Item("DebitTotal")
                mSumCrBal = mSumCrBal + dRows(m).Item("CreditTotal")
            Next
            g_DataV.mDetailID = VIsDBNulls(drEntryNo.Item("DetailNumber"), 0)
            g_DataV.mExp = VIsDBNulls(drEntryNo.Item("Explanation"), 0)
            g_DataV.mAcctID = VIsDBNulls(drEntryNo.Item("AccountID"), 0)
            g_DataV.mAcctName = getAcctIDName(g_DataV.mAcctID, "")
            g_DataV.mFullName = GetAccountFullName(g_DataV.mAcctID)
            g_DataV.mCyID = VIsDBNulls(drEntryNo.Item("CurrencyID"), 0)
            g_DataV.mAmountFor = VIsDBNulls(drEntryNo.Item("AmountFor"), 1)
            g_DataV.mDebit = VIsDBNulls(drEntryNo.Item("DebitTotal"), 1)
            g_DataV.mCredit = VIsDBNulls(drEntryNo.Item("CreditTotal"), 1)
            g_DataV.mQuantity = VIsDBNulls(drEntryNo.Item("Quantity"), 1)
            g_DataV.mUnitPrice = VIsDBNulls(drEntryNo.Item("UnitPrice"), 1)
            g_DataV.mExchangeRate = VIsDBNulls(drEntryNo.Item("ExchangeRate"), 1)
            g_DataV.mAttachments = VIsDBNulls(drEntryNo.Item("Attachments"), 1)
            g_DataV.mSettleType = VIsDBNulls(drEntryNo.Item("SettleType"), 0)
            g_DataV.mSettleNo = VIsDBNulls(drEntryNo.Item("SettleNo"), 0)
            g_DataV.mUnit = VIsDBNulls(drEntryNo.Item("Unit"), 0)
            g_DataV.mTransNo = VIsDBNulls(drEntryNo.Item("TransNo"), 0)
            g_DataV.mSerialNum = VIsDBNulls(drEntryNo.Item("SerialNum"), 0)
        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
        End Try

    End Sub
    '选择第１条记录
    Private Function getVchRecords(ByVal dtVch As DataTable) As Long()
        ' Returns one count per rsVouch row, with zero for vouchers absent from dtVch. Example:
        ' three vouchers where tVch2 holds only the second, with 4 entries, give {0, 4, 0};
        ' unchecked vouchers then print nothing while record numbers still index rsVouch. Without
        ' rsVouch, a single zero is returned.
        Dim Counts() As Long
        Dim DateN As String, GroupNam As String, GroupNum As String
        Dim str As String
        Dim dRows As DataRow()
        Dim m As Integer
        Try

            ReDim Counts(0)
            Counts(0) = 0

            If dtVch Is Nothing Then
                getVchRecords = Counts
                Exit Function
            End If

            If Not rsVouch Is Nothing Then
                If VchID = 0 Then
                    getVchRecords = Counts
                    Exit Function
                End If
                ' One slot per distinct voucher; VchID equals the rsVouch row count set in
                ' ShowLedgerState.
                ReDim Counts(VchID - 1)
                For m = 0 To VchID - 1
                    DateN = VIsDBNulls(rsVouch.Tables(0).Rows(m).Item("dtdate"), 0)
                    GroupNam = VIsDBNulls(rsVouch.Tables(0).Rows(m).Item("groupname"), 0)
                    GroupNum = VIsDBNulls(rsVouch.Tables(0).Rows(m).Item("groupnumber"), 0)
                    str = "dtdate='" & DateN & "'" & _
                            "  and GroupName='" & GroupNam & "'" & _
                            " and  groupnumber='" & GroupNum & "'"
                    dRows = dtVch.Select(str)
                    If Not dRows.Length = 0 Then
                        Counts(m) = dRows.Length
                    End If
                Next
            End If
            getVchRecords = Counts
        Catch ex As Exception
            Call WriteErrorLogs(ex.ToString)
            MsgShow(ex, "23013", "套打请求数据出错。", "")
            Return Nothing
        End Try
    End Function
#End Region

#Region "全选或取消全选操作"
    ''' <summary>
    ''' Checks all three levels; AfterCheck ignores these programmatic changes, so the print source
    ''' is set here directly, and all checked means tVch.
    ''' </summary>
    Private Sub MI_Allitem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI_Allitem.Click
        Dim i, j As Integer, treenode As TreeNode
        On Error Resume Next
        For i = 0 To TreeView.GetNodeCount(False) - 1
            TreeView.Nodes(i).Checked = True
            For j = 0 To TreeView.Nodes(i).GetNodeCount(False) - 1
                TreeView.Nodes(i).Nodes(j).Checked = True
                For Each treenode In TreeView.Nodes(i).Nodes(j).Nodes
                    treenode.Checked = True
                Next
            Next
        Next
        IsChkNodes = True
        Call CleartVch2()
    End Sub
    ''' <summary>
    ''' Unchecks every level and records that nothing is to be printed, since AfterCheck ignores
    ''' these changes.
    ''' </summary>
    Private Sub MI_AllClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI_AllClear.Click
        Dim i, j As Integer, treenode As TreeNode
        On Error Resume Next
        For i = 0 To TreeView.GetNodeCount(False) - 1
            TreeView.Nodes(i).Checked = False
            For j = 0 To TreeView.Nodes(i).GetNodeCount(False) - 1
                TreeView.Nodes(i).Nodes(j).Checked = False
                For Each treenode In TreeView.Nodes(i).Nodes(j).Nodes
                    treenode.Checked = False
                Next
            Next
        Next
        IsChkNodes = False
        Call CleartVch2()
    End Sub

    ''' <summary>
    ''' Dropping tVch2 makes QueryData, QueryDate and QueryRecordCounts fall back to IsChkNodes and
    ''' tVch.
    ''' </summary>
    Private Sub CleartVch2()
        If Not tVch2 Is Nothing Then tVch2 = Nothing
    End Sub
#End Region

    '窗体消息屏蔽
    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        ' Three message and parameter combinations are consumed here without reaching the base
        ' procedure; every other message is passed on unchanged.
        If msg.Msg = &H112 AndAlso msg.WParam = CType(&HF060, IntPtr) Then ' 关闭窗体
            Exit Sub
        ElseIf (msg.Msg = &HA3) Then
            Exit Sub
        ElseIf msg.Msg = CType(3, Integer) AndAlso CType(61458, IntPtr) = msg.WParam Then
            Exit Sub
        End If
        MyBase.WndProc(msg)
    End Sub


End Class
