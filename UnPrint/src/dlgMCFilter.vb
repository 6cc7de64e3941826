''' <summary>
''' A filter dialog for a multi-column ledger report. On first load it fills the currency and
''' item-class lists, sets the year and period pickers, and lists each row of the MultiColumnLedger
''' table as a node in TreVldg. Each node's Tag holds its row index in dtMclFlt, and selecting a
''' node copies that index into ActiveRecord. The four year/period handlers call or trigger one
''' another so that the start year and period never come after the end. Pressing OK copies the
''' checkbox options into the public properties before closing, so the caller reads the chosen
''' ledger and options after ShowDialog returns.
''' </summary>
Public Class dlgMCFilter
    Dim m_FirstLoading As Boolean = True
    Dim mStartPeriod As String = String.Empty
    Dim mEndPeriod As String = String.Empty

    Private chkDisplayMoney_ As Boolean
    Private chkShowEndBal_ As Boolean
    Private chkShowBal0_ As Boolean
    Public sCount As Integer
    Public ActiveRecord As Integer
    Public dtMclFlt As System.Data.DataTable

    Private Sub dlgMCFilter_Load(ByVal sender As System.Object, _
                         ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' Runs the setup only on the first Load of this instance; later Load events leave the
            ' lists and selections as they are.
            If m_FirstLoading Then
                m_FirstLoading = False
            Else
                Exit Sub
            End If

            '取币别', 帐表信息
            GLApp.FillCyList(cbCury, False, False)
            '取项目类代码'
            Call GLApp.FillItemClassList(cbItemClass, 0)
            ' FindString returns -1 when no item matches, and setting SelectedIndex to -1 leaves
            ' the list with no selection.
            cbItemClass.SelectedIndex = cbItemClass.FindString("所有类别多核算")
            Call Utility.InitializeYearPeriod(NumUpDoPeriod1, NumUpDoPeriod2, NumUpDoYear1, NumUpDoYear2, 0)
            Call LstldgLoading()

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Loads every ledger ordered by LedgerID, adds one tree node per row, and selects the first
    ''' node.
    ''' </summary>
    Public Sub LstldgLoading()
        Dim i As Integer
        Dim Node As System.Windows.Forms.TreeNode
        Dim ngroup As System.Windows.Forms.TreeNode
        Try
            btnEnter.Enabled = True
            TreVldg.Enabled = True
            dtMclFlt = SelectRecord("select * from MultiColumnLedger" & " order by LedgerID").Tables(0)
            If dtMclFlt Is Nothing Then
                Exit Sub
            End If

            TreVldg.Nodes.Clear()
            sCount = dtMclFlt.Rows.Count


            ' With no ledgers, both the tree and OK stay disabled, so the dialog can only be
            ' cancelled.
            If sCount = 0 Then
                TreVldg.Enabled = False
                btnEnter.Enabled = False
                Exit Sub
            End If

            For i = 0 To sCount - 1
                Node = New System.Windows.Forms.TreeNode(VIsDBNulls(dtMclFlt.Rows(i).Item("LedgerName"), False))
                TreVldg.Nodes.Add(Node)
                ' The Tag is the row index in dtMclFlt, which AfterSelect turns into ActiveRecord.
                Node.Tag = i
            Next
            If TreVldg.Nodes.Count > 0 Then
                ngroup = New System.Windows.Forms.TreeNode
                ngroup = TreVldg.Nodes(0)
                ' Selecting the first node raises AfterSelect, so ActiveRecord starts at 0.
                TreVldg.SelectedNode = ngroup
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Fills dtMclHd through getdtMclHd on first use and returns its row count; if an exception is
    ''' logged, the result is the Integer default of 0.
    ''' </summary>
    Private Function intMcl() As Integer
        Try
            If dtMclHd Is Nothing Then
                dtMclHd = getdtMclHd()
            End If
            intMcl = dtMclHd.Rows.Count
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Function
    Private Sub Butexit_Click(ByVal sender As System.Object, _
                          ByVal e As System.EventArgs) Handles Butexit.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub btnEnter_Click(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) Handles btnEnter.Click

        ' These values are copied before DialogResult is set, because setting it closes the modal
        ' dialog and the caller reads the properties afterward.
        Me.schkDisplayMoney = Me.chkDisplayMoney.Checked
        Me.schkShowEndBal = Me.chkShowEndBal.Checked    '是否显示明细期末余额
        Me.schkShowBal0 = Me.chkShowBal0.Checked            '是否余额为零不显示
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub
    Public Property schkDisplayMoney() As Boolean
        Get
            Return chkDisplayMoney_
        End Get
        Set(ByVal value As Boolean)
            chkDisplayMoney_ = value
        End Set
    End Property
    Public Property schkShowEndBal() As Boolean
        Get
            Return chkShowEndBal_
        End Get
        Set(ByVal value As Boolean)
            chkShowEndBal_ = value
        End Set
    End Property
    Public Property schkShowBal0() As Boolean
        Get
            Return chkShowBal0_
        End Get
        Set(ByVal value As Boolean)
            chkShowBal0_ = value
        End Set
    End Property

    Private Sub chkShowNeg_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowNeg.CheckedChanged
        ' Any change clears chkSum, and chkSum can only be ticked again while chkShowNeg is
        ' checked.
        Me.chkSum.Checked = False
        If Me.chkShowNeg.Checked = True Then
            Me.chkSum.Enabled = True
        Else
            Me.chkSum.Enabled = False
        End If
    End Sub

    Private Sub btnStartItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartItem.Click
        On Error Resume Next
        ' The item picker opens only when CheckedkIsItems returns True.
        If CheckedkIsItems() = False Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Dim SelectItem As New frmSelectItem
        SelectItem.ShowDialog()

        Me.Cursor = Cursors.Default
        ' Whatever frmSelectItem leaves in sResultItem replaces the start item text.
        Me.cbItemStartID.Text = SelectItem.sResultItem

        SelectItem.Dispose()
        SelectItem = Nothing
    End Sub

    Private Sub btnEndItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEndItem.Click
        On Error Resume Next
        If CheckedkIsItems() = False Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Dim frm1 As New frmSelectItem
        frm1.ShowDialog()
        Me.Cursor = Cursors.Default
        Me.cbItemEndID.Text = frm1.sResultItem
        frm1.Dispose()
        frm1 = Nothing

    End Sub

    Private Sub cbItemEndID_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbItemEndID.KeyDown
        ' F7 opens the same picker as the end-item button.
        If e.KeyCode = Keys.F7 Then
            Call btnEndItem_Click(sender, e)
        End If
    End Sub

    Private Sub cbItemStartID_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbItemStartID.GotFocus, cbItemEndID.GotFocus
        ' Both item boxes share this handler and pass the focused box's Tag as an Integer.
        Call getcbAcctGotFocus(Me.cbItemStartID, Me.cbItemEndID, CInt(CType(sender, System.Windows.Forms.ComboBox).Tag))
    End Sub

    Private Sub cbItemstartID_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbItemStartID.KeyDown
        If e.KeyCode = Keys.F7 Then
            Call btnStartItem_Click(sender, e)
        End If
    End Sub

    Private Sub NumUpDoYear1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoYear1.ValueChanged
        ' Raising the end year to match fires NumUpDoYear2_ValueChanged; otherwise the periods are
        ' checked directly.
        If Decimal.ToInt32(Me.NumUpDoYear1.Value) > Decimal.ToInt32(Me.NumUpDoYear2.Value) Then Me.NumUpDoYear2.Value = Me.NumUpDoYear1.Value Else NumUpDoPeriod1_ValueChanged(sender, e)
    End Sub

    Private Sub NumUpDoYear2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoYear2.ValueChanged
        mStartPeriod = Me.NumUpDoPeriod1.Value
        mEndPeriod = Me.NumUpDoPeriod2.Value
        ' Periods are padded to two digits so that year and period join into one comparable
        ' number: year 2 with period 3 gives 203, which correctly exceeds year 1 with period 12
        ' (112), whereas unpadded 23 would not.
        If mStartPeriod.Length < 2 Then mStartPeriod = "0" & mStartPeriod
        If mEndPeriod.Length < 2 Then mEndPeriod = "0" & mEndPeriod
        ' Pulling the start year down fires NumUpDoYear1_ValueChanged, which then checks the
        ' periods, so this handler stops here.
        If Decimal.ToInt32(Me.NumUpDoYear2.Value) < Decimal.ToInt32(Me.NumUpDoYear1.Value) Then Me.NumUpDoYear1.Value = Me.NumUpDoYear2.Value : Exit Sub
        ' When the years are equal and the end period is earlier, the start period is moved down
        ' to the end period.
        If Decimal.ToInt32(CDec(Me.NumUpDoYear2.Value & mEndPeriod)) < Decimal.ToInt32(CDec(Me.NumUpDoYear1.Value & mStartPeriod)) Then Me.NumUpDoPeriod1.Value = Me.NumUpDoPeriod2.Value
    End Sub

    Private Sub NumUpDoPeriod1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoPeriod1.ValueChanged
        mStartPeriod = Me.NumUpDoPeriod1.Value
        mEndPeriod = Me.NumUpDoPeriod2.Value
        If mStartPeriod.Length < 2 Then mStartPeriod = "0" & mStartPeriod
        If mEndPeriod.Length < 2 Then mEndPeriod = "0" & mEndPeriod
        ' A start later than the end drags the end period up to the start period.
        If Decimal.ToInt32(CDec(Me.NumUpDoYear1.Value & mStartPeriod)) > Decimal.ToInt32(CDec(Me.NumUpDoYear2.Value & mEndPeriod)) Then Me.NumUpDoPeriod2.Value = Me.NumUpDoPeriod1.Value
    End Sub

    Private Sub NumUpDoPeriod2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoPeriod2.ValueChanged
        mStartPeriod = Me.NumUpDoPeriod1.Value
        mEndPeriod = Me.NumUpDoPeriod2.Value
        If mStartPeriod.Length < 2 Then mStartPeriod = "0" & mStartPeriod
        If mEndPeriod.Length < 2 Then mEndPeriod = "0" & mEndPeriod
        ' An end earlier than the start drags the start period down to the end period.
        If Decimal.ToInt32(CDec(Me.NumUpDoYear2.Value & mEndPeriod)) < Decimal.ToInt32(CDec(Me.NumUpDoYear1.Value & mStartPeriod)) Then Me.NumUpDoPeriod1.Value = Me.NumUpDoPeriod2.Value
    End Sub
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        On Error Resume Next
        ' The editor receives this dialog as its argument.
        Dim Eedit As New FrmEditMCLdg(Me)
        Eedit.ShowDialog()
        Eedit = Nothing
    End Sub

    Private Sub TreVldg_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreVldg.AfterSelect
        On Error Resume Next
        ' Records the selected ledger's row index in dtMclFlt for the caller.
        ActiveRecord = CInt(e.Node.Tag)
    End Sub

    Private Sub TreVldg_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreVldg.DoubleClick
        On Error Resume Next
        ' Double-clicking a ledger behaves like pressing OK.
        Call btnEnter_Click(sender, e)
    End Sub

End Class
