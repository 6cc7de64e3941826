' Shows one journal entry in a dialog and can save a changed explanation or counter account back
' to table cn_xj_yhrjz. The caller sets the s* properties, the three seblX flags and the public
' mAcctID and mCyID before showing it, and Load copies them into the text boxes. The lookup and
' detail buttons each rebuild txtAcct2 from the shared ResultAccountID and the stored detail text.
' Save sends up to two UPDATE statements through ExecuteAccess and returns OK, and any exception
' is logged instead.
Imports System.Data.OleDb
Imports AxLEDGER50Lib
''' <summary>
''' View and edit of one journal entry. The caller sets the s* properties and edit flags before
''' showing it; Load copies them into the controls.
''' </summary>
Public Class frmEditJnl

    ''' <summary>
    ''' Caller's form name from the constructor, used only to build the window title in Load.
    ''' </summary>
    Private mFrmName As String = String.Empty
    Private mAcct_ As String = String.Empty
    Private mCury_ As String = String.Empty
    Private mDate_ As String = String.Empty
    Private mYear_ As String = String.Empty
    Private mPeriod_ As String = String.Empty
    Private mVchType_ As String = String.Empty
    Private mVchNo_ As String = String.Empty
    Private mExp_ As String = String.Empty
    Private mAcct2_ As String = String.Empty
    Private mDebit_ As String = String.Empty
    Private mDehl_ As String = String.Empty
    Private mDebitB_ As String = String.Empty
    Private mCredit_ As String = String.Empty
    Private mCrhl_ As String = String.Empty
    Private mCreditB_ As String = String.Empty
    Private mSettleType_ As String = String.Empty
    Private mSettleNo_ As String = String.Empty
    ''' <summary>
    ''' These three flags decide which parts are editable and whether Save is enabled at all.
    ''' </summary>
    Private meblExp_ As Boolean
    Private meblAcct2_ As Boolean
    Private meblDetail_ As Boolean
    ''' <summary>
    ''' Item code, a space and the item name from the detail picker, appended to txtAcct2 after a
    ''' "/".
    ''' </summary>
    Private mStrDetail As String = String.Empty
    ''' <summary>
    ''' mCyID and mAcctID are the keys in the UPDATE WHERE clauses, while sCury and sAcct are only
    ''' displayed, so the caller must set these two fields as well.
    ''' </summary>
    Public mCyID As String = String.Empty
    Public mAcctID As String = String.Empty


    Public Sub New(ByVal FrmNameTemp As String)
        Call Me.InitializeComponent()
        mFrmName = FrmNameTemp
    End Sub

    ''' <summary>
    ''' The title is the caller's name with a view suffix. The lookup and detail buttons follow the
    ''' caller's flags.
    ''' </summary>
    Private Sub frmEditJnl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = mFrmName & " - 查看"
        Me.txtAcct.Text = mAcct_
        Me.txtCy.Text = mCury_
        Me.txtDate.Text = mDate_
        Me.txtYear.Text = mYear_
        Me.txtPeriod.Text = mPeriod_
        Me.txtVchType.Text = mVchType_
        Me.txtVchNo.Text = mVchNo_
        Me.txtExp.Text = mExp_
        Me.txtAcct2.Text = mAcct2_
        Me.txtdebit.Text = mDebit_
        Me.txtDehl.Text = mDehl_
        Me.txtDebitB.Text = mDebitB_
        Me.txtCredit.Text = mCredit_
        Me.txtCrhl.Text = mCrhl_
        Me.txtCreditB.Text = mCreditB_
        Me.txtSettleType.Text = mSettleType_
        Me.txtSettleNo.Text = mSettleNo_
        Me.txtExp.Enabled = meblExp_
        Me.btnLookAcct.Enabled = meblAcct2_
        Me.btnDetail.Enabled = meblDetail_
        ' Save is enabled only when at least one flag is True, so with all three False the form is
        ' view-only.
        Me.btnSave.Enabled = False
        If meblExp_ = True Or meblAcct2_ = True Or meblDetail_ = True Then
            Me.btnSave.Enabled = True
        End If
    End Sub

    Public Property seblExp() As Boolean
        Get
            Return meblExp_
        End Get
        Set(ByVal Value As Boolean)
            meblExp_ = Value
        End Set
    End Property

    Public Property seblAcct2() As Boolean
        Get
            Return meblAcct2_
        End Get
        Set(ByVal Value As Boolean)
            meblAcct2_ = Value
        End Set
    End Property

    Public Property seblDetail() As Boolean
        Get
            Return meblDetail_
        End Get
        Set(ByVal Value As Boolean)
            meblDetail_ = Value
        End Set
    End Property

    Public Property sAcct() As String
        Get
            Return mAcct_
        End Get
        Set(ByVal Value As String)
            mAcct_ = Value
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

    Public Property sVchType() As String
        Get
            Return mVchType_
        End Get
        Set(ByVal Value As String)
            mVchType_ = Value
        End Set
    End Property

    Public Property sVchNo() As String
        Get
            Return mVchNo_
        End Get
        Set(ByVal Value As String)
            mVchNo_ = Value
        End Set
    End Property

    Public Property sDate() As String
        Get
            Return mDate_
        End Get
        Set(ByVal Value As String)
            mDate_ = Value
        End Set
    End Property

    Public Property sYear() As String
        Get
            Return mYear_
        End Get
        Set(ByVal Value As String)
            mYear_ = Value
        End Set
    End Property

    Public Property sPeriod() As String
        Get
            Return mPeriod_
        End Get
        Set(ByVal Value As String)
            mPeriod_ = Value
        End Set
    End Property

    Public Property sDebit() As String
        Get
            Return mDebit_
        End Get
        Set(ByVal Value As String)
            mDebit_ = Value
        End Set
    End Property

    Public Property sDehl() As String
        Get
            Return mDehl_
        End Get
        Set(ByVal Value As String)
            mDehl_ = Value
        End Set
    End Property

    Public Property sDebitB() As String
        Get
            Return mDebitB_
        End Get
        Set(ByVal Value As String)
            mDebitB_ = Value
        End Set
    End Property

    Public Property sCredit() As String
        Get
            Return mCredit_
        End Get
        Set(ByVal Value As String)
            mCredit_ = Value
        End Set
    End Property

    Public Property sCrhl() As String
        Get
            Return mCrhl_
        End Get
        Set(ByVal Value As String)
            mCrhl_ = Value
        End Set
    End Property

    Public Property sCreditB() As String
        Get
            Return mCreditB_
        End Get
        Set(ByVal Value As String)
            mCreditB_ = Value
        End Set
    End Property

    Public Property sAcct2() As String
        Get
            Return mAcct2_
        End Get
        Set(ByVal Value As String)
            mAcct2_ = Value
        End Set
    End Property

    Public Property sSettleType() As String
        Get
            Return mSettleType_
        End Get
        Set(ByVal Value As String)
            mSettleType_ = Value
        End Set
    End Property

    Public Property sSettleNo() As String
        Get
            Return mSettleNo_
        End Get
        Set(ByVal Value As String)
            mSettleNo_ = Value
        End Set
    End Property

    Public Property sExp() As String
        Get
            Return mExp_
        End Get
        Set(ByVal Value As String)
            mExp_ = Value
        End Set
    End Property

    ''' <summary>
    ''' Doubles each single quote so the value stays inside an SQL string literal, for example
    ''' O'Neil becomes O''Neil.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' The explanation is written only when it is editable and not blank, so clearing the
            ' box leaves the stored value unchanged.
            If meblExp_ = True And Trim(Me.txtExp.Text) <> "" Then

                ' The row is matched by formatting dtDate as text and comparing it with mDate_, so
                ' sDate must use the same year-month-day hyphenated text form. mVchNo_ is placed
                ' unquoted, so sVchNo must hold a numeric string.
                Call ExecuteAccess("update cn_xj_yhrjz set Explanation='" & SqlText(Trim(Me.txtExp.Text)) & "' where AccountID='" & SqlText(mAcctID) & "' and Format(dtDate,'YYYY-mm-dd')='" & SqlText(mDate_) & "' " & _
                                  " and GroupName='" & SqlText(mVchType_) & "' and GroupNumber=" & mVchNo_ & " and CurrencyID='" & SqlText(mCyID) & "'", True)

            End If
            ' Both the account and detail flags must be on, even though the lookup button depends
            ' only on seblAcct2.
            If meblAcct2_ = True And meblDetail_ = True And Trim(Me.txtAcct2.Text) <> "" Then

                ' AccountID2 takes ResultAccountID, the last chosen account, while FAcctidside
                ' takes the whole displayed text, including the name and any "/detail" suffix.
                Call ExecuteAccess("update cn_xj_yhrjz set AccountID2='" & SqlText(ResultAccountID) & "',FAcctidside='" & SqlText(Trim(Me.txtAcct2.Text)) & "'" & _
                                " where AccountID='" & SqlText(mAcctID) & "' and Format(dtDate,'YYYY-mm-dd')='" & SqlText(mDate_) & "'  and GroupName='" & SqlText(mVchType_) & "' and GroupNumber=" & mVchNo_ & " and CurrencyID='" & SqlText(mCyID) & "'", True)

            End If
            ' Reached only after both optional updates have run without an exception.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            ' On failure the error is logged and DialogResult is not set, so the dialog stays
            ' open.
            PubModel.WriteErrorLogs(ex.ToString())
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Setting DialogResult closes the modal form and tells the caller nothing was saved.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnLookAcct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLookAcct.Click

        Me.Cursor = Cursors.WaitCursor
        Call CallFrmAccount()
        Me.Cursor = Cursors.Default
        ' Picking the entry's own account clears the box, so Save then skips the counter-account
        ' update.
        If mAcctID = ResultAccountID Then Me.txtAcct2.Text = "" : Exit Sub
        ' Builds "id name", then "/detail" once a detail exists, for example "1002 Bank/01 Cash".
        Me.txtAcct2.Text = ResultAccountID & " " & GetAccountFullName(ResultAccountID)
        If ResultAccountID <> "" And mStrDetail <> "" Then Me.txtAcct2.Text += "/" & mStrDetail

    End Sub

    Private Sub btnDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetail.Click

        ' Any runtime error moves on to the next statement, so a failing call never stops this
        ' handler.
        On Error Resume Next
        ' When the check returns False, the picker is never opened and nothing changes.
        If Not CheckedkIsItems() Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Dim FrmItem As New frmSelectItem
        FrmItem.ShowDialog()
        Me.Cursor = Cursors.Default
        ' mStrDetail is overwritten with the picker's result whether or not an item was chosen.
        mStrDetail = FrmItem.sResultItem & " " & GetItemName(FrmItem.sResultItem)
        FrmItem.Dispose()
        If Not FrmItem Is Nothing Then FrmItem = Nothing
        ' Runs the same rebuild as the lookup button, so the final text depends only on
        ' ResultAccountID and mStrDetail, not on which button was clicked last.
        If mAcctID = ResultAccountID Then Me.txtAcct2.Text = "" : Exit Sub
        Me.txtAcct2.Text = ResultAccountID & " " & GetAccountFullName(ResultAccountID)
        If ResultAccountID <> "" And mStrDetail <> "" Then Me.txtAcct2.Text += "/" & mStrDetail
    End Sub
End Class
