''' <summary>
''' Collects report filter settings: a year and period range, a currency, an item class, display
''' options, and start and end account and item codes picked through lookup forms. Load fills the
''' currency and item class lists and sets up the year and period spinners once per instance. The
''' four year and period ValueChanged handlers call one another, and trigger one another by setting
''' values, to keep the start from coming after the end. The start and end are each read as the year
''' followed by a two-digit period. The OK button copies control values into private fields that the
''' public properties expose, so a caller reads them after the dialog returns OK.
''' </summary>
Public Class dlgItemGenFilter

    Private chkOnlyShowDC_ As Boolean
    Private chkItemShow_ As Boolean
    Private chkShowBal0_ As Boolean
    Private chkPrintByPage_ As Boolean
    Private Year1_ As Decimal
    Private Year2_ As Decimal
    Private Period1_ As Decimal
    Private Period2_ As Decimal
    Private mCury_ As String = String.Empty
    ''' <summary>
    ''' Shared scratch strings that each year and period handler fills before it compares. Nested
    ''' handler calls overwrite them.
    ''' </summary>
    Private mStartPeriod As String = String.Empty
    Private mEndPeriod As String = String.Empty

    ''' <summary>
    ''' Cleared on the first Load so the list filling and year/period setup run once per instance.
    ''' </summary>
    Private m_FirstLoading As Boolean = True

    Private Sub dlgItemGenFilter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If m_FirstLoading Then
            m_FirstLoading = False
            FillCyList(cbCury, True, False)
            ' 初始化项目类别
            FillItemClassList(cbItemClass, 1)

            InitializeYearPeriod(NumUpDoPeriod1, NumUpDoPeriod2, NumUpDoYear1, NumUpDoYear2, 0)
        End If
    End Sub

    ''' <summary>
    ''' Every value is copied before the item class check. An empty item class therefore leaves the
    ''' fields updated while DialogResult stays unset, so a modal dialog stays open. The account and
    ''' item code boxes are not copied here.
    ''' </summary>
    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        Year1_ = NumUpDoYear1.Value
        Year2_ = NumUpDoYear2.Value
        Period1_ = NumUpDoPeriod1.Value
        Period2_ = NumUpDoPeriod2.Value
        mCury_ = cbCury.Text
        chkOnlyShowDC_ = chkOnlyShowDC.Checked
        chkItemShow_ = chkItemShow.Checked
        chkShowBal0_ = chkShowBal0.Checked
        chkPrintByPage_ = chkPrintByPage.Checked

        If Me.cbItemClass.Text = "" Then Exit Sub

        ' Setting OK closes a modal dialog, after which the caller reads the properties below.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butexit.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnLookStartAcct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLookStartAcct.Click
        ' The wait cursor covers the account lookup. ResultAccountID is read only after
        ' GLApp.CallFrmAccount returns, and whatever it holds goes into the box.
        Me.Cursor = Cursors.WaitCursor
        GLApp.CallFrmAccount()
        Me.Cursor = Cursors.Default
        cbStartAcct.Text = ResultAccountID
    End Sub

    Private Sub btnLookEndAcct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLookEndAcct.Click
        Me.Cursor = Cursors.WaitCursor
        GLApp.CallFrmAccount()
        Me.Cursor = Cursors.Default
        cbEndAcct.Text = ResultAccountID
    End Sub

    ''' <summary>
    ''' The setters here and below only write the backing field. They do not move any control, and
    ''' the next OK click overwrites the value.
    ''' </summary>
    Public Property sYear1() As Decimal
        Get
            Return Year1_
        End Get
        Set(ByVal Value As Decimal)
            Year1_ = Value
        End Set
    End Property

    Public Property sYear2() As Decimal
        Get
            Return Year2_
        End Get
        Set(ByVal Value As Decimal)
            Year2_ = Value
        End Set
    End Property

    Public Property sPeriod1() As Decimal
        Get
            Return Period1_
        End Get
        Set(ByVal Value As Decimal)
            Period1_ = Value
        End Set
    End Property

    Public Property sPeriod2() As Decimal
        Get
            Return Period2_
        End Get
        Set(ByVal Value As Decimal)
            Period2_ = Value
        End Set
    End Property
    Public Property sCury() As String
        Get
            Return mCury_
        End Get
        Set(ByVal Value As String)
            mCury_ = Value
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
    Public Property schkItemShow() As Boolean
        Get
            Return chkItemShow_
        End Get
        Set(ByVal Value As Boolean)
            chkItemShow_ = Value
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
    Public Property schkPrintByPage() As Boolean
        Get
            Return chkPrintByPage_
        End Get
        Set(ByVal Value As Boolean)
            chkPrintByPage_ = Value
        End Set
    End Property

    Private Sub NumUpDoLevenl1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumUpDoLevenl2.ValueChanged, NumUpDoLevenl1.ValueChanged
        ' One handler serves both level spinners. The sender's Tag goes through CInt, so each
        ' spinner's Tag must convert to Integer or this throws.
        getNumUpDoLevenlValueChanged(NumUpDoLevenl1, NumUpDoLevenl2, CInt(CType(sender, NumericUpDown).Tag))
    End Sub

    Private Sub cbStartAcct_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbEndAcct.GotFocus, cbStartAcct.GotFocus
        ' Both account boxes go to the shared helper, along with the focused box's Tag converted
        ' to Integer.
        getcbAcctGotFocus(cbStartAcct, cbEndAcct, CInt(CType(sender, ComboBox).Tag))
    End Sub
    Private Sub cbEndAcct_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbEndAcct.KeyDown
        If e.KeyCode = Keys.F7 Then
            ' F7 runs the lookup by calling the button handler directly.
            btnLookEndAcct_Click(sender, e)
        End If
    End Sub

    Private Sub cbStartAcct_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbStartAcct.KeyDown
        If e.KeyCode = Keys.F7 Then
            btnLookStartAcct_Click(sender, e)
        End If
    End Sub

    Private Sub NumUpDoYear1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumUpDoYear1.ValueChanged
        ' Raising Year2 to match fires NumUpDoYear2_ValueChanged, which compares the periods once
        ' the years are equal. Otherwise no spinner changed, so the period check is called
        ' directly. For example, year 2024 over 2023 sets Year2 to 2024; with periods 5 and 3 that
        ' handler then sets Period1 to 3.
        If Decimal.ToInt32(Me.NumUpDoYear1.Value) > Decimal.ToInt32(Me.NumUpDoYear2.Value) Then
            Me.NumUpDoYear2.Value = Me.NumUpDoYear1.Value
        Else
            NumUpDoPeriod1_ValueChanged(sender, e)
        End If
    End Sub

    Private Sub btnStartItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStartItem.Click
        ' Any runtime error moves on to the next statement, so later steps such as restoring the
        ' cursor still run.
        On Error Resume Next
        ' When CheckedkIsItems returns False, no dialog opens and the box keeps its text.
        If Not CheckedkIsItems() Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Dim dlg As New frmSelectItem    '  选择项目代码
        dlg.ShowDialog()
        Me.Cursor = Cursors.Default
        ' sResultItem is read before Dispose because the dialog is released right after.
        Me.cbItemStartID.Text = dlg.sResultItem
        dlg.Dispose()
        dlg = Nothing
    End Sub

    Private Sub btnEndItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEndItem.Click
        ' Same flow as btnStartItem_Click, but it fills the end code box.
        On Error Resume Next
        If Not CheckedkIsItems() Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Dim dlg As New frmSelectItem    '  选择项目代码
        dlg.ShowDialog()
        Me.Cursor = Cursors.Default
        Me.cbItemEndID.Text = dlg.sResultItem
        dlg.Dispose()
        dlg = Nothing
    End Sub

    Private Sub cbItemEndID_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbItemEndID.KeyDown
        If e.KeyCode = Keys.F7 Then
            btnEndItem_Click(sender, e)
        End If
    End Sub

    Private Sub cbItemStartID_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbItemStartID.GotFocus, cbItemEndID.GotFocus
        ' The item code boxes reuse the account focus helper with their own pair.
        getcbAcctGotFocus(cbItemStartID, cbItemEndID, CInt(CType(sender, ComboBox).Tag))
    End Sub

    Private Sub cbItemstartID_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbItemStartID.KeyDown
        If e.KeyCode = Keys.F7 Then
            btnStartItem_Click(sender, e)
        End If
    End Sub

    Private Sub NumUpDoYear2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumUpDoYear2.ValueChanged
        mStartPeriod = CStr(Me.NumUpDoPeriod1.Value)
        mEndPeriod = CStr(Me.NumUpDoPeriod2.Value)
        ' Padding to two digits lets year and period join into one comparable number. For example,
        ' 2023 with period 3 gives "202303", which is less than "202311".
        If mStartPeriod.Length < 2 Then mStartPeriod = "0" & mStartPeriod
        If mEndPeriod.Length < 2 Then mEndPeriod = "0" & mEndPeriod

        ' The year is checked first. The periods are then pulled into line so the end comes on
        ' or after the start.
        If Decimal.ToInt32(Me.NumUpDoYear2.Value) < Decimal.ToInt32(Me.NumUpDoYear1.Value) Then
            ' Lowering Year1 fires its own handler, which runs the period check.
            ' NumUpDoPeriod2_ValueChanged is then called directly to pull Period1 down if needed.
            Me.NumUpDoYear1.Value = Me.NumUpDoYear2.Value
            NumUpDoPeriod2_ValueChanged(sender, e)
        ElseIf Decimal.ToInt32(CDec(CStr(Me.NumUpDoYear2.Value) & mEndPeriod)) < Decimal.ToInt32(CDec(CStr(Me.NumUpDoYear1.Value) & mStartPeriod)) Then
            Me.NumUpDoPeriod1.Value = Me.NumUpDoPeriod2.Value
        End If
    End Sub

    Private Sub NumUpDoPeriod1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumUpDoPeriod1.ValueChanged
        mStartPeriod = CStr(Me.NumUpDoPeriod1.Value)
        mEndPeriod = CStr(Me.NumUpDoPeriod2.Value)
        If mStartPeriod.Length < 2 Then mStartPeriod = "0" & mStartPeriod
        If mEndPeriod.Length < 2 Then mEndPeriod = "0" & mEndPeriod

        ' With Year1 below Year2, the joined start stays below the joined end, because periods
        ' have two digits. Only equal years can trigger this. For example, with both years at
        ' 2023, start 202308 against end 202305 sets Period2 to 8, which fires
        ' NumUpDoPeriod2_ValueChanged and finds them equal.
        If Decimal.ToInt32(CDec(CStr(Me.NumUpDoYear1.Value) & mStartPeriod)) > Decimal.ToInt32(CDec(CStr(Me.NumUpDoYear2.Value) & mEndPeriod)) Then
            Me.NumUpDoPeriod2.Value = Me.NumUpDoPeriod1.Value
        End If
    End Sub

    Private Sub NumUpDoPeriod2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumUpDoPeriod2.ValueChanged
        mStartPeriod = CStr(Me.NumUpDoPeriod1.Value)
        mEndPeriod = CStr(Me.NumUpDoPeriod2.Value)
        If mStartPeriod.Length < 2 Then mStartPeriod = "0" & mStartPeriod
        If mEndPeriod.Length < 2 Then mEndPeriod = "0" & mEndPeriod

        ' This mirrors NumUpDoPeriod1_ValueChanged from the end side. With equal years, setting
        ' Period2 to 2 while Period1 is 6 pulls Period1 down to 2.
        If Decimal.ToInt32(CDec(CStr(Me.NumUpDoYear2.Value) & mEndPeriod)) < Decimal.ToInt32(CDec(CStr(Me.NumUpDoYear1.Value) & mStartPeriod)) Then
            Me.NumUpDoPeriod1.Value = Me.NumUpDoPeriod2.Value
        End If
    End Sub
End Class
