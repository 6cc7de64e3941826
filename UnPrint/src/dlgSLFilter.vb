''' <summary>
''' Collects the filter choices for a ledger report: currency, item class and item range, account
''' range, level range and a start/end year and period. On the first Load it fills the lists through
''' GLApp and sets up the year and period spinners. The ValueChanged handlers keep the start year
''' and period from passing the end, and one change can set off the next. OK copies the check boxes
''' into backing fields that the s-prefixed properties expose. Cancel leaves those fields as they
''' were.
''' </summary>
Public Class dlgSLFilter
#Region " Windows Form Designer generated code "

    Public Sub New(ByVal FrmNameTemp As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        mFrmName = FrmNameTemp
    End Sub

#End Region

    Private chkShowAcctID2_ As Boolean
    ''' <summary>
    ''' While True, Load fills the currency and item class lists and sets up the period spinners,
    ''' then clears it. A caller can set FirstLoadSlFilter back to True so the next Load fills them
    ''' again.
    ''' </summary>
    Private m_FirstLoadSlFilter As Boolean = True
    Private mFrmName As String = String.Empty

    ''' <summary>
    ''' These fields change only when OK is pressed or a property is set. Setting a property does
    ''' not change its check box.
    ''' </summary>
    Private chkOnlyShowDC_ As Boolean
    Private chkDisplayMoney_ As Boolean
    Private chkShowItem_ As Boolean
    Private chkShowBal0_ As Boolean
    Private chkShowSubAcct_ As Boolean


    Private Sub dlgSLFilter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If (Me.m_FirstLoadSlFilter) Then
            Me.m_FirstLoadSlFilter = False
            GLApp.FillCyList(cbCury, True, True)
            GLApp.FillItemClassList(cbItemClass, 0)
            InitializeYearPeriod(NumUpDoPeriod1, NumUpDoPeriod2, NumUpDoYear1, NumUpDoYear2, 0)
        End If
        ' The caption comes from the constructor argument and is set on every Load, not just the
        ' first.
        Me.Text = mFrmName
    End Sub

    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butexit.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub btnLookStartAcct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLookStartAcct.Click
        Me.Cursor = Cursors.WaitCursor
        GLApp.CallFrmAccount()
        Me.Cursor = Cursors.Default
        ' ResultAccountID is read after the account lookup returns, so the combo gets whatever
        ' value that lookup leaves behind.
        cbStartAcct.Text = ResultAccountID
    End Sub

    Private Sub btnLookEndAcct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLookEndAcct.Click
        Me.Cursor = Cursors.WaitCursor
        GLApp.CallFrmAccount()
        Me.Cursor = Cursors.Default
        cbEndAcct.Text = ResultAccountID
    End Sub

    ''' <summary>
    ''' The check box states are copied only here. After Cancel, the properties still return the
    ''' last confirmed choices.
    ''' </summary>
    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        chkOnlyShowDC_ = chkOnlyShowDC.Checked
        chkDisplayMoney_ = chkDisplayMoney.Checked
        chkShowAcctID2_ = chkShowAcctID2.Checked
        chkShowItem_ = chkShowItem.Checked
        chkShowBal0_ = chkShowBal0.Checked
        chkShowSubAcct_ = chkShowSubAcct.Checked
        DialogResult = DialogResult.OK
    End Sub

    Public Property FirstLoadSlFilter() As Boolean
        Get
            Return Me.m_FirstLoadSlFilter
        End Get
        Set(ByVal Value As Boolean)
            Me.m_FirstLoadSlFilter = Value
        End Set
    End Property

    Public Property schkDisplayMoney() As Boolean
        Get
            Return chkDisplayMoney_
        End Get
        Set(ByVal Value As Boolean)
            chkDisplayMoney_ = Value
        End Set
    End Property
    Public Property schkShowSubAcct() As Boolean
        Get
            Return chkShowSubAcct_
        End Get
        Set(ByVal Value As Boolean)
            chkShowSubAcct_ = Value
        End Set
    End Property
    Public Property schkOnlyShowDC() As Boolean
        Get
            Return chkOnlyShowDC_
        End Get
        Set(ByVal Value As Boolean)
            chkOnlyShowDC_ = Value
        End Set
    End Property
    Public Property schkShowBal0() As Boolean
        Get
            Return chkShowBal0_
        End Get
        Set(ByVal Value As Boolean)
            chkShowBal0_ = Value
        End Set
    End Property
    Public Property schkShowAcctID2() As Boolean
        Get
            Return chkShowAcctID2_
        End Get
        Set(ByVal Value As Boolean)
            chkShowAcctID2_ = Value
        End Set
    End Property
    Public Property schkShowItem() As Boolean
        Get
            Return chkShowItem_
        End Get
        Set(ByVal Value As Boolean)
            chkShowItem_ = Value
        End Set
    End Property

    ''' <summary>
    ''' One handler serves both account combos. The helper gets both boxes and the focused box's
    ''' Tag, so it can tell start from end.
    ''' </summary>
    Private Sub cbStartAcct_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbStartAcct.GotFocus, cbEndAcct.GotFocus
        getcbAcctGotFocus(cbStartAcct, cbEndAcct, CType(sender, ComboBox).Tag)
    End Sub

    ''' <summary>
    ''' Both level spinners share this handler and pass the changed spinner's Tag, so the helper
    ''' knows which end moved.
    ''' </summary>
    Private Sub NumUpDoLevenl1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumUpDoLevenl1.ValueChanged, NumUpDoLevenl2.ValueChanged
        getNumUpDoLevenlValueChanged(NumUpDoLevenl1, NumUpDoLevenl2, CType(sender, NumericUpDown).Tag)
    End Sub

    Private Sub cbEndAcct_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbEndAcct.KeyDown
        ' F7 opens the same lookup as the button. The KeyEventArgs is passed through as the
        ' click's EventArgs.
        If e.KeyCode = Keys.F7 Then _
        Call btnLookEndAcct_Click(sender, e)
    End Sub

    Private Sub cbStartAcct_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbStartAcct.KeyDown
        If e.KeyCode = Keys.F7 Then _
        Call btnLookStartAcct_Click(sender, e)
    End Sub

    ''' <summary>
    ''' The level range spinners and their label are enabled only while this option is checked.
    ''' </summary>
    Private Sub rbtLevenl_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtLevenl.CheckedChanged
        Dim bEnabled As Boolean = False
        If rbtLevenl.Checked = True Then
            bEnabled = True
        End If
        NumUpDoLevenl1.Enabled = bEnabled
        labto.Enabled = bEnabled
        NumUpDoLevenl2.Enabled = bEnabled
    End Sub

    Private Sub chkShowItem_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowItem.CheckedChanged
        Dim bEnabled As Boolean
        bEnabled = False
        If chkShowItem.Checked Then
            bEnabled = True
        Else
            ' Unchecking selects the item class entry that starts with this text. If FindString
            ' finds nothing, it returns -1 and the selection is cleared. Both item IDs are emptied
            ' as well, so no stale item range is left behind.
            cbItemClass.SelectedIndex = cbItemClass.FindString("所有类别多核算")
            cbItemStartID.Text = ""
            cbItemEndID.Text = ""
        End If
        cbItemClass.Enabled = bEnabled
        cbItemStartID.Enabled = bEnabled
        cbItemEndID.Enabled = bEnabled
        btnStartItem.Enabled = bEnabled
        btnEndItem.Enabled = bEnabled
    End Sub

    Private Sub btnStartItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartItem.Click
        On Error Resume Next '必填
        Dim objSelctItem As frmSelectItem
        ' If GLApp.CheckedkIsItems is False, the picker is never opened and the start ID is left
        ' unchanged.
        If Not GLApp.CheckedkIsItems Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        objSelctItem = New frmSelectItem
        objSelctItem.ShowDialog()
        Me.Cursor = Cursors.Default
        ' The picked item is read after the dialog closes, however it was closed, and the form is
        ' disposed only after that.
        cbItemStartID.Text = objSelctItem.sResultItem
        objSelctItem.Dispose()
        objSelctItem = Nothing
    End Sub

    Private Sub btnEndItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEndItem.Click
        On Error Resume Next '必填
        Dim objSelctItem As frmSelectItem
        If Not GLApp.CheckedkIsItems Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        objSelctItem = New frmSelectItem
        objSelctItem.ShowDialog()
        Me.Cursor = Cursors.Default
        ' Works the same way as the start picker, but fills the end item ID.
        cbItemEndID.Text = objSelctItem.sResultItem
        objSelctItem.Dispose()
        objSelctItem = Nothing
    End Sub

    Private Sub cbItemEndID_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbItemEndID.KeyDown
        If e.KeyCode = Keys.F7 Then _
        Call btnEndItem_Click(sender, e)
    End Sub

    Private Sub cbItemStartID_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbItemEndID.GotFocus, cbItemStartID.GotFocus
        getcbAcctGotFocus(cbItemStartID, cbItemEndID, CType(sender, ComboBox).Tag)
    End Sub

    Private Sub cbItemstartID_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbItemStartID.KeyDown
        If e.KeyCode = Keys.F7 Then _
        Call btnStartItem_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Scratch values that every period and year handler overwrites. Each holds a period padded to
    ''' two digits for the combined year-period key.
    ''' </summary>
    Dim mStartPeriod As String = String.Empty
    Dim mEndPeriod As String = String.Empty

    Private Sub NumUpDoYear1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumUpDoYear1.ValueChanged
        ' Raising the start year above the end year drags the end year up. That raises
        ' NumUpDoYear2's ValueChanged, which then checks the periods.
        If Decimal.ToInt32(NumUpDoYear1.Value) > Decimal.ToInt32(NumUpDoYear2.Value) Then
            NumUpDoYear2.Value = NumUpDoYear1.Value
        End If
    End Sub
    Private Sub NumUpDoYear2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumUpDoYear2.ValueChanged
        mStartPeriod = NumUpDoPeriod1.Value
        mEndPeriod = NumUpDoPeriod2.Value
        ' Padding makes year plus period sort correctly. Start 2023/12 against end 2024/3 gives
        ' 202312 and 202403, so the range is in order. Without padding the end key would be 20243,
        ' which looks earlier than the start.
        If mStartPeriod.Length < 2 Then mStartPeriod = "0" & mStartPeriod
        If mEndPeriod.Length < 2 Then mEndPeriod = "0" & mEndPeriod
        ' A lower end year pulls the start year down. Then, if the start still lies past the end,
        ' the start period is pulled back to the end period.
        If Decimal.ToInt32(NumUpDoYear2.Value) < Decimal.ToInt32(NumUpDoYear1.Value) Then
            NumUpDoYear1.Value = NumUpDoYear2.Value
        End If
        If Decimal.ToInt32(CDec(CStr(NumUpDoYear2.Value) & mEndPeriod)) < Decimal.ToInt32(CDec(CStr(NumUpDoYear1.Value) & mStartPeriod)) Then
            ' For example, 2024/08 to 2024/05 gives 202405 < 202408, so the start period becomes
            ' 5. Setting it fires NumUpDoPeriod1's handler, which finds the range in order.
            NumUpDoPeriod1.Value = NumUpDoPeriod2.Value
        End If
    End Sub

    Private Sub NumUpDoPeriod1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumUpDoPeriod1.ValueChanged
        mStartPeriod = NumUpDoPeriod1.Value
        mEndPeriod = NumUpDoPeriod2.Value
        If mStartPeriod.Length < 2 Then mStartPeriod = "0" & mStartPeriod
        If mEndPeriod.Length < 2 Then mEndPeriod = "0" & mEndPeriod
        ' The years are kept in order elsewhere, so the two-digit periods mean this can fire only
        ' in the same year. For 2024/07 to 2024/04, 202407 > 202404, so the end period is raised
        ' to 7.
        If Decimal.ToInt32(CDec(CStr(NumUpDoYear1.Value) & mStartPeriod)) > Decimal.ToInt32(CDec(CStr(NumUpDoYear2.Value) & mEndPeriod)) Then
            NumUpDoPeriod2.Value = NumUpDoPeriod1.Value
        End If
    End Sub
    Private Sub NumUpDoPeriod2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumUpDoPeriod2.ValueChanged
        mStartPeriod = NumUpDoPeriod1.Value
        mEndPeriod = NumUpDoPeriod2.Value
        If mStartPeriod.Length < 2 Then mStartPeriod = "0" & mStartPeriod
        If mEndPeriod.Length < 2 Then mEndPeriod = "0" & mEndPeriod
        ' This mirrors the start-period check. Lowering the end period below the start in the same
        ' year pulls the start period down to match.
        If Decimal.ToInt32(CDec(CStr(NumUpDoYear2.Value) & mEndPeriod)) < Decimal.ToInt32(CDec(CStr(NumUpDoYear1.Value) & mStartPeriod)) Then _
             NumUpDoPeriod1.Value = NumUpDoPeriod2.Value
    End Sub
End Class
