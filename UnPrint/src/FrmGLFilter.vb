''' <summary>
''' Collects filter settings for a general-ledger report in a modal dialog: an account range, a
''' year-period range, a level range, a currency and four check options. The lookup buttons and F7
''' fill the account boxes. The ValueChanged handlers keep the start year-period at or before the
''' end year-period, and they chain into one another through the events they raise. When the user
''' confirms, the control values are copied into private fields. The caller then reads those fields
''' through the public properties.
''' </summary>
Public Class FrmGLFilter
    ''' <summary>
    ''' Makes the setup in Load run only once for each form instance, even if Load is raised again.
    ''' </summary>
    Dim m_FirstLoading As Boolean = True
    Private mStartPeriod As String = String.Empty, _
    mEndPeriod As String = String.Empty, _
    chkPrintByPage_ As Boolean, chkAmount_ As Boolean, chkShowBal0_ As Boolean, chkObj_ As Boolean, _
    Year1_ As Decimal, Year2_ As Decimal, Period1_ As Decimal, Period2_ As Decimal, _
    Levenl1_ As Decimal, Levenl2_ As Decimal
    Private mCury_ As String = String.Empty

    Private Sub FrmGLFilter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If m_FirstLoading Then
            m_FirstLoading = False
            FillCyList(cbCury, True, False)
            InitializeYearPeriod(NumUpDoPeriod1, NumUpDoPeriod2, NumUpDoYear1, NumUpDoYear2, 0)
        End If
    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnEnter.Click
        ' Snapshot every option into fields before setting DialogResult, because the caller reads
        ' the properties after the modal dialog closes, not the controls.
        chkAmount_ = chkAmount.Checked
        chkPrintByPage_ = chkPrintByPage.Checked
        chkShowBal0_ = chkShowBal0.Checked
        chkObj_ = chkObj.Checked
        Year1_ = NumUpDoYear1.Value
        Year2_ = NumUpDoYear2.Value
        Period1_ = NumUpDoPeriod1.Value
        Period2_ = NumUpDoPeriod2.Value
        Levenl1_ = NumUpDoLevenl1.Value
        Levenl2_ = NumUpDoLevenl2.Value
        mCury_ = cbCury.Text
        ' Setting DialogResult on a modal form closes it and returns OK to the caller of
        ' ShowDialog.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnLookStartAcct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnLookStartAcct.Click
        Me.Cursor = Cursors.WaitCursor
        CallFrmAccount()
        Me.Cursor = Cursors.Default
        ' ResultAccountID is read after CallFrmAccount returns, so the start box shows whatever
        ' that value holds at that point.
        cbStartAcct.Text = ResultAccountID
    End Sub

    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles Butexit.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnLookEndAcct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnLookEndAcct.Click
        Me.Cursor = Cursors.WaitCursor
        CallFrmAccount()
        Me.Cursor = Cursors.Default
        ' Same lookup as for the start account, but the result goes to the end box.
        cbEndAcct.Text = ResultAccountID
    End Sub

    ''' <summary>
    ''' The setters of these properties only change the backing field and never update a control,
    ''' and btnEnter_Click overwrites every field from the controls, so a preset value does not
    ''' survive a confirm.
    ''' </summary>
    Property sLevenl1() As Decimal
        Get
            Return Levenl1_
        End Get
        Set(ByVal Value As Decimal)
            Levenl1_ = Value
        End Set
    End Property

    Property sLevenl2() As Decimal
        Get
            Return Levenl2_
        End Get
        Set(ByVal Value As Decimal)
            Levenl2_ = Value
        End Set
    End Property

    Property sYear1() As Decimal
        Get
            Return Year1_
        End Get
        Set(ByVal Value As Decimal)
            Year1_ = Value
        End Set
    End Property

    Property sYear2() As Decimal
        Get
            Return Year2_
        End Get
        Set(ByVal Value As Decimal)
            Year2_ = Value
        End Set
    End Property

    Property sPeriod1() As Decimal
        Get
            Return Period1_
        End Get
        Set(ByVal Value As Decimal)
            Period1_ = Value
        End Set
    End Property

    Property sPeriod2() As Decimal
        Get
            Return Period2_
        End Get
        Set(ByVal Value As Decimal)
            Period2_ = Value
        End Set
    End Property

    Property sCury() As String
        Get
            Return mCury_
        End Get
        Set(ByVal Value As String)
            mCury_ = Value
        End Set
    End Property

    Property schkAmount() As Boolean
        Get
            Return chkAmount_
        End Get
        Set(ByVal Value As Boolean)
            chkAmount_ = Value
        End Set
    End Property

    Property schkPrintByPage() As Boolean
        Get
            Return chkPrintByPage_
        End Get
        Set(ByVal Value As Boolean)
            chkPrintByPage_ = Value
        End Set
    End Property

    Property schkShowBal0() As Boolean
        Get
            Return chkShowBal0_
        End Get
        Set(ByVal Value As Boolean)
            chkShowBal0_ = Value
        End Set
    End Property

    Property schkObj() As Boolean
        Get
        Return chkObj_
        End Get
        Set(ByVal Value As Boolean)
            chkObj_ = Value
        End Set
    End Property

    Private Sub NumUpDoLevenl1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles NumUpDoLevenl2.ValueChanged, NumUpDoLevenl1.ValueChanged
        ' One handler serves both level controls, and the sender's Tag tells the shared routine
        ' which of the two changed.
        getNumUpDoLevenlValueChanged(NumUpDoLevenl1, NumUpDoLevenl2, CType(sender, NumericUpDown).Tag)
    End Sub

	Private Sub cbStartAcct_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	 Handles cbStartAcct.GotFocus, cbEndAcct.GotFocus
		' Both account boxes share this handler, and the Tag of the focused box is passed on to
		' tell them apart.
		getcbAcctGotFocus(cbStartAcct, cbEndAcct, CType(sender, ComboBox).Tag)
	End Sub

	Private Sub cbEndAcct_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
	 Handles cbEndAcct.KeyDown
		' F7 runs the same lookup as the button beside the box.
		If e.KeyCode = Keys.F7 Then
			btnLookEndAcct_Click(sender, e)
		End If
	End Sub

	Private Sub cbStartAcct_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
	 Handles cbStartAcct.KeyDown
		If e.KeyCode = Keys.F7 Then
			btnLookStartAcct_Click(sender, e)
		End If
	End Sub

	Private Sub NumUpDoYear1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles NumUpDoYear1.ValueChanged
        ' Raising year 2 here fires NumUpDoYear2_ValueChanged, which then checks the periods. When
        ' the years are already in order, only the period order is checked.
        If Decimal.ToInt32(NumUpDoYear1.Value) > Decimal.ToInt32(NumUpDoYear2.Value) Then
            NumUpDoYear2.Value = NumUpDoYear1.Value
        Else
            NumUpDoPeriod1_ValueChanged(sender, e)
        End If
    End Sub

    Private Sub NumUpDoYear2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles NumUpDoYear2.ValueChanged
        ' Periods are padded to two digits so that year and period join into one sortable number.
        ' For example, year 11 with period 3 becomes "1103", which correctly exceeds year 10 with
        ' period 12, "1012". Unpadded, the first would be "113" and would wrongly sort first.
        mStartPeriod = NumUpDoPeriod1.Value
        mEndPeriod = NumUpDoPeriod2.Value
        If mStartPeriod.Length < 2 Then mStartPeriod = "0" & mStartPeriod
        If mEndPeriod.Length < 2 Then mEndPeriod = "0" & mEndPeriod
        ' Years are put in order first. Whenever the start year-period would come after the end,
        ' the start period is pulled down to the end period.
        If Decimal.ToInt32(NumUpDoYear2.Value) < Decimal.ToInt32(NumUpDoYear1.Value) Then
            If NumUpDoPeriod2.Value < NumUpDoPeriod1.Value Then NumUpDoPeriod1.Value = NumUpDoPeriod2.Value
            ' This assignment fires NumUpDoYear1_ValueChanged, which finds the years equal and
            ' falls through to the period check.
            NumUpDoYear1.Value = NumUpDoYear2.Value
        ElseIf Decimal.ToInt32(CType(NumUpDoYear2.Value & mEndPeriod, Decimal)) < Decimal.ToInt32(CType(NumUpDoYear1.Value & mStartPeriod, Decimal)) Then
            NumUpDoPeriod1.Value = NumUpDoPeriod2.Value
        End If
    End Sub

    Private Sub NumUpDoPeriod1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles NumUpDoPeriod1.ValueChanged
        mStartPeriod = NumUpDoPeriod1.Value
        mEndPeriod = NumUpDoPeriod2.Value
        If mStartPeriod.Length < 2 Then mStartPeriod = "0" & mStartPeriod
        If mEndPeriod.Length < 2 Then mEndPeriod = "0" & mEndPeriod
        ' With year 10 and start period 5 (1005) against year 10 and end period 3 (1003), the end
        ' period is raised to 5. That change fires NumUpDoPeriod2_ValueChanged, which then finds
        ' the range in order and stops.
        If Decimal.ToInt32(CType(NumUpDoYear1.Value & mStartPeriod, Decimal)) > Decimal.ToInt32(CType(NumUpDoYear2.Value & mEndPeriod, Decimal)) Then
            NumUpDoPeriod2.Value = NumUpDoPeriod1.Value
        End If

    End Sub

    Private Sub NumUpDoPeriod2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles NumUpDoPeriod2.ValueChanged
        mStartPeriod = NumUpDoPeriod1.Value
        mEndPeriod = NumUpDoPeriod2.Value
        If mStartPeriod.Length < 2 Then mStartPeriod = "0" & mStartPeriod
        If mEndPeriod.Length < 2 Then mEndPeriod = "0" & mEndPeriod
        ' This mirrors the start-period check from the other side: a lower end pulls the start
        ' period down rather than pushing the end up.
        If Decimal.ToInt32(CType(NumUpDoYear2.Value & mEndPeriod, Decimal)) < Decimal.ToInt32(CType(NumUpDoYear1.Value & mStartPeriod, Decimal)) Then
            NumUpDoPeriod1.Value = NumUpDoPeriod2.Value
        End If
    End Sub

End Class
