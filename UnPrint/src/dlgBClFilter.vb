''' <summary>
''' A modal dialog where the user picks an account, one of its currencies, a year-period range and
''' display options, and the caller then reads those choices back. Load reads NoteType to set the
''' cash flag. On the first load only, it fills the account list, renumbers FNo for that flag's
''' cn_Account rows and sets up the spinners. Choosing an account fills the currency list. OK stores
''' the matching row's FNo in mNo and copies the checkbox states that the schk properties return.
''' The spinner handlers keep the start year-period from passing the end.
''' </summary>
Public Class dlgBClFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caption given here is applied as the window text on every Load, not only the first.
    ''' </summary>
    Public Sub New(ByVal FrmNameTemp As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        mFrmName = FrmNameTemp
    End Sub

    ''' <summary>
    ''' Guards the one-time setup in Load. Setting FirstLoadSlFilter back to True makes the next
    ''' Load repeat it.
    ''' </summary>
    Private m_FirstLoadSlFilter As Boolean = True
    Private mFrmName As String = String.Empty
    ''' <summary>
    ''' Period text padded to two digits, so year and period join into one comparable number. For
    ''' example, year Y with period 3 gives Y03, which ranks below Y12.
    ''' </summary>
    Private mStartPeriod As String = String.Empty
    Private mEndPeriod As String = String.Empty
    Private chkDisplayMoney_ As Boolean
    Private chkShowBal0_ As Boolean
    Private chkShowBeg_ As Boolean
    Private chkShowDBal_ As Boolean
    Private chkShowSumBal_ As Boolean
    Private chkShowYTDBal_ As Boolean
    Private chkShowSub_ As Boolean
    Private _NoteType As eNoteType
    ''' <summary>
    ''' Stays 0 for note types other than the two handled in Load.
    ''' </summary>
    Private mIsCash As Integer

    ''' <summary>
    ''' Read by the caller after OK. It is zeroed at each OK attempt, so a failed lookup leaves 0.
    ''' </summary>
    Public mNo As Integer = 0

    Private Sub dlgBClFilter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This must come before loading accounts, because every query in the form filters on
        ' mIsCash.
        Select Case NoteType
            Case eNoteType.IndNoteAcctASideCash
                mIsCash = -1
            Case eNoteType.IndNoteAcctBSideCash
                mIsCash = 0
        End Select
        If m_FirstLoadSlFilter Then
            m_FirstLoadSlFilter = False	'第一次加载后即置为FALSE
            ' Setting the account selection inside this call fires cbAcct_SelectedIndexChanged,
            ' which fills the currency list before renumbering starts.
            Call loadcn_Account()
            Try
                If dtcn_Acct Is Nothing Then
                    ' The table is kept outside the form and fetched only when it has not been
                    ' loaded yet.
                    dtcn_Acct = getdtcn_Acct()
                End If
                Dim myRows() As System.Data.DataRow
                Dim i As Integer
                myRows = dtcn_Acct.Select("FIsCash='" & mIsCash & "'")
                If Not myRows Is Nothing Then
                    If myRows.Length > 0 Then
                    End If
                End If
                ' Each row with this cash flag gets FNo set to its 0-based position in the Select
                ' result. For example, three rows get 0, 1 and 2. Account, name, currency and flag
                ' together pick the row to update.
                For i = 0 To myRows.Length - 1
                    ExecuteAccess("update cn_Account set FNo=" & i & "  Where AccountID='" & Replace(CStr(VIsDBNulls(myRows(i).Item("AccountID"), 0)), "'", "''") & "' And FAcctName='" & Replace(CStr(VIsDBNulls(myRows(i).Item("FAcctName"), 0)), "'", "''") & "' And CurrencyID='" & Replace(CStr(VIsDBNulls(myRows(i).Item("CurrencyID"), 0)), "'", "''") & "' And FIsCash=" & mIsCash, True)
                Next
            Catch ex As Exception
                ' A failure here is only logged, and the year and period setup below still runs.
                PubModel.WriteErrorLogs(ex.ToString)
            End Try

            ' ''重新初始化年月
            Utility.InitializeYearPeriod(NumUpDoPeriod1, NumUpDoPeriod2, NumUpDoYear1, NumUpDoYear2, 1)
        End If
        Me.Text = mFrmName
    End Sub

    Public Property NoteType() As eNoteType
        Get
            Return _NoteType
        End Get
        Set(ByVal Value As eNoteType)
            _NoteType = Value
        End Set
    End Property

    Private Sub loadcn_Account()
        Dim mSql As String
        ' Distinct, so an account held in several currencies appears once in the list.
        mSql = "select distinct AccountID,FAcctName from cn_account where FIsCash=" & mIsCash

        Dim tmpDtRs As DataTable
        Dim i As Integer
        Try
            cbAcct.Items.Clear()	'清空科目下拉框中的项
            tmpDtRs = SelectRecord(mSql).Tables(0)	'打开科目记录集

            If tmpDtRs Is Nothing Then Exit Sub
            If tmpDtRs.Rows.Count = 0 Then Exit Sub
            For i = 0 To tmpDtRs.Rows.Count - 1
                ' Item text is "AccountID FAcctName". The handlers later split it at the first
                ' space to get both keys back.
                cbAcct.Items.Add(Trim(VIsDBNulls(tmpDtRs.Rows(i).Item("AccountID"), 0) & " " & Trim(VIsDBNulls(tmpDtRs.Rows(i).Item("FAcctName"), 0))))
            Next i
            ' Selecting the first account triggers the currency load for it.
            cbAcct.SelectedIndex = 0
            If tmpDtRs IsNot Nothing Then
                tmpDtRs.Dispose()
            End If
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "35001", "科目加载失败！", "")
        End Try
    End Sub

    Private Sub cbAcct_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAcct.SelectedIndexChanged
        Dim tmpDtRs As DataTable
        Dim i As Integer
        Dim cycode, cyName As String
        Dim myStr() As String

        Try
            If cbAcct.Items.Count = 0 Then
                Exit Sub
            End If

            ' A split limited to two parts keeps spaces inside the name. For example, "1001 Petty
            ' cash" gives "1001" and "Petty cash".
            myStr = CStr(cbAcct.SelectedItem).Split(New Char() {" "c}, 2)
            tmpDtRs = SelectRecord("select CurrencyID from cn_account where AccountID='" & Replace(myStr(0).ToString, "'", "''") & "' and FAcctName='" & Replace(myStr(1).ToString, "'", "''") & "' and FIsCash=" & mIsCash & " order by FID").Tables(0)

            If tmpDtRs Is Nothing Then Exit Sub

            If tmpDtRs.Rows.Count = 0 Then Exit Sub

            cycode = String.Empty
            cyName = String.Empty
            cbCury.Items.Clear()	'清空当前科目的币别项
            ' Each currency code is listed by its display name. A code for which
            ' CheckCurrencyIsBWB is true becomes the combo text, and if several match, the last
            ' one wins.
            For i = 0 To tmpDtRs.Rows.Count - 1
                cycode = Trim(VIsDBNulls(tmpDtRs.Rows(i).Item("CurrencyID"), 0))
                cyName = GetCyIDFromList("", cycode)
                cbCury.Items.Add(cyName)
                If CheckCurrencyIsBWB(cycode) Then
                    cbCury.Text = cyName
                End If
            Next i

            ' FindString returns -1 when no item starts with the text, which leaves no currency
            ' selected.
            cbCury.SelectedIndex = cbCury.FindString(cbCury.Text)
            If tmpDtRs IsNot Nothing Then
                tmpDtRs.Dispose()
            End If
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "35002", "币别加载失败！", "")
        End Try
    End Sub

    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butexit.Click
        ' Setting DialogResult closes the modal dialog and returns Cancel to the caller.
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        Dim mSql As String
        Dim tmpDtRs As DataTable
        Dim myRows() As String

        ' The checkbox states are copied before validation, so the properties reflect them even
        ' when OK goes no further.
        chkDisplayMoney_ = chkDisplayMoney.Checked
        chkShowBal0_ = chkShowBal0.Checked
        chkShowBeg_ = chkShowBeg.Checked
        chkShowDBal_ = chkShowDBal.Checked
        chkShowSumBal_ = chkSumBal.Checked
        chkShowYTDBal_ = chkYtdBal.Checked
        chkShowSub_ = chkShowSub.Checked

        ' With no account or currency chosen, the dialog stays open and mNo keeps its previous
        ' value.
        If (cbAcct.Text = "" Or cbCury.Text = "") Then Exit Sub    '退出

        Try
            ' mNo is reset; a lookup that throws keeps the dialog open.
            mNo = 0
            myRows = CStr(cbAcct.SelectedItem).Split(New Char() {" "c}, 2)
            ' GetCyIDFromList is called here with the name to get the ID. This is the reverse of
            ' the currency loader, which passes the ID to get the name.
            mSql = "select top 1 * from cn_Account Where AccountID='" & Replace(myRows(0).ToString, "'", "''") & "' And " & "FAcctName='" & Replace(myRows(1).ToString, "'", "''") & "' And " & "CurrencyID='" & Replace(GetCyIDFromList(cbCury.Text, ""), "'", "''") & "' And FIsCash=" & mIsCash
            tmpDtRs = SelectRecord(mSql).Tables(0)

            If tmpDtRs Is Nothing Then Exit Sub   '退出
            If tmpDtRs.Rows.Count = 0 Then Exit Sub   '退出

            ' Only a found row reaches this point. If no row matches, the method leaves with mNo
            ' at 0 and the dialog stays open.
            mNo = VIsDBNulls(tmpDtRs.Rows(0).Item("FNo"), 1)
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            Exit Sub
        End Try

        ' A caught exception leaves before this point.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Resetting this to True makes the next Load rebuild the account list, renumber FNo and reset
    ''' the spinners.
    ''' </summary>
    Public Property FirstLoadSlFilter() As Boolean
        Get
            Return m_FirstLoadSlFilter
        End Get
        Set(ByVal Value As Boolean)
            m_FirstLoadSlFilter = Value
        End Set
    End Property

    ''' <summary>
    ''' The schk properties return the checkbox states captured at the last OK click, unless the
    ''' caller has set them directly.
    ''' </summary>
    Public Property schkDisplayMoney() As Boolean
        Get
            Return chkDisplayMoney_
        End Get
        Set(ByVal Value As Boolean)
            chkDisplayMoney_ = Value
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

    Public Property schkShowBeg() As Boolean
        Get
            Return chkShowBeg_
        End Get
        Set(ByVal Value As Boolean)
            chkShowBeg_ = Value
        End Set
    End Property

    Public Property schkShowDBal() As Boolean
        Get
            Return chkShowDBal_
        End Get
        Set(ByVal Value As Boolean)
            chkShowDBal_ = Value
        End Set
    End Property

    Public Property schkShowSumBal() As Boolean
        Get
            Return chkShowSumBal_
        End Get
        Set(ByVal Value As Boolean)
            chkShowSumBal_ = Value
        End Set
    End Property

    Public Property schkShowYTDBal() As Boolean
        Get
            Return chkShowYTDBal_
        End Get
        Set(ByVal Value As Boolean)
            chkShowYTDBal_ = Value
        End Set
    End Property

    Public Property schkShowSub() As Boolean
        Get
            Return chkShowSub_
        End Get
        Set(ByVal Value As Boolean)
            chkShowSub_ = Value
        End Set
    End Property

    Private Sub NumUpDoYear1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoYear1.ValueChanged

        ' If the start year moves past the end year, the end year is raised to match. That change
        ' fires the end-year handler, which then checks the periods. Otherwise the period check
        ' runs directly.
        If Decimal.ToInt32(NumUpDoYear1.Value) > Decimal.ToInt32(NumUpDoYear2.Value) Then
            NumUpDoYear2.Value = NumUpDoYear1.Value
        Else
            NumUpDoPeriod1_ValueChanged(sender, e)
        End If
    End Sub

    Private Sub NumUpDoYear2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoYear2.ValueChanged
        ' The padded strings are rebuilt from the spinners, because the year handlers can run
        ' without any period event.
        mStartPeriod = NumUpDoPeriod1.Value
        mEndPeriod = NumUpDoPeriod2.Value
        If mStartPeriod.Length < 2 Then
            mStartPeriod = "0" & mStartPeriod
        End If
        If mEndPeriod.Length < 2 Then
            mEndPeriod = "0" & mEndPeriod
        End If
        ' Setting Year1 here fires its own handler, which then finds the years equal and rechecks
        ' the periods.
        If Decimal.ToInt32(NumUpDoYear2.Value) < Decimal.ToInt32(NumUpDoYear1.Value) Then
            NumUpDoYear1.Value = NumUpDoYear2.Value
        Else
            ' For example, with both years Y, an end period of 2 and a start period of 7, Y02 is
            ' less than Y07, so the start period is set to 2.
            If Decimal.ToInt32(CDec(NumUpDoYear2.Value & mEndPeriod)) < Decimal.ToInt32(CDec(NumUpDoYear1.Value & mStartPeriod)) Then
                NumUpDoPeriod1.Value = NumUpDoPeriod2.Value
            End If
        End If
    End Sub

    Private Sub NumUpDoPeriod1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoPeriod1.ValueChanged
        mStartPeriod = NumUpDoPeriod1.Value
        mEndPeriod = NumUpDoPeriod2.Value
        If mStartPeriod.Length < 2 Then
            mStartPeriod = "0" & mStartPeriod
        End If
        If mEndPeriod.Length < 2 Then
            mEndPeriod = "0" & mEndPeriod
        End If
        ' When the start year-period passes the end, the end period is raised to match. That
        ' change fires the end-period handler, which then finds the two in order.
        If Decimal.ToInt32(CDec(NumUpDoYear1.Value & mStartPeriod)) > Decimal.ToInt32(CDec(NumUpDoYear2.Value & mEndPeriod)) Then
            NumUpDoPeriod2.Value = NumUpDoPeriod1.Value
        End If
    End Sub

    Private Sub NumUpDoPeriod2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoPeriod2.ValueChanged
        mStartPeriod = NumUpDoPeriod1.Value
        mEndPeriod = NumUpDoPeriod2.Value
        If mStartPeriod.Length < 2 Then
            mStartPeriod = "0" & mStartPeriod
        End If
        If mEndPeriod.Length < 2 Then
            mEndPeriod = "0" & mEndPeriod
        End If
        ' The mirror of the start-period check. Lowering the end below the start pulls the start
        ' period down to the end period.
        If Decimal.ToInt32(CDec(NumUpDoYear2.Value & mEndPeriod)) < Decimal.ToInt32(CDec(NumUpDoYear1.Value & mStartPeriod)) Then
            NumUpDoPeriod1.Value = NumUpDoPeriod2.Value
        End If
    End Sub

End Class
