''' <summary>
''' A modal filter dialog collects the query options for an item ledger: currency, item class, a
''' year/period range, account and item code ranges, and two display flags. The caller reads the
''' results from DialogResult and the schk* properties. On the first Load only, the lists and
''' year/period controls are filled, and FirstLoadISlFilter can be set back to True to repeat that
''' setup. F7 in a code combo runs the same lookup as its button. The four year/period ValueChanged
''' handlers keep start no later than end. When one handler changes another control's value, that
''' control's handler runs in turn, so a change can cascade until both ends agree.
''' </summary>
Public Class dlgItemSLFilter
    Private chkOnlyShowDC_ As Boolean
    Private chkShowBal0_ As Boolean
    ''' <summary>
    ''' Set False on the first Load so that later shows of the same instance keep the user's earlier
    ''' selections instead of refilling the controls.
    ''' </summary>
    Private m_FirstLoading As Boolean = True
    ''' <summary>
    ''' Scratch strings holding the periods padded to two digits, rebuilt in each period or year
    ''' handler before comparing.
    ''' </summary>
    Private mStartPeriod As String = String.Empty
    Private mEndPeriod As String = String.Empty
#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

#End Region
    Private Sub dlgItemSLFilter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If m_FirstLoading Then
            m_FirstLoading = False
            FillCyList(cbCury, True, False)
            FillItemClassList(cbItemClass, 1)
            InitializeYearPeriod(Me.NumUpDoPeriod1, Me.NumUpDoPeriod2, Me.NumUpDoYear1, Me.NumUpDoYear2, 0)
        End If
    End Sub
    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        ' The flags are copied before any validation, so the properties reflect the checkboxes
        ' even when the click exits early and the dialog stays open.
        chkOnlyShowDC_ = chkOnlyShowDC.Checked
        chkShowBal0_ = chkShowBal0.Checked
        ' An empty item class leaves DialogResult unset, so the dialog stays open with no message.
        If cbItemClass.Text = "" Then Exit Sub
        '科目代码可为空，但给个提示
        If Trim(cbEndAcct.Text) = "" Then
            ' The default button is No, so pressing Enter at the prompt keeps the dialog open for
            ' the user to enter an account.
            If MessageBox.Show("科目代码为空，可能导致查询时间较长。建议您录入科目代码，是否继续？", "信息提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
        End If
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butexit.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnLookStartAcct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLookStartAcct.Click
        ' The cursor is restored before the result is read. The code text is taken from
        ' ResultAccountID after CallFrmAccount returns.
        Me.Cursor = Cursors.WaitCursor
        CallFrmAccount()
        Me.Cursor = Cursors.Default
        cbStartAcct.Text = ResultAccountID
    End Sub

    Private Sub btnLookEndAcct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLookEndAcct.Click
        Me.Cursor = Cursors.WaitCursor
        CallFrmAccount()
        Me.Cursor = Cursors.Default
        cbEndAcct.Text = ResultAccountID
    End Sub

    Public Property FirstLoadISlFilter() As Boolean
        Get
            Return m_FirstLoading
        End Get
        Set(ByVal value As Boolean)
            m_FirstLoading = value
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
    Public Property schkOnlyShowDC() As Boolean
        Get
            Return chkOnlyShowDC_
        End Get
        Set(ByVal value As Boolean)
            chkOnlyShowDC_ = value
        End Set
    End Property

    Private Sub cbStartAcct_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbEndAcct.GotFocus, cbStartAcct.GotFocus
        ' Both account combos share this handler. Each one's Tag must convert to an integer, which
        ' is passed on to identify which combo received focus.
        getcbAcctGotFocus(cbStartAcct, cbEndAcct, CInt(CType(sender, Windows.Forms.ComboBox).Tag))
    End Sub

    Private Sub cbEndAcct_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbEndAcct.KeyDown
        If e.KeyCode = Keys.F7 Then
            btnLookEndAcct_Click(sender, e)
        End If
    End Sub

    Private Sub cbStartAcct_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbStartAcct.KeyDown
        If e.KeyCode = Keys.F7 Then
            btnLookStartAcct_Click(sender, e)
        End If
    End Sub

    Private Sub NumUpDoYear1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoYear1.ValueChanged
        If CType(NumUpDoYear1.Value, Integer) > CType(NumUpDoYear2.Value, Integer) Then
            ' Setting Year2 here raises NumUpDoYear2_ValueChanged, which also repairs the periods.
            ' Raising the start year therefore never needs its own period check.
            NumUpDoYear2.Value = NumUpDoYear1.Value
        End If
    End Sub

    Private Sub btnStartItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartItem.Click
        ' With On Error Resume Next, an error on any line skips to the next one, so the cursor
        ' reset and Dispose still run.
        On Error Resume Next
        If Not CheckedkIsItems() Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Dim frmItem As New frmSelectItem()
        frmItem.ShowDialog()
        Me.Cursor = Cursors.Default
        ' sResultItem is read before Dispose, because the dialog object must still be alive when
        ' its result is taken.
        cbItemStartID.Text = frmItem.sResultItem
        frmItem.Dispose()
        frmItem = Nothing
    End Sub

    Private Sub btnEndItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEndItem.Click
        On Error Resume Next
        If Not CheckedkIsItems() Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Dim frmItem As New frmSelectItem()
        frmItem.ShowDialog()
        Me.Cursor = Cursors.Default
        cbItemEndID.Text = frmItem.sResultItem
        frmItem.Dispose()
        frmItem = Nothing
    End Sub

    Private Sub cbItemEndID_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbItemEndID.KeyDown
        If e.KeyCode = Keys.F7 Then
            btnEndItem_Click(sender, e)
        End If
    End Sub

    Private Sub cbItemStartID_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbItemStartID.GotFocus, cbItemEndID.GotFocus
        getcbAcctGotFocus(cbItemStartID, cbItemEndID, CInt(CType(sender, Windows.Forms.ComboBox).Tag))
    End Sub

    Private Sub cbItemstartID_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbItemStartID.KeyDown
        If e.KeyCode = Keys.F7 Then
            btnStartItem_Click(sender, e)
        End If
    End Sub

    Private Sub NumUpDoYear2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoYear2.ValueChanged
        mStartPeriod = CStr(NumUpDoPeriod1.Value)
        mEndPeriod = CStr(NumUpDoPeriod2.Value)
        If mStartPeriod.Length < 2 Then mStartPeriod = "0" & mStartPeriod
        If mEndPeriod.Length < 2 Then mEndPeriod = "0" & mEndPeriod
        If CType(NumUpDoYear2.Value, Integer) < CType(NumUpDoYear1.Value, Integer) Then
            NumUpDoYear1.Value = NumUpDoYear2.Value
        End If
        ' Each value is the year followed by the period padded to two digits. For example, year 12
        ' with period 3 gives "1203", or 1203, and year 11 with period 9 gives 1109. Since 1109 <
        ' 1203, the end is earlier, so the start period is pulled down to the end period.
        If CType(CType(NumUpDoYear2.Value & mEndPeriod, Decimal), Integer) < CType(CType(NumUpDoYear1.Value & mStartPeriod, Decimal), Integer) Then
            NumUpDoPeriod1.Value = NumUpDoPeriod2.Value
        End If
    End Sub

    Private Sub NumUpDoPeriod1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoPeriod1.ValueChanged
        mStartPeriod = CStr(NumUpDoPeriod1.Value)
        mEndPeriod = CStr(NumUpDoPeriod2.Value)
        If mStartPeriod.Length < 2 Then mStartPeriod = "0" & mStartPeriod
        If mEndPeriod.Length < 2 Then mEndPeriod = "0" & mEndPeriod
        If CType(CType(NumUpDoYear1.Value & mStartPeriod, Decimal), Integer) > CType(CType(NumUpDoYear2.Value & mEndPeriod, Decimal), Integer) Then
            ' Pushing Period2 up raises NumUpDoPeriod2_ValueChanged. The combined values are now
            ' in order, so that handler changes nothing and the cascade stops.
            NumUpDoPeriod2.Value = NumUpDoPeriod1.Value
        End If
    End Sub

    Private Sub NumUpDoPeriod2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoPeriod2.ValueChanged
        mStartPeriod = CStr(NumUpDoPeriod1.Value)
        mEndPeriod = CStr(NumUpDoPeriod2.Value)
        If mStartPeriod.Length < 2 Then mStartPeriod = "0" & mStartPeriod
        If mEndPeriod.Length < 2 Then mEndPeriod = "0" & mEndPeriod
        If CType(CType(NumUpDoYear2.Value & mEndPeriod, Decimal), Integer) < CType(CType(NumUpDoYear1.Value & mStartPeriod, Decimal), Integer) Then
            ' Lowering an end period below the start pulls the start period down to match. This
            ' then raises NumUpDoPeriod1_ValueChanged, which finds the range in order.
            NumUpDoPeriod1.Value = NumUpDoPeriod2.Value
        End If
    End Sub
End Class
