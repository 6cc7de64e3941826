' Edits multi-column ledger definitions, each a header row in MultiColumnLedger (account,
' LedgerID, name) plus ordered column rows in MultiColumn. The form pages through the filtered
' list held by the dlgMCFilter that opened it: ActiveRec indexes btnFrm.dtMclFlt, LoadMclData
' reads that row's LedgerID and loads the header and columns, and Refreshtbb sets the navigation
' buttons. The toolbar switches between browsing and an Add or Modify mode, tracked by bolAdd and
' bolMod. Save writes to the database, has the owner reload its list through LstldgLoading, and
' then redisplays the current index. Toolbar buttons are addressed by position, so the toolbar's
' button order must match the indices used here.
Imports System.Windows.Forms
Imports System.Data

Public Class FrmEditMCLdg
    ''' <summary>
    ''' Owner dialog and the only source of the record list, count and starting index; when it is
    ''' Nothing the Load handler does nothing.
    ''' </summary>
    Private btnFrm As dlgMCFilter
    ''' <summary>
    ''' Zero-based index into btnFrm.dtMclFlt of the record on screen.
    ''' </summary>
    Dim ActiveRec As Integer
    ''' <summary>
    ''' Index passed to Refreshtbb on its previous call, compared with the new index to tell which
    ''' way the user moved.
    ''' </summary>
    Dim ActiveRec2 As Integer
    ''' <summary>
    ''' Cached row count of the owner's list, refreshed after Save and Delete; zero puts the form
    ''' into its empty state.
    ''' </summary>
    Dim MclCount As Integer
    ''' <summary>
    ''' True between Add and Save or Cancel; Save then inserts a new ledger instead of updating one.
    ''' </summary>
    Dim bolAdd As Boolean = False
    Dim bolMod As Boolean = False
    ''' <summary>
    ''' LedgerID of the record loaded last; Modify-save and Delete act on it, so it must not change
    ''' while editing.
    ''' </summary>
    Dim mLedgerID As Integer

    Public Sub New(ByVal mFrm As Form)
        MyBase.New()
        InitializeComponent()
        ' mFrm must be a dlgMCFilter or Nothing, because the assignment converts implicitly and
        ' throws InvalidCastException for any other form type.
        btnFrm = mFrm
    End Sub

