' Shows two tiles, one for the cash journal and one for the bank deposit journal, each opening its
' ledger form. Load fetches the tile pictures from the "UnPrint.Image" resources, places both
' tiles side by side in one row and adds them. Each tile's ConfigSelect handler gets its ledger
' form from PubModel.getLdgForm. If that form is already visible, it is reactivated. Otherwise the
' form's filter dialog must return OK before the form is shown, reloaded and maximized.
Imports UnPrint.PubModel
Public Class sCLLeg
    Private WithEvents FCashJnl As New SetSystemConfig("现金日记账")
    Private WithEvents FBankJnl As New SetSystemConfig("银行存款日记账")

    Private Sub SystemConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim mWidth, mHeight As Integer
            Dim rm As System.Resources.ResourceManager = New System.Resources.ResourceManager("UnPrint.Image", Me.GetType().Assembly)
            FCashJnl.Image = DirectCast(rm.GetObject("ICON_20"), System.Drawing.Image)
            FBankJnl.Image = DirectCast(rm.GetObject("ICON_06"), System.Drawing.Image)

            rm.ReleaseAllResources()

            '开始初始化内部控件
            mWidth = (Me.Width - FCashJnl.Width * 3) \ 4 - 5
            ' This value serves only as the base for the next line. With Height 400 and tile
            ' height 120, the result is (400-240)\3-30 = 23, and the next line turns it into
            ' 23*2+120-55 = 111.
            mHeight = (Me.Height - FCashJnl.Height * 2) \ 3 - 30

            mHeight = mHeight * 2 + FCashJnl.Height - 55
            FCashJnl.Location = New Point(mWidth, mHeight)
            FBankJnl.Location = New Point(FCashJnl.Width + 2 * mWidth, mHeight)

            With Controls
                .Add(FCashJnl)
                .Add(FBankJnl)
            End With

        Catch ex As Exception
            WriteErrorLogs(ex.ToString())
        End Try
    End Sub

#Region "跳转至财务帐"
    Private Sub FBankJnl_ConfigSelect() Handles FBankJnl.ConfigSelect
        ' Any exception here, including a failed cast, is logged as in the Load handler and
        ' shown to the user.
        Try
            ' The empty second argument is passed as it stands, and the result must really be a
            ' frmBankJnl, because CType throws otherwise.
            Dim mfrm As frmBankJnl = CType(PubModel.getLdgForm(eNoteType.BankJnl, ""), frmBankJnl)
            ' A visible form is only brought forward, so its current filter and data are kept.
            If mfrm.Visible = True Then
                mfrm.Activate()
            Else
                ' Cancelling the filter dialog leaves the form hidden and unloaded. The order
                ' Show, then reload, then maximize means the data is refreshed on a form that is
                ' already displayed.
                If (mfrm.CJnlFltTemp.ShowDialog() = DialogResult.OK) Then '弹出对话框要求输入查询条件
                    mfrm.Show()
                    mfrm.LoadRefreshCJnlLdg() '重新加载数据
                    mfrm.WindowState = FormWindowState.Maximized
                    Return
                Else
                    Return
                End If
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString())
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub FCashJnl_ConfigSelect() Handles FCashJnl.ConfigSelect
        Try
            ' Same flow as the bank journal handler, using the cash journal form type and note
            ' type. A cast failure here is also logged and shown in a message box.
            Dim mfrm As frmCashJnl = CType(PubModel.getLdgForm(eNoteType.CashJnl, ""), frmCashJnl)
            If mfrm.Visible = True Then
                mfrm.Activate()
            Else
                ' Only an OK result shows the form and reloads the ledger for the chosen
                ' conditions. Any other result returns with nothing shown.
                If (mfrm.CJnlFltTemp.ShowDialog() = DialogResult.OK) Then '弹出对话框要求输入查询条件
                    mfrm.Show()
                    mfrm.LoadRefreshCJnlLdg() '重新加载数据
                    mfrm.WindowState = FormWindowState.Maximized
                    Return
                Else
                    Return
                End If
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString())
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region


End Class
