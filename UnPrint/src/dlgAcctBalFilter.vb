''' <summary>
''' Collects filter settings for an account balance report: an optional start and end account,
''' chosen by typing or through a lookup opened by the buttons or F7, plus a currency, a start and
''' end year/period, two level bounds and a detail checkbox. The year and period spin boxes re-check
''' each other on every change so the start year/period never passes the end. The OK button copies
''' the levels, currency and checkbox into private fields that the public properties expose, then
''' returns OK. Cancel returns without copying, so the properties keep their earlier values.
''' </summary>
Public Class dlgAcctBalFilter
    Dim m_FirstLoading As Boolean = True                                                                    'm_FirstLoading             bool                    窗体初次装入
    Dim chkObj_ As Boolean                                                                                  'chkObj_                   bool                    是否显示核算明细标识
    Dim mStartPeriod As String = String.Empty                                                               'mStartPeriod              字符串变量              起始期
    Dim mEndPeriod As String = String.Empty                                                                 'mEndPeriod                字符串变量              终止期
    ''' <summary>
    ''' Hold the two level bounds and the currency confirmed by OK; callers may also preset them
    ''' through the properties.
    ''' </summary>
    Dim Levenl1_, Levenl2_ As Decimal
    Dim mCury_ As String = String.Empty
    Private Sub dlgAcctBalFilter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If m_FirstLoading Then                                                                              '初始化窗体，装入币别列表和会计年度期间
            ' The flag is cleared first so the list fill and year/period setup run only once, even
            ' if Load fires again.
            m_FirstLoading = False
            GLApp.FillCyList(cbCury, True, False)
            Utility.InitializeYearPeriod(NumUpDoPeriod1, NumUpDoPeriod2, NumUpDoYear1, NumUpDoYear2, 0)
        End If
    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        ' The values are copied only here, so the properties report nothing entered by the user
        ' after a Cancel.
        chkObj_ = chkObj.Checked                                                                                        '是否显示核实明细
        Levenl1_ = NumUpDoLevenl1.Value
        Levenl2_ = NumUpDoLevenl2.Value
        mCury_ = cbCury.Text
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butexit.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub btnLookStartAcct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLookStartAcct.Click
        Me.Cursor = Cursors.WaitCursor
        GLApp.CallFrmAccount()
        Me.Cursor = Cursors.Default
        ' The account is read from the shared Utility.ResultAccountID after the lookup call
        ' returns, so that call must finish before this line.
        cbStartAcct.Text = Utility.ResultAccountID
    End Sub

    Private Sub btnLookEndAcct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLookEndAcct.Click
        Me.Cursor = Cursors.WaitCursor
        GLApp.CallFrmAccount()
        Me.Cursor = Cursors.Default
        cbEndAcct.Text = Utility.ResultAccountID
    End Sub

    ''' <summary>
    ''' The setter changes only the backing field, not the spin box, and the next OK overwrites it.
    ''' </summary>
    Public Property sLevenl1() As System.Decimal
        Get
            sLevenl1 = Levenl1_
        End Get
        Set(ByVal Value As Decimal)
            Levenl1_ = Value
        End Set
    End Property

    Public Property sLevenl2() As System.Decimal
        Get
            sLevenl2 = Levenl2_
        End Get
        Set(ByVal Value As Decimal)
            Levenl2_ = Value
        End Set
    End Property

    Public Property sCury() As System.String
        Get
            sCury = mCury_
        End Get
        Set(ByVal value As System.String)
            mCury_ = value
        End Set
    End Property

    Public Property schkObj() As Boolean
        Get
            schkObj = Me.chkObj_
        End Get
        Set(ByVal Value As Boolean)
            chkObj_ = Value
        End Set
    End Property


    Private Sub NumUpDoLevenl1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoLevenl1.ValueChanged, NumUpDoLevenl2.ValueChanged
        ' Both level boxes share this handler, and the sender's Tag, converted to Integer, tells
        ' the helper which box changed, so each Tag must hold a number.
        Utility.getNumUpDoLevenlValueChanged(NumUpDoLevenl1, NumUpDoLevenl2, CInt(CType(sender, System.Windows.Forms.NumericUpDown).Tag))
    End Sub

    Private Sub cbStartAcct_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbStartAcct.GotFocus, cbEndAcct.GotFocus
        ' Both account boxes share this handler, and the Tag says which box gained focus.
        Utility.getcbAcctGotFocus(cbStartAcct, cbEndAcct, CInt(CType(sender, System.Windows.Forms.ComboBox).Tag))
    End Sub

    Private Sub cbEndAcct_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbEndAcct.KeyDown
        ' F7 opens the same account lookup as the button beside this box.
        If e.KeyCode = Keys.F7 Then
            btnLookEndAcct_Click(sender, e)
        End If
    End Sub


    Private Sub cbStartAcct_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbStartAcct.KeyDown
        If e.KeyCode = Keys.F7 Then
            btnLookStartAcct_Click(sender, e)
        End If
    End Sub

    Private Sub NumUpDoYear1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoYear1.ValueChanged
        ' Raising the end year fires the end-year handler, which then checks the periods.
        If Decimal.ToInt32(NumUpDoYear1.Value) > Decimal.ToInt32(NumUpDoYear2.Value) Then
            NumUpDoYear2.Value = NumUpDoYear1.Value
        Else
            ' Equal or earlier start year: check the periods against the current years. This also
            ' runs when the end year handler pulls the start year down.
            NumUpDoPeriod1_ValueChanged(sender, e)
        End If
    End Sub

    Private Sub NumUpDoYear2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoYear2.ValueChanged
        mStartPeriod = CStr(NumUpDoPeriod1.Value)  '获得起始期的会计期间
        mEndPeriod = CStr(NumUpDoPeriod2.Value)    '获得终止期的会计期间
        ' Periods are padded to two digits so that year & period forms a number that orders
        ' correctly. Year 2023 period 3 with year 2022 period 12 gives 202303 > 202212, but
        ' unpadded it would give 20233 < 202212.
        If mStartPeriod.Length < 2 Then
            mStartPeriod = "0" & mStartPeriod
        End If

        If mEndPeriod.Length < 2 Then
            mEndPeriod = "0" & mEndPeriod
        End If
        ' Pulling the start year down fires the start-year handler; the years are then equal, so
        ' it runs the period check.
        If Decimal.ToInt32(NumUpDoYear2.Value) < Decimal.ToInt32(NumUpDoYear1.Value) Then
            NumUpDoYear1.Value = NumUpDoYear2.Value
        ElseIf Decimal.ToInt32(CDec(CType(NumUpDoYear2.Value, String) & mEndPeriod)) < Decimal.ToInt32(CDec(CType(NumUpDoYear1.Value, String) & mStartPeriod)) Then
            NumUpDoPeriod1.Value = NumUpDoPeriod2.Value
        End If
    End Sub

    Private Sub NumUpDoPeriod1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoPeriod1.ValueChanged
        mStartPeriod = CStr(NumUpDoPeriod1.Value)  '获得起始期的会计期间
        mEndPeriod = CStr(NumUpDoPeriod2.Value)    '获得终止期的会计期间
        If mStartPeriod.Length < 2 Then
            mStartPeriod = "0" & mStartPeriod
        End If

        If mEndPeriod.Length < 2 Then
            mEndPeriod = "0" & mEndPeriod
        End If

        ' Example: both years 2023, start period 5, end period 3 gives 202305 > 202303, so the end
        ' period rises to 5. Changing it fires the end-period handler, which finds the order now
        ' valid.
        If Decimal.ToInt32(CDec(CType(NumUpDoYear1.Value, String) & mStartPeriod)) > Decimal.ToInt32(CDec(CType(NumUpDoYear2.Value, String) & mEndPeriod)) Then
            NumUpDoPeriod2.Value = NumUpDoPeriod1.Value
        End If

    End Sub

    Private Sub NumUpDoPeriod2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoPeriod2.ValueChanged
        mStartPeriod = CStr(NumUpDoPeriod1.Value)  '获得起始期的会计期间
        mEndPeriod = CStr(NumUpDoPeriod2.Value)    '获得终止期的会计期间
        If mStartPeriod.Length < 2 Then
            mStartPeriod = "0" & mStartPeriod
        End If
        If mEndPeriod.Length < 2 Then
            mEndPeriod = "0" & mEndPeriod
        End If

        ' Mirrors the start-period check: an end that falls before the start pulls the start
        ' period down to the end period.
        If Decimal.ToInt32(CDec(CType(NumUpDoYear2.Value, String) & mEndPeriod)) < Decimal.ToInt32(CDec(CType(Me.NumUpDoYear1.Value, String) & mStartPeriod)) Then
            NumUpDoPeriod1.Value = NumUpDoPeriod2.Value
        End If
    End Sub
End Class 'dlgAcctBalFilter
