' Collects report filter choices in a modal dialog: a year and period range, a start and end
' account, an optional item class and item range, and three display flags. On the first Load,
' GLApp and Utility fill the item class list and the four year and period spinners. The account
' and item boxes get their values from lookup forms, opened by the buttons or by F7. The spinner
' handlers keep the start year and period no later than the end. Pressing OK copies the three
' checkbox states into fields, which are read back through the s-prefixed properties.
Option Explicit On 
Option Strict Off

Public Class dlgQSLFilter
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Scratch strings that each period handler rebuilds as the two-digit start and end periods, so
    ''' each year and period can be joined into one comparable number.
    ''' </summary>
    Private mEndPeriod As String = String.Empty
    Private mStartPeriod As String = String.Empty
    ''' <summary>
    ''' Checkbox states are captured only when OK is pressed, so after a cancel they keep their
    ''' previous values.
    ''' </summary>
    Private chkShowItem_ As Boolean
    Private chkDisplayMoney_ As Boolean
    Private chkShowBal0_ As Boolean

#Region " Windows 窗体设计器生成的代码 "
    Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

#End Region
    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butexit.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Guards Load so the class list and period defaults are set only once, and later loads of the
    ''' same instance keep what the user chose before.
    ''' </summary>
    Private m_FirstLoading As Boolean = True

    Private Sub dlgQSLFilter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If m_FirstLoading Then
            m_FirstLoading = False

            '填写项目类别
            GLApp.FillItemClassList(cbItemClass, 0)
            '初始化期间控件
            Utility.InitializeYearPeriod(NumUpDoPeriod1, NumUpDoPeriod2, NumUpDoYear1, NumUpDoYear2, 0)
        End If
    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        ' The states are copied before DialogResult is set, because setting DialogResult on a
        ' modal form closes it.
        chkDisplayMoney_ = chkDisplayMoney.Checked
        chkShowItem_ = chkShowItem.Checked
        chkShowBal0_ = chkShowBal0.Checked
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' The setter changes only the stored value, not the checkbox, and the next OK overwrites it
    ''' with the checkbox state.
    ''' </summary>
    Public Property schkDisplayMoney() As Boolean
        Get
            schkDisplayMoney = chkDisplayMoney_
        End Get
        Set(ByVal Value As Boolean)
            chkDisplayMoney_ = Value
        End Set
    End Property

    Public Property schkShowItem() As Boolean
        Get
            schkShowItem = chkShowItem_
        End Get
        Set(ByVal Value As Boolean)
            chkShowItem_ = Value
        End Set
    End Property

    Public Property schkShowBal0() As Boolean
        Get
            schkShowBal0 = chkShowBal0_
        End Get
        Set(ByVal Value As Boolean)
            chkShowBal0_ = Value
        End Set
    End Property

    Private Sub btnLookStartAcct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLookStartAcct.Click
        Me.Cursor = Cursors.WaitCursor
        GLApp.CallFrmAccount()
        Me.Cursor = Cursors.Default
        ' The chosen account ID is read from shared state in Utility after the lookup call
        ' returns.
        cbStartAcct.Text = Utility.ResultAccountID
    End Sub

    Private Sub btnLookEndAcct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLookEndAcct.Click
        Me.Cursor = Cursors.WaitCursor
        GLApp.CallFrmAccount()
        Me.Cursor = Cursors.Default
        cbEndAcct.Text = Utility.ResultAccountID
    End Sub

    Private Sub cbStartAcct_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbStartAcct.GotFocus, cbEndAcct.GotFocus
        ' Both account boxes share this handler, and the focused box's Tag, converted to an
        ' integer, is passed along with both boxes.
        Utility.getcbAcctGotFocus(cbStartAcct, cbEndAcct, CInt(CType(sender, ComboBox).Tag))
    End Sub

    Private Sub cbEndAcct_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbEndAcct.KeyDown
        ' F7 runs the same lookup as the button beside the box.
        If e.KeyCode = Keys.F7 Then
            Call btnLookEndAcct_Click(sender, e)
        End If
    End Sub

    Private Sub cbStartAcct_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbStartAcct.KeyDown
        If e.KeyCode = Keys.F7 Then
            Call btnLookStartAcct_Click(sender, e)
        End If
    End Sub

    Private Sub chkShowItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowItem.CheckedChanged
        Dim Result As Boolean = False
        If chkShowItem.Checked Then
            Result = True
        Else
            ' Unchecking selects the entry whose text starts with this fixed string and clears the
            ' item range, so the disabled controls hold no item filter. If no entry matches,
            ' FindString returns -1 and the selection is cleared.
            cbItemClass.SelectedIndex = cbItemClass.FindString("所有类别多核算")
            cbItemStartID.Text = ""
            cbItemEndID.Text = ""
        End If
        cbItemClass.Enabled = Result
        cbItemStartID.Enabled = Result
        cbItemEndID.Enabled = Result
        btnStartItem.Enabled = Result
        btnEndItem.Enabled = Result
    End Sub

    Private Sub btnStartItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartItem.Click
        ' With On Error Resume Next, a failing line is skipped and execution continues with the
        ' next one, so the cursor is still restored.
        On Error Resume Next
        ' The selection form opens only when GLApp.CheckedkIsItems returns True.
        If Not GLApp.CheckedkIsItems() Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Dim frmSelectItem As New frmSelectItem
        frmSelectItem.ShowDialog()
        Me.Cursor = Cursors.Default
        ' The result is read before Dispose is called.
        cbItemStartID.Text = frmSelectItem.sResultItem
        frmSelectItem.Dispose()
        frmSelectItem = Nothing
    End Sub

    Private Sub btnEndItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEndItem.Click
        On Error Resume Next
        If Not GLApp.CheckedkIsItems() Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Dim frmSelectItem As New frmSelectItem
        frmSelectItem.ShowDialog()
        Me.Cursor = Cursors.Default
        cbItemEndID.Text = frmSelectItem.sResultItem
        frmSelectItem.Dispose()
        frmSelectItem = Nothing
    End Sub

    Private Sub cbItemEndID_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbItemEndID.KeyDown
        If e.KeyCode = Keys.F7 Then
            Call btnEndItem_Click(sender, e)
        End If
    End Sub

    Private Sub cbItemStartID_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbItemStartID.GotFocus, cbItemEndID.GotFocus
        Utility.getcbAcctGotFocus(cbItemStartID, cbItemEndID, CInt(CType(sender, ComboBox).Tag))
    End Sub

    Private Sub cbItemstartID_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbItemStartID.KeyDown
        If e.KeyCode = Keys.F7 Then
            Call btnStartItem_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' A later start year pushes the end year up, and within the same year a later start period
    ''' pushes the end period up. The designer limits both years to 1998 through 2099.
    ''' </summary>
    Private Sub NumUpDoYear1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoYear1.ValueChanged
        ' Setting the other spinner's Value raises that spinner's ValueChanged handler, which
        ' checks the pair again and changes nothing once the values agree.
        If Decimal.ToInt32(NumUpDoYear1.Value) > Decimal.ToInt32(NumUpDoYear2.Value) Then
            NumUpDoYear2.Value = NumUpDoYear1.Value
        ElseIf Decimal.ToInt32(NumUpDoYear1.Value) = Decimal.ToInt32(NumUpDoYear2.Value) AndAlso NumUpDoPeriod1.Value > NumUpDoPeriod2.Value Then
            NumUpDoPeriod2.Value = NumUpDoPeriod1.Value
        End If
    End Sub

    Private Sub NumUpDoYear2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoYear2.ValueChanged
        mStartPeriod = CStr(NumUpDoPeriod1.Value)
        mEndPeriod = CStr(NumUpDoPeriod2.Value)
        ' Padding keeps each period two digits wide, so year and period join into a number that
        ' orders correctly. Year 2005 with period 10 gives 200510, and year 2006 with period 3
        ' gives 200603. Unpadded, the second would be 20063, which sorts below 200510.
        If mStartPeriod.Length < 2 Then mStartPeriod = "0" & mStartPeriod
        If mEndPeriod.Length < 2 Then mEndPeriod = "0" & mEndPeriod
        ' If the end year drops below the start year, the start year follows it down. That change
        ' runs NumUpDoYear1_ValueChanged, which then aligns the periods for the now equal years.
        If Decimal.ToInt32(NumUpDoYear2.Value) < Decimal.ToInt32(NumUpDoYear1.Value) Then
            NumUpDoYear1.Value = NumUpDoYear2.Value
        ElseIf Decimal.ToInt32(CDec(CStr(NumUpDoYear2.Value) & mEndPeriod)) < Decimal.ToInt32(CDec(CStr(NumUpDoYear1.Value) & mStartPeriod)) Then
            NumUpDoPeriod1.Value = NumUpDoPeriod2.Value
        End If
    End Sub

    Private Sub NumUpDoPeriod1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoPeriod1.ValueChanged
        mStartPeriod = CStr(NumUpDoPeriod1.Value)
        mEndPeriod = CStr(NumUpDoPeriod2.Value)
        If mStartPeriod.Length < 2 Then mStartPeriod = "0" & mStartPeriod
        If mEndPeriod.Length < 2 Then mEndPeriod = "0" & mEndPeriod
        ' Raising the start period past the end, as measured by the joined numbers, pushes the end
        ' period up to match.
        If Decimal.ToInt32(CDec(CStr(NumUpDoYear1.Value) & mStartPeriod)) > Decimal.ToInt32(CDec(CStr(NumUpDoYear2.Value) & mEndPeriod)) Then
            NumUpDoPeriod2.Value = NumUpDoPeriod1.Value
        End If
    End Sub

    Private Sub NumUpDoPeriod2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUpDoPeriod2.ValueChanged
        mStartPeriod = CStr(NumUpDoPeriod1.Value)
        mEndPeriod = CStr(NumUpDoPeriod2.Value)
        If mStartPeriod.Length < 2 Then mStartPeriod = "0" & mStartPeriod
        If mEndPeriod.Length < 2 Then mEndPeriod = "0" & mEndPeriod
        ' Lowering the end period below the start, as measured by the joined numbers, pulls the
        ' start period down to match.
        If Decimal.ToInt32(CDec(CStr(NumUpDoYear2.Value) & mEndPeriod)) < Decimal.ToInt32(CDec(CStr(NumUpDoYear1.Value) & mStartPeriod)) Then
            NumUpDoPeriod1.Value = NumUpDoPeriod2.Value
        End If
    End Sub

End Class