#Region "  私有过程  "
    Private Sub FrmEditMCLdg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If btnFrm Is Nothing Then Exit Sub
            bolAdd = False
            bolMod = False
            MclCount = btnFrm.sCount
            ActiveRec = btnFrm.ActiveRecord
            ' Button 7 is enabled only in Add or Modify mode, so the form opens in browse mode.
            MclToolBar.Buttons(7).Enabled = False
            Call LoadMclData(ActiveRec)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    '  加载数据
    Private Sub LoadMclData(ByVal mActiveRec As Integer)
        ' Clears the fields, then fills them from the database for the ledger whose LedgerID sits
        ' in row mActiveRec of the owner's list.
        Dim mdt, mdtSub As DataTable
        Dim tAcctID As String
        Dim i As Integer
        Dim li As ListViewItem
        Try
            If MclCount = 0 Then
                ' With no records, the fields are cleared and most toolbar buttons are disabled
                ' instead of loading.
                Call InitializeActFrm()
                Exit Sub
            End If

            ' Runs before the range check, so the button state follows the requested index even
            ' when nothing is loaded.
            Call Refreshtbb(mActiveRec)
            btnAutoFill.Enabled = False
            btnDel.Enabled = False
            cbAcct.Text = ""
            labAcctName.Text = ""
            cbMclName.Text = ""
            lstvAcct.Items.Clear()
            ' An out-of-range index leaves the form blank; for example, with 3 records only 0 to 2
            ' load, and -1 or 3 return here.
            If mActiveRec < 0 Or mActiveRec > MclCount - 1 Then Exit Sub

            ' The ID comes from the owner's cached table, not from a fresh query.
            mLedgerID = VIsDBNulls(btnFrm.dtMclFlt.Rows(mActiveRec)("LedgerID"), 1)
            mdt = SelectRecord("select * from MultiColumnLedger Where  LedgerID=" & mLedgerID).Tables(0)
            If mdt Is Nothing Then Exit Sub
            If mdt.Rows.Count = 0 Then Exit Sub
            cbAcct.Text = VIsDBNulls(mdt.Rows(0)("AccountID"))
            If cbAcct.Text <> "" Then labAcctName.Text = getAcctIDName(cbAcct.Text)
            cbMclName.Text = VIsDBNulls(mdt.Rows(0)("LedgerName"))

            ' Columns are ordered by ColumnID, which Save writes as the 1-based list position, so
            ' the order of the list is kept between saves.
            mdtSub = SelectRecord("select * from MultiColumn Where  LedgerID=" & mLedgerID & " order by ColumnID").Tables(0)
            If mdtSub Is Nothing Then Exit Sub
            If mdtSub.Rows.Count = 0 Then Exit Sub
            tAcctID = String.Empty
            For i = 0 To mdtSub.Rows.Count - 1
                tAcctID = VIsDBNulls(mdtSub.Rows(i)("AccountID"))
                ' Each item holds the account code as its text and the column name as its second
                ' subitem; Save reads SubItems(0) and SubItems(1), so this layout must stay.
                li = New ListViewItem(tAcctID)
                li.SubItems.Add(VIsDBNulls(mdtSub.Rows(i)("ColumnName")))
                lstvAcct.Items.Add(li)
            Next

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "32001", "加载数据失败。")
        End Try
    End Sub

    ''' <summary>
    ''' Sets First/Pre/Next/Last by comparing the new index with ActiveRec2. For example, with 5
    ''' records, moving from 2 to 3 enables First and Pre and leaves Next and Last as they were;
    ''' moving from 3 to 4 also disables Next and Last.
    ''' </summary>
    Private Sub Refreshtbb(ByVal mActiveRec As Integer)
        ' A negative index leaves every button unchanged.
        If mActiveRec < 0 Then Exit Sub
        If MclCount = 0 Then Exit Sub
        ' A single record disables all four navigation buttons.
        If MclCount = 1 Then
            tbbFirst.Enabled = False
            tbbPre.Enabled = False
            tbbNext.Enabled = False
            tbbLast.Enabled = False
            Exit Sub
        End If
        If mActiveRec = 0 Then           '第一行
            tbbFirst.Enabled = False
            tbbPre.Enabled = False
            tbbNext.Enabled = True
            tbbLast.Enabled = True
        ElseIf mActiveRec < ActiveRec2 Then
            tbbNext.Enabled = True
            tbbLast.Enabled = True
            If mActiveRec = 0 Then
                tbbFirst.Enabled = False
                tbbPre.Enabled = False
            End If
        ElseIf mActiveRec > ActiveRec2 Then
            tbbFirst.Enabled = True
            tbbPre.Enabled = True
            If mActiveRec = (MclCount - 1) Then
                tbbNext.Enabled = False
                tbbLast.Enabled = False
            End If

        ElseIf mActiveRec = MclCount - 1 Then
            tbbFirst.Enabled = True
            tbbPre.Enabled = True
            tbbNext.Enabled = False
            tbbLast.Enabled = False
        End If
        ' ActiveRec2 keeps the last shown index for the next comparison. Reloading the same index
        ' changes nothing except on the first or last record.
        ActiveRec2 = mActiveRec
    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        ' Setting DialogResult closes the form when it is shown modally, returning OK to the
        ' caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Replaces the column list with the sub-accounts of the chosen account, either from Account at
    ''' a chosen level or from SubAcct.
    ''' </summary>
    Private Sub btnAutoFill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutoFill.Click
        Dim mdt As DataTable
        Dim tAcctID As String
        Dim i, tLevenl As Integer
        Dim li As ListViewItem
        Dim j As Integer
        Dim tLi As ListViewItem
        Try
            If Not blnCheckMcl() Then Exit Sub
            ' Any existing list is discarded once validation passes; if a later query finds
            ' nothing, the list stays empty.
            lstvAcct.Items.Clear()
            ' Looks for any account one level below whose code starts with this code. For example,
            ' an account at level 1 is checked for level-2 codes with the same prefix. Finding
            ' none means the account has no children, so it is rejected.
            tLevenl = getAcctLevenl(Trim(cbAcct.Text)) + 1
            mdt = SelectRecord("Select top 1 * from Account Where NumberID like '" & CheckSQL(Trim(cbAcct.Text)) & "%' and Levenl=" & tLevenl & "").Tables(0)
            If mdt Is Nothing Then Exit Sub
            If mdt.Rows.Count = 0 Then
                ModSysAcc.Alert("科目为明细科目，不能设计多栏账！")
                cbAcct.Text = ""
                labAcctName.Text = ""
                cbMclName.Text = ""
                Exit Sub
            End If
            tAcctID = String.Empty
            If chkLevMCl.Checked = True Then
                ' Account codes at the level in NumUpDoLevenl that start with the chosen code,
                ' excluding the code itself, at most 200 rows.
                mdt = SelectRecord("Select top 200 * from Account Where NumberID<>'" & CheckSQL(cbAcct.Text.Trim()) & "' and NumberID like '" & CheckSQL(cbAcct.Text.Trim()) & "%' and Levenl=" & NumUpDoLevenl.Value & "").Tables(0)
                If mdt Is Nothing Then Exit Sub
                If mdt.Rows.Count = 0 Then Exit Sub
                For j = 0 To mdt.Rows.Count - 1
                    tAcctID = Trim(VIsDBNulls(mdt.Rows(j)("NumberID")))
                    tLi = New ListViewItem(tAcctID)
                    tLi.SubItems.Add(Trim(VIsDBNulls(mdt.Rows(j)("Name"))))
                    lstvAcct.Items.Add(tLi)
                Next
            Else
                ' SubAcct rows prefixed by the chosen code, at most 200; names come from
                ' getAcctIDName rather than from the row.
                mdt = SelectRecord("Select top 200 * from SubAcct Where AccountID<>'" & CheckSQL(cbAcct.Text.Trim()) & "' and AccountID like '" & CheckSQL(cbAcct.Text.Trim()) & "%'").Tables(0)
                If mdt Is Nothing Then Exit Sub
                If mdt.Rows.Count = 0 Then Exit Sub
                For j = 0 To mdt.Rows.Count - 1
                    tAcctID = Trim(VIsDBNulls(mdt.Rows(j)("AccountID")))
                    tLi = New ListViewItem(tAcctID)
                    tLi.SubItems.Add(getAcctIDName(tAcctID))
                    lstvAcct.Items.Add(tLi)
                Next
            End If

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "32003", "自动编排错误。")
        End Try
    End Sub

    ''' <summary>
    ''' Checks the account code, the ledger name and whether the account exists, in that order;
    ''' focus moves to the first failing field, and an exception counts as failure.
    ''' </summary>
    Private Function blnCheckMcl() As Boolean
        Try
            If Trim(cbAcct.Text) = "" Then
                Alert("请输入多栏式明细账会计科目代码！")
                cbAcct.Focus()
                Return False
            End If
            If Trim(cbMclName.Text) = "" Then
                Alert("请输入多栏式明细账名称！")
                cbMclName.Focus()
                Return False
            End If
            If Not CheckedkIsAcct(Trim(cbAcct.Text)) Then
                Alert("会计科目代码不存在！")
                cbAcct.Focus()
                Return False
            End If
            Return True
        Catch Ex As Exception
            WriteErrorLogs(Ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True when any ledger header already uses this account; Save uses it only in Add mode to
    ''' block a second ledger for the same account.
    ''' </summary>
    Private Function blnCheckMclAcct(ByRef mAcctID As String) As Boolean
        Dim mdt As DataTable
        Try
            If mAcctID = "" Then Return False
            mdt = SelectRecord("select * from MultiColumnLedger Where  AccountID='" & CheckSQL(Trim(mAcctID)) & "'").Tables(0)
            If mdt Is Nothing Then Return False
            If mdt.Rows.Count = 0 Then Return False
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return False
        End Try
    End Function

    Private Sub btnAcct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAcct.Click
        ' The wait cursor covers the account picker; its choice is read afterwards from
        ' Utility.ResultAccountID.
        Cursor = Cursors.WaitCursor
        CallFrmAccount()
        Cursor = Cursors.Default
        cbAcct.Text = Utility.ResultAccountID
        If cbAcct.Text = "" Then
            labAcctName.Text = ""
            cbMclName.Text = ""
            lstvAcct.Items.Clear()
        Else
            ' A picked account also fills its name and a default ledger name.
            Call getMCLName()
        End If
    End Sub

    Private Sub chkLevMCl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLevMCl.CheckedChanged
        ' The level spinner only matters for the level-based auto fill, so it follows the
        ' checkbox.
        If chkLevMCl.Checked Then
            NumUpDoLevenl.Enabled = True
        Else
            NumUpDoLevenl.Enabled = False
        End If
    End Sub

    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butexit.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    '-----------------------------------------------------------------------
    '工具栏鼠标按下
    '-----------------------------------------------------------------------
    Private Sub MclToolBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles MclToolBar.ButtonClick
        Dim tAcctID, Dirction, tName As String
        Dim i, tNewLedgerID As Integer
        Dim dt, dtSub As DataTable
        Dim j As Integer
        Try
            ' Dispatch is by Tag, not by position; Add and Modify retag button 5 or 6 to "Cancel",
            ' so the same button then cancels.
            Select Case e.Button.Tag.ToString
                Case "First"
                    ActiveRec = 0
                    LoadMclData(ActiveRec)
                Case "Pre"
                    ' The index is changed without a bounds check; an out-of-range index makes
                    ' LoadMclData show a blank form.
                    ActiveRec = ActiveRec - 1
                    LoadMclData(ActiveRec)
                Case "Next"
                    ActiveRec = ActiveRec + 1
                    LoadMclData(ActiveRec)
                Case "Last"
                    ActiveRec = MclCount - 1
                    LoadMclData(ActiveRec)
                Case "Add"
                    ' Add mode: button 5 becomes Cancel, navigation and buttons 6 and 8 are
                    ' disabled, button 7 is enabled, and the fields are cleared for a new ledger.
                    MclToolBar.Buttons(5).Tag = "Cancel"
                    MclToolBar.Buttons(5).Text = "取消"
                    MclToolBar.Buttons(5).ToolTipText = MclToolBar.Buttons(5).Text
                    MclToolBar.Buttons(0).Enabled = False
                    MclToolBar.Buttons(1).Enabled = False
                    MclToolBar.Buttons(2).Enabled = False
                    MclToolBar.Buttons(3).Enabled = False
                    MclToolBar.Buttons(6).Enabled = False
                    MclToolBar.Buttons(7).Enabled = True
                    MclToolBar.Buttons(8).Enabled = False
                    cbAcct.Enabled = True
                    btnAcct.Enabled = True
                    btnAutoFill.Enabled = True
                    btnDel.Enabled = True
                    cbMclName.Enabled = True
                    chkLevMCl.Enabled = True
                    NumUpDoLevenl.Enabled = True
                    bolAdd = True
                    cbAcct.Text = ""
                    labAcctName.Text = ""
                    cbMclName.Text = ""
                    lstvAcct.Items.Clear()
                Case "Modify"
                    MclToolBar.Buttons(0).Enabled = False
                    MclToolBar.Buttons(1).Enabled = False
                    MclToolBar.Buttons(2).Enabled = False
                    MclToolBar.Buttons(3).Enabled = False
                    MclToolBar.Buttons(5).Enabled = False
                    MclToolBar.Buttons(8).Enabled = False
                    MclToolBar.Buttons(7).Enabled = True
                    MclToolBar.Buttons(6).Tag = "Cancel"
                    MclToolBar.Buttons(6).Text = "取消"
                    MclToolBar.Buttons(6).ToolTipText = MclToolBar.Buttons(6).Text
                    ' The account stays locked while modifying because the update below matches on
                    ' AccountID together with LedgerID.
                    cbAcct.Enabled = False
                    btnAcct.Enabled = False
                    btnAutoFill.Enabled = True
                    btnDel.Enabled = True
                    cbMclName.Enabled = True
                    chkLevMCl.Enabled = True
                    NumUpDoLevenl.Enabled = True
                    bolMod = True
                ' Restores browse mode and the original tags, then reloads the current record so
                ' unsaved edits are dropped.
                Case "Cancel"
                    MclToolBar.Buttons(0).Enabled = True
                    MclToolBar.Buttons(1).Enabled = True
                    MclToolBar.Buttons(2).Enabled = True
                    MclToolBar.Buttons(3).Enabled = True
                    MclToolBar.Buttons(5).Enabled = True
                    MclToolBar.Buttons(6).Enabled = True
                    MclToolBar.Buttons(8).Enabled = True
                    MclToolBar.Buttons(7).Enabled = False
                    cbAcct.Enabled = False
                    btnAcct.Enabled = False
                    btnAutoFill.Enabled = False
                    btnDel.Enabled = False
                    cbMclName.Enabled = False
                    chkLevMCl.Enabled = False
                    NumUpDoLevenl.Enabled = False
                    MclToolBar.Buttons(5).Tag = "Add"
                    MclToolBar.Buttons(5).Text = "新增"
                    MclToolBar.Buttons(5).ToolTipText = MclToolBar.Buttons(5).Text
                    MclToolBar.Buttons(6).Tag = "Modify"
                    MclToolBar.Buttons(6).Text = "编辑"
                    MclToolBar.Buttons(6).ToolTipText = MclToolBar.Buttons(6).Text
                    cbAcct.Text = ""
                    labAcctName.Text = ""
                    cbMclName.Text = ""
                    lstvAcct.Items.Clear()
                    bolAdd = False
                    bolMod = False
                    Call LoadMclData(ActiveRec)
                Case "Save"
                    Try
                        If Not blnCheckMcl() Then Exit Sub
                        ' A ledger needs at least one column.
                        If lstvAcct.Items.Count = 0 Then
                            Alert("多栏式明细栏目不能为空。")
                            Exit Sub
                        End If
                        If bolAdd Then
                            If blnCheckMclAcct(cbAcct.Text) Then Alert("当前数据已存在。") : Exit Sub
                        End If
                        ' The toolbar returns to browse mode before the database writes run.
                        MclToolBar.Buttons(0).Enabled = True
                        MclToolBar.Buttons(1).Enabled = True
                        MclToolBar.Buttons(2).Enabled = True
                        MclToolBar.Buttons(3).Enabled = True
                        MclToolBar.Buttons(5).Enabled = True
                        MclToolBar.Buttons(6).Enabled = True
                        MclToolBar.Buttons(8).Enabled = True
                        MclToolBar.Buttons(7).Enabled = False
                        cbAcct.Enabled = False
                        btnAcct.Enabled = False
                        btnAutoFill.Enabled = False
                        btnDel.Enabled = False
                        cbMclName.Enabled = False
                        chkLevMCl.Enabled = False
                        NumUpDoLevenl.Enabled = False
                        MclToolBar.Buttons(5).Tag = "Add"
                        MclToolBar.Buttons(5).Text = "新增"
                        MclToolBar.Buttons(5).ToolTipText = MclToolBar.Buttons(5).Text
                        MclToolBar.Buttons(6).Tag = "Modify"
                        MclToolBar.Buttons(6).Text = "编辑"
                        MclToolBar.Buttons(6).ToolTipText = MclToolBar.Buttons(6).Text
                        If bolMod Then
                            bolMod = False
                            ' Renames the header, deletes this ledger's columns whose account
                            ' starts with the ledger's code, and reinserts the list with ColumnID
                            ' equal to position plus one.
                            ExecuteAccess("update MultiColumnLedger set LedgerName= '" & CheckSQL(cbMclName.Text.Trim()) & "' where AccountID='" & CheckSQL(cbAcct.Text.Trim()) & "' and LedgerID=" & mLedgerID, True)
                            ExecuteAccess("delete from MultiColumn where AccountID like '" & CheckSQL(cbAcct.Text.Trim()) & "%' and LedgerID=" & mLedgerID, True)
                            For i = 0 To lstvAcct.Items.Count - 1
                                tAcctID = lstvAcct.Items(i).SubItems(0).Text
                                tName = lstvAcct.Items(i).SubItems(1).Text
                                ' The direction is stored as 0 when GetAccountDC returns "借" and
                                ' as 1 otherwise.
                                If GetAccountDC(tAcctID) = "借" Then Dirction = 0 Else Dirction = 1
                                ' The VALUES are positional: account code, direction, LedgerID,
                                ' ColumnID, column name, so the table's column order must match.
                                ExecuteAccess("Insert into MultiColumn values('" & CheckSQL(tAcctID) & "','" & Dirction & "'," & mLedgerID & "," & (i + 1) & ",'" & CheckSQL(tName) & "')", True)
                            Next
                        End If

                        If bolAdd Then
                            bolAdd = False
                            ' The new ID is the current maximum plus one; for example, a maximum
                            ' of 7 gives 8.
                            dtSub = SelectRecord("select max(ledgerid) as maxID from MultiColumnLedger").Tables(0)
                            If dtSub Is Nothing Then Exit Sub
                            If dtSub.Rows.Count = 0 Then Exit Sub
                            tNewLedgerID = VIsDBNulls(dtSub.Rows(0)("maxid"), 1) + 1
                            ' Positional insert of account code, LedgerID and name into
                            ' MultiColumnLedger.
                            ExecuteAccess("Insert into MultiColumnLedger values('" & CheckSQL(cbAcct.Text.Trim()) & "'," & tNewLedgerID & ",'" & CheckSQL(Trim(cbMclName.Text)) & "')", True)
                            For j = 0 To lstvAcct.Items.Count - 1
                                tAcctID = lstvAcct.Items(j).SubItems(0).Text
                                tName = lstvAcct.Items(j).SubItems(1).Text
                                If GetAccountDC(tAcctID) = "借" Then Dirction = 0 Else Dirction = 1
                                ExecuteAccess("Insert into MultiColumn values('" & CheckSQL(tAcctID) & "','" & Dirction & "'," & tNewLedgerID & "," & (j + 1) & ",'" & CheckSQL(tName) & "')", True)
                            Next
                        End If
                        ' The owner re-reads its list, the count is refreshed, and the record at
                        ' ActiveRec is shown, which after an Add need not be the new ledger.
                        Call btnFrm.LstldgLoading()
                        MclCount = btnFrm.dtMclFlt.Rows.Count
                        Call LoadMclData(ActiveRec)
                    Catch Ex As Exception
                        ' Rethrown so the outer handler logs it and shows message 32004.
                        Throw
                    End Try
                Case "Delete"
                    ' With no records, Delete only resets the form.
                    If MclCount = 0 Then Call InitializeActFrm() : Exit Sub
                    ' "No" is the default button, so pressing Enter does not delete.
                    If MessageBox.Show("确定要删除当前数据吗？", "信息提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then Exit Sub
                    ' Column rows are removed before their header row.
                    ExecuteAccess("Delete from MultiColumn Where LedgerID=" & mLedgerID, True)
                    ExecuteAccess("Delete from MultiColumnLedger Where LedgerID=" & mLedgerID, True)
                    Call btnFrm.LstldgLoading()
                    MclCount = btnFrm.dtMclFlt.Rows.Count
                    ' After a delete the view returns to the first record of the reloaded list.
                    ActiveRec = 0
                    Call LoadMclData(0)
            End Select
        Catch Ex As Exception
            WriteErrorLogs(Ex.ToString)
            MsgShow(Ex, "32004", "工具箱加载错误。")
        End Try
    End Sub
    '返回共工具栏。
    Private Sub InitializeActFrm()
        ' Disables navigation and buttons 6 to 8 but leaves button 5 (Add) enabled, so a first
        ' ledger can still be created.
        MclToolBar.Buttons(0).Enabled = False
        MclToolBar.Buttons(1).Enabled = False
        MclToolBar.Buttons(2).Enabled = False
        MclToolBar.Buttons(3).Enabled = False
        MclToolBar.Buttons(6).Enabled = False
        MclToolBar.Buttons(7).Enabled = False
        MclToolBar.Buttons(8).Enabled = False
        cbAcct.Text = ""
        labAcctName.Text = ""
        cbMclName.Text = ""
        lstvAcct.Items.Clear()
    End Sub
    Private Sub getMCLName()
        ' The default ledger name is the account name followed by a fixed suffix.
        labAcctName.Text = getAcctIDName(cbAcct.Text)
        cbMclName.Text = Trim(labAcctName.Text) & "多栏明细账"
    End Sub

    Private Sub cbMclName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbMclName.GotFocus
        ' Fills the defaults only when both the account name and the ledger name are blank, so a
        ' name the user typed is kept.
        If Trim(labAcctName.Text) = "" And Trim(cbMclName.Text) = "" Then Call getMCLName()
    End Sub

    '删除栏目
    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        Try
            If Not (Me.lstvAcct.SelectedItems Is Nothing) Then
                If Me.lstvAcct.SelectedItems.Count > 0 Then
                    ' Removes selected items from last to first so each removal does not shift the
                    ' ones still to remove; the database changes only on Save.
                    For i As Integer = Me.lstvAcct.SelectedItems.Count - 1 To 0 Step -1
                        Me.lstvAcct.SelectedItems(i).Remove()
                    Next
                End If
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

#End Region

End Class
