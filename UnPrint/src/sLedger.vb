''' <summary>
''' Hosts ten SetSystemConfig tiles, one per ledger or report type, and opens the matching window
''' when a tile raises ConfigSelect. On Load each tile gets an icon from the UnPrint.Image resources
''' and a place on a three-column grid sized from FGenldg, and only then is added to Controls. The
''' sub-ledger, cash and bank handlers pass an eNoteType to gMainform.CallFrmSubLdg. The others get
''' a form from getLdgForm and activate it if it is already visible; otherwise they show its filter
''' dialog and, on OK, show, refresh and maximize it. The account-summary tile also requires at
''' least one row in SystemAcc1.
''' </summary>
Public Class sLedger

    ''' <summary>
    ''' WithEvents is what lets each ConfigSelect handler below attach through Handles; the tiles
    ''' exist from construction but stay hidden until Load adds them to Controls.
    ''' </summary>
    Private WithEvents FGenldg As New SetSystemConfig("总分类账")
    Private WithEvents FSubldg As New SetSystemConfig("明细分类账")
    Private WithEvents FAcctBal As New SetSystemConfig("科目余额表")
    Private WithEvents FQtySubBal As New SetSystemConfig("数量金额明细账")
    Private WithEvents FCashJournal As New SetSystemConfig("现金日记账")
    Private WithEvents FBankJournal As New SetSystemConfig("银行存款日记账")
    Private WithEvents FMCLedger As New SetSystemConfig("多栏明细账")
    Private WithEvents FItemGenldg As New SetSystemConfig("核算项目分类总账")
    Private WithEvents FItemSubldg As New SetSystemConfig("核算项目明细账")
    Private WithEvents FAcctMdbBal As New SetSystemConfig("科目余额汇总表")

    Private Sub OnLineApps_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Four icon keys are shared by two tiles each (ICON_03, ICON_04, ICON_05, ICON_23), so
            ' icons repeat. A key missing from the resources makes GetObject return Nothing, and
            ' that tile gets no image.
            Dim rm As System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("UnPrint.Image", Me.GetType.Assembly)
            Me.FGenldg.Image = CType(rm.GetObject("ICON_03"), System.Drawing.Image)
            Me.FSubldg.Image = CType(rm.GetObject("ICON_04"), System.Drawing.Image)
            Me.FAcctBal.Image = CType(rm.GetObject("ICON_23"), System.Drawing.Image)
            Me.FQtySubBal.Image = CType(rm.GetObject("ICON_05"), System.Drawing.Image)
            Me.FCashJournal.Image = CType(rm.GetObject("ICON_20"), System.Drawing.Image)
            Me.FBankJournal.Image = CType(rm.GetObject("ICON_06"), System.Drawing.Image)
            Me.FMCLedger.Image = CType(rm.GetObject("ICON_04"), System.Drawing.Image)
            Me.FItemGenldg.Image = CType(rm.GetObject("ICON_05"), System.Drawing.Image)
            Me.FItemSubldg.Image = CType(rm.GetObject("ICON_03"), System.Drawing.Image)
            Me.FAcctMdbBal.Image = CType(rm.GetObject("ICON_23"), System.Drawing.Image)
            rm.ReleaseAllResources()

            Dim setleft, setTop As Integer
            ' The width left after three tile widths is split into four equal gaps, minus 5. For
            ' example, Width 800 and tile width 200 give (800-600)\4-5 = 45, so the columns start
            ' at 45, 290 and 535. Every position uses FGenldg's size, so all tiles are treated as
            ' the same size.
            setleft = ((Me.Width - Me.FGenldg.Width * 3) \ 4) - 5
            ' With Height 600 and tile height 150, the first row gets (600-300)\3-30 = 70.
            setTop = ((Me.Height - Me.FGenldg.Height * 2) \ 3) - 30

            Me.FGenldg.Location = New System.Drawing.Point(setleft, setTop)
            Me.FSubldg.Location = New System.Drawing.Point(Me.FGenldg.Width + (2 * setleft), setTop)
            Me.FAcctBal.Location = New System.Drawing.Point(Me.FGenldg.Width * 2 + (3 * setleft), setTop)

            ' Second row: 70*2+150-55 = 235.
            setTop = (setTop * 2) + Me.FGenldg.Height - 55
            Me.FQtySubBal.Location = New System.Drawing.Point(setleft, setTop)
            Me.FCashJournal.Location = New System.Drawing.Point(Me.FGenldg.Width + (2 * setleft), setTop)
            Me.FBankJournal.Location = New System.Drawing.Point(Me.FGenldg.Width * 2 + (3 * setleft), setTop)

            ' The 1.5 factor gives a Double that is stored back into the Integer setTop, so it is
            ' rounded: 235*1.5+150-75 = 427.5 becomes 428.
            setTop = (setTop * 1.5) + Me.FGenldg.Height - 75
            Me.FMCLedger.Location = New System.Drawing.Point(setleft, setTop)
            Me.FItemGenldg.Location = New System.Drawing.Point(Me.FGenldg.Width + (2 * setleft), setTop)
            Me.FItemSubldg.Location = New System.Drawing.Point(Me.FGenldg.Width * 2 + (3 * setleft), setTop)

            ' The fourth row holds only FAcctMdbBal, in the first column, at 428+150+40 = 618 in
            ' the example.
            setTop = setTop + Me.FGenldg.Height + 40
            Me.FAcctMdbBal.Location = New System.Drawing.Point(setleft, setTop)

            ' Tiles join Controls only after all positions are set. If an earlier step throws, no
            ' tile is added and the error is only logged.
            With Me.Controls
                .Add(Me.FGenldg)
                .Add(Me.FSubldg)
                .Add(Me.FAcctBal)
                .Add(Me.FQtySubBal)
                .Add(Me.FCashJournal)
                .Add(Me.FBankJournal)
                .Add(Me.FMCLedger)
                .Add(Me.FItemGenldg)
                .Add(Me.FItemSubldg)
                .Add(Me.FAcctMdbBal)
            End With

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    Private Sub FGenldg_ConfigSelect() Handles FGenldg.ConfigSelect
        Try
            Dim f As frmLdgGen

            '//判断窗体是否已加载，如加载则直接TOP如没有则加载窗体
            f = getLdgForm(eNoteType.GenLdg, "")
            ' An already visible form is just activated, so it keeps its current filter and data
            ' and the filter dialog is skipped.
            If f.Visible Then
                f.Activate()
            Else
                ' Cancelling the filter leaves the form unshown. It is shown before
                ' LoadRefreshGenLdg runs and maximized last.
                If f.GlFltTemp.ShowDialog <> DialogResult.OK Then Exit Sub
                f.Show()
                f.LoadRefreshGenLdg()
                f.WindowState = FormWindowState.Maximized
            End If


        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub
    Private Sub FSubldg_ConfigSelect() Handles FSubldg.ConfigSelect
        ' Without gMainform set, clicking this tile does nothing.
        If gMainform Is Nothing Then Exit Sub
        Call gMainform.CallFrmSubLdg(eNoteType.SubLdg)
    End Sub

    Private Sub FAcctBal_ConfigSelect() Handles FAcctBal.ConfigSelect
        Dim f As frmAcctBal

        Try
            '//判断窗体是否已加载，如加载则直接TOP如没有则加载窗体
            f = getLdgForm(eNoteType.AcctBal, "")
            If f.Visible Then
                f.Activate()
            Else
                If f.AcctBalFltTemp.ShowDialog <> DialogResult.OK Then Exit Sub
                f.Show()
                f.LoadRefreshAccBalLdg()
                f.WindowState = FormWindowState.Maximized
            End If


        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try

    End Sub
    Private Sub FAcctMdbBal_ConfigSelect() Handles FAcctMdbBal.ConfigSelect
        Dim f As frmMAcctBal
        Dim pDs As DataSet
        Try
            '//判断是否有打开过帐套
            pDs = SelectRecord("select * from SystemAcc1")
            ' The check only asks whether SystemAcc1 has any row. If it has none, the user is
            ' warned and sent to FrmGetAcctdbs, and this click ends without opening the summary,
            ' even if sources are added there.
            If pDs.Tables(0).Rows.Count = 0 Then
                MessageBox.Show("请打开至少两个数据源文件。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Dim frmfm As New FrmGetAcctdbs
                frmfm.ShowDialog()
                Exit Sub
            End If
            '//判断窗体是否已加载，如加载则直接TOP如没有则加载窗体
            f = getLdgForm(eNoteType.AcctMdbBal, "")
            If f.Visible Then
                f.Activate()
            Else
                ' Uses the same AcctBalFltTemp and LoadRefreshAccBalLdg names as the
                ' account-balance tile, but on the frmMAcctBal returned for eNoteType.AcctMdbBal.
                If f.AcctBalFltTemp.ShowDialog <> DialogResult.OK Then Exit Sub
                f.Show()
                f.LoadRefreshAccBalLdg()
                f.WindowState = FormWindowState.Maximized
            End If


        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try

    End Sub
    Private Sub FQtySubBal_ConfigSelect() Handles FQtySubBal.ConfigSelect
        Dim f As frmQtySLdg
        ' Same activate-or-filter flow as the general ledger. Here the catch is empty, so an
        ' exception is neither logged nor shown; the same holds for the multi-column and item
        ' tiles below.
        Try
            '//判断窗体是否已加载，如加载则直接TOP如没有则加载窗体
            f = getLdgForm(eNoteType.QtySubLdg, "")
            If f.Visible Then
                f.Activate()
            Else
                If f.QSlFilterTemp.ShowDialog <> DialogResult.OK Then Exit Sub
                f.Show()
                f.LoadRefreshQtySLdg()
                f.WindowState = FormWindowState.Maximized
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub FCashJournal_ConfigSelect() Handles FCashJournal.ConfigSelect
        If gMainform Is Nothing Then Exit Sub
        ' The cash and bank journals take the same CallFrmSubLdg path as the sub-ledger tile and
        ' differ only in the eNoteType passed.
        Call gMainform.CallFrmSubLdg(eNoteType.CashJournal)
    End Sub

    Private Sub FBankJournal_ConfigSelect() Handles FBankJournal.ConfigSelect
        If gMainform Is Nothing Then Exit Sub
        Call gMainform.CallFrmSubLdg(eNoteType.BankJournal)
    End Sub

    Private Sub FMCLedger_ConfigSelect() Handles FMCLedger.ConfigSelect
        Dim f As frmMCLdg

        Try
            '//判断窗体是否已加载，如加载则直接TOP如没有则加载窗体
            f = getLdgForm(eNoteType.MCLdg, "")
            If f.Visible Then
                f.Activate()
            Else
                ' On OK from MCFilterTemp the form is shown, LoadRefreshMCLdg fills it, and then
                ' it is maximized.
                If f.MCFilterTemp.ShowDialog <> DialogResult.OK Then Exit Sub
                f.Show()
                f.LoadRefreshMCLdg()
                f.WindowState = FormWindowState.Maximized
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub FItemGenldg_ConfigSelect() Handles FItemGenldg.ConfigSelect
        Dim f As frmItemGen
        Try
            '//判断窗体是否已加载，如加载则直接TOP如没有则加载窗体
            f = getLdgForm(eNoteType.ItemGenLdg, "")
            If f.Visible Then
                f.Activate()
            Else
                ' Filtering uses ItemGlFltTemp on a frmItemGen obtained for eNoteType.ItemGenLdg.
                If f.ItemGlFltTemp.ShowDialog <> DialogResult.OK Then Exit Sub
                f.Show()
                f.LoadRefreshItemGenLdg()
                f.WindowState = FormWindowState.Maximized
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub FItemSubldg_ConfigSelect() Handles FItemSubldg.ConfigSelect
        Dim f As frmItemSubLdg
        Try
            '//判断窗体是否已加载，如加载则直接TOP如没有则加载窗体
            f = getLdgForm(eNoteType.ItemSubLdg, "")
            If f.Visible Then
                f.Activate()
            Else
                If f.ItemSubFtTemp.ShowDialog <> DialogResult.OK Then Exit Sub
                f.Show()
                ' LoadRefreshItemSubLdg is the only refresh call in this class that takes an
                ' argument.
                f.LoadRefreshItemSubLdg("")
                f.WindowState = FormWindowState.Maximized
            End If

        Catch ex As Exception

        End Try

    End Sub

End Class
