''' <summary>
''' A modal filter dialog that gathers report options: a currency, a company name, two level values
''' and a check box, which btnEnter copies into backing fields exposed as properties. The currency
''' list and company list are filled once, on the first Load. The start and end account boxes are
''' filled from a lookup window, opened by the buttons or by F7. The year and period spinners are
''' kept in order: each change compares start and end as year-plus-two-digit-period numbers and
''' moves the other control when the start would fall after the end.
''' </summary>
Public Class dlgMActBalFilter
    ''' <summary>
    ''' Set to False on the first Load, so the currency and company lists are filled once per
    ''' instance.
    ''' </summary>
    Private m_FirstLoading As Boolean = True

    Private Sub dlgAcctBalFilter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If m_FirstLoading = True Then
            m_FirstLoading = False
            Call GLApp.FillCyList(cbCury, True, False)
            LoadCopmanyName()
        End If
    End Sub

    Private Sub LoadCopmanyName()
        Try
            If cmbCopmanyName.Items.Count > 0 Then
                cmbCopmanyName.Items.Clear()
            End If
            ' The blank first item lets the user choose no company.
            cmbCopmanyName.Items.Add("")
            Dim mDstrnc As DataSet
            ' Each distinct company name in V_SystemAcct becomes one item after the blank. If the
            ' query gives Nothing, only the blank item remains.
            mDstrnc = SelectRecord("select distinct CopmanyName from V_SystemAcct")
            If mDstrnc Is Nothing Then
                Return
            Else
                For i As Integer = 0 To mDstrnc.Tables(0).Rows.Count - 1
                    cmbCopmanyName.Items.Add(GLApp.VIsDBNulls(mDstrnc.Tables(0).Rows(i).Item("CopmanyName"), 0))
                Next
            End If
            ' Selects the item whose text matches the box exactly. When nothing matches,
            ' FindStringExact gives -1 and nothing stays selected.
            cmbCopmanyName.SelectedIndex = cmbCopmanyName.FindStringExact(cmbCopmanyName.Text)
        Catch e As Exception
            MessageBox.Show(e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The properties read only these backing fields, so callers get the chosen values only after
    ''' OK has been clicked. Setting DialogResult closes the modal dialog.
    ''' </summary>
    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click

        chkObj_ = chkObj.Checked
        Levenl1_ = NumUpDoLevenl1.Value
        Levenl2_ = NumUpDoLevenl2.Value
        mCury_ = Me.cbCury.Text
        mCopmanyName_ = Me.cmbCopmanyName.Text
        Me.DialogResult = DialogResult.OK

    End Sub
    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butexit.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub btnLookStartAcct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLookStartAcct.Click
        Cursor = Cursors.WaitCursor
        Call GLApp.CallFrmAccount()
        Cursor = Cursors.Default
        ' Runs after CallFrmAccount returns, and copies whatever Utility.ResultAccountID then
        ' holds into the start box.
        cbStartAcct.Text = Utility.ResultAccountID
    End Sub
    Private Sub btnLookEndAcct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLookEndAcct.Click
        Cursor = Cursors.WaitCursor
        Call GLApp.CallFrmAccount()
        Cursor = Cursors.Default
        cbEndAcct.Text = Utility.ResultAccountID
    End Sub
    Dim Levenl1_ As Decimal
    Public Property sLevenl1() As Decimal
        Get
            Return Levenl1_
        End Get
        Set(ByVal Value As Decimal)
            Levenl1_ = Value
        End Set
    End Property
    Dim Levenl2_ As Decimal
    Public Property sLevenl2() As Decimal
        Get
            Return Levenl2_
        End Get
        Set(ByVal Value As Decimal)
            Levenl2_ = Value
        End Set
    End Property
    Dim mCury_ As String = String.Empty

    Public Property sCury() As String
        Get
            Return mCury_
        End Get
        Set(ByVal Value As String)
            mCury_ = Value
        End Set
    End Property
    Dim mCopmanyName_ As String = ""
    Public Property sCopmanyName() As String
        Get
            Return mCopmanyName_
        End Get
        Set(ByVal Value As String)
            mCopmanyName_ = Value
        End Set
    End Property
    Dim chkObj_ As Boolean

    Public Property schkObj() As Boolean
        Get
            Return chkObj_
        End Get
        Set(ByVal Value As Boolean)
            chkObj_ = Value
        End Set
    End Property
    ''' <summary>
    ''' Scratch strings shared by the three year and period handlers. Each handler rebuilds them as
    ''' two-digit periods before comparing.
    ''' </summary>
    Dim mStartPeriod As String = String.Empty
    Dim mEndPeriod As String = String.Empty

    ''' <summary>
    ''' One handler serves both level spinners. The Tag of the sender tells Utility which of the two
    ''' changed.
    ''' </summary>
    Private Sub NumUpDoLevenl1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoLevenl1.ValueChanged, NumUpDoLevenl2.ValueChanged
        Call Utility.getNumUpDoLevenlValueChanged(NumUpDoLevenl1, NumUpDoLevenl2, CInt(CType(sender, NumericUpDown).Tag))
    End Sub

    ''' <summary>
    ''' Shared by both account boxes. The Tag of the sender identifies which box got focus.
    ''' </summary>
    Private Sub cbStartAcct_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbStartAcct.GotFocus, cbEndAcct.GotFocus
        Call Utility.getcbAcctGotFocus(cbStartAcct, cbEndAcct, CInt(CType(sender, ComboBox).Tag))
    End Sub

    ''' <summary>
    ''' F7 in an account box opens the same lookup as its button.
    ''' </summary>
    Private Sub cbEndAcct_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbEndAcct.KeyDown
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
        ' Setting NumUpDoYear2 raises its own handler, which then checks the periods; otherwise
        ' the periods are checked here.
        If Decimal.ToInt32(NumUpDoYear1.Value) > Decimal.ToInt32(NumUpDoYear2.Value) Then
            NumUpDoYear2.Value = NumUpDoYear1.Value
        Else
            NumUpDoPeriod1_ValueChanged(sender, e)
        End If
    End Sub

    Private Sub NumUpDoYear2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoYear2.ValueChanged
        mStartPeriod = NumUpDoPeriod1.Value
        mEndPeriod = NumUpDoPeriod2.Value
        ' Padding gives two-digit periods, so year and period join into one comparable number:
        ' year 2024 with period 3 gives 202403.
        If mStartPeriod.Length < 2 Then
            mStartPeriod = "0"c & mStartPeriod
        End If
        If mEndPeriod.Length < 2 Then
            mEndPeriod = "0"c & mEndPeriod
        End If
        ' Lowering NumUpDoYear1 raises its handler. The years are then equal, so that handler
        ' takes its Else branch and checks the periods.
        If Decimal.ToInt32(NumUpDoYear2.Value) < Decimal.ToInt32(NumUpDoYear1.Value) Then
            NumUpDoYear1.Value = NumUpDoYear2.Value
        ElseIf Decimal.ToInt32(CDec(NumUpDoYear2.Value & mEndPeriod)) < Decimal.ToInt32(CDec(NumUpDoYear1.Value & mStartPeriod)) Then
            NumUpDoPeriod1.Value = NumUpDoPeriod2.Value
        End If

    End Sub

    Private Sub NumUpDoPeriod1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoPeriod1.ValueChanged
        mStartPeriod = NumUpDoPeriod1.Value
        mEndPeriod = NumUpDoPeriod2.Value
        If mStartPeriod.Length < 2 Then
            mStartPeriod = "0"c & mStartPeriod
        End If
        If mEndPeriod.Length < 2 Then
            mEndPeriod = "0"c & mEndPeriod
        End If
        ' If the start now falls after the end, the end period is raised. For example, start
        ' 202411 and end 202404 set Period2 to 11. That change runs the Period2 handler, which
        ' then finds the two in order.
        If Decimal.ToInt32(CDec(NumUpDoYear1.Value & mStartPeriod)) > Decimal.ToInt32(CDec(NumUpDoYear2.Value & mEndPeriod)) Then
            NumUpDoPeriod2.Value = NumUpDoPeriod1.Value
        End If
    End Sub

    Private Sub NumUpDoPeriod2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoPeriod2.ValueChanged
        mStartPeriod = NumUpDoPeriod1.Value
        mEndPeriod = NumUpDoPeriod2.Value
        If mStartPeriod.Length < 2 Then
            mStartPeriod = "0"c & mStartPeriod
        End If
        If mEndPeriod.Length < 2 Then
            mEndPeriod = "0"c & mEndPeriod
        End If
        ' This mirrors the Period1 check: an end earlier than the start pulls the start period
        ' down to match the end period.
        If Decimal.ToInt32(CDec(NumUpDoYear2.Value & mEndPeriod)) < Decimal.ToInt32(CDec(NumUpDoYear1.Value & mStartPeriod)) Then
            NumUpDoPeriod1.Value = NumUpDoPeriod2.Value
        End If
    End Sub

End Class
