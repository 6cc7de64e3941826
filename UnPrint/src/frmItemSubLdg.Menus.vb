' Code-behind for a ledger form's menu and toolbar handling. Menu clicks and toolbar button events
' both go to shared helpers: filtering, toggling the tree, and moving ActiveAcctRow before calling
' RefreshLedgerData to reload the ledger. The print actions are passed on to ISubNotePrint.
' getPrevNextQueryData returns the text for one ledger column from the current row in g_DataV. For
' the period-total and year-to-date rows it uses the accumulated totals instead.
Partial Public Class frmItemSubLdg
    Inherits frmCommon

#Region "//声明"

#End Region

#Region "//菜单事件"

    Private Sub MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Does nothing unless gMainform.ISActiveChild reports this form. Every other branch below
        ' relies on this check having passed.
        If gMainform.ISActiveChild(Me) = False Then Exit Sub
        ' The CType throws if sender is not a UMenuItem. That happens before the Try, so the
        ' handler's catch does not report it.
        Dim tMenuItem As UMenuItem = CType(sender, UMenuItem)
        Try
            Select Case tMenuItem.Name
                Case "NotePrintSet"
                    ISubNotePrint.ButtonClick(NotePrint.MenuValue.PrintSet)
                Case "Design"
                    ISubNotePrint.ButtonClick(NotePrint.MenuValue.Design)
                Case "NotePrintSetup"
                    ISubNotePrint.ButtonClick(NotePrint.MenuValue.Print)
                Case "NotePrintView"
                    ISubNotePrint.ButtonClick(NotePrint.MenuValue.PrintView)
                Case "NotePrintViewNext"
                    If MessageBox.Show("确定要连续打印预览吗？", "信息提示", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                    Me.Cursor = Cursors.WaitCursor
                    ' ChkNotePrintViewNext is set only for the length of this PrintView call. The
                    ' Finally clears it and restores the cursor even if the preview throws, and
                    ' the outer Catch then logs the error.
                    ChkNotePrintViewNext = True
                    Try
                        ISubNotePrint.ButtonClick(NotePrint.MenuValue.PrintView)
                    Finally
                        ChkNotePrintViewNext = False
                        Me.Cursor = Cursors.Default
                    End Try
                Case "Filter" '过滤
                    SldgFilter()
                Case "ShowTree"
                    CallChekedShowTree()
                Case "LedgerFont" '设置字体
                    ' Changing the font is skipped when ItemSubCount is zero.
                    If Me.ItemSubCount = 0 Then Exit Sub
                    ItemSLdg.Font = GLApp.SetLedgerFont("ItemSubLdg")
                Case "ResetColWidth" '恢复列宽
                    InitLdgColWidth()
                ' First and Refresh do the same thing: reset to row 0 and reload.
                Case "ItemFirst", "Refresh"
                    ActiveAcctRow = 0
                    RefreshLedgerData(ActiveAcctRow)
                Case "ItemPre"
                    ActiveAcctRow = ActiveAcctRow - 1
                    RefreshLedgerData(ActiveAcctRow)
                Case "ItemNext"
                    ActiveAcctRow = ActiveAcctRow + 1
                    RefreshLedgerData(ActiveAcctRow)
                Case "ItemLast"
                    ' The last row is SubAcctCount - 1 because rows are indexed from zero. For
                    ' example, 8 accounts puts the last row at index 7.
                    ActiveAcctRow = SubAcctCount - 1
                    RefreshLedgerData(ActiveAcctRow)
                Case "ToolBars"
                    ShowToolBars(ISubNotePrint)
                Case "ExportExcel"
                    SaveToExcel(tSub, FTypes.SubLdg, Nothing, iCyMode, "", "")
            End Select
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "31001", "菜单处理出错。", "")
        End Try
    End Sub
#End Region

    '//显示分类科目目录树
    Private Sub CallChekedShowTree()
        If CheckedShowTree = True Then
            TreeView.Visible = True
            ItemSLdg.Dock = DockStyle.Fill
            CheckedShowTree = False
        Else
            TreeView.Visible = False
            CheckedShowTree = True
        End If
    End Sub


    '//处理工具栏按钮事件
    Private Sub SubNotePrint_BottonClick(ByVal btn As ButtonValue) Handles ISubNotePrint.BottonClick
        ' This mirrors the menu navigation branches, so a change to one should be made in both.
        ' Exit closes the form.
        Try
            Select Case btn
                Case ButtonValue.Filter
                    SldgFilter()
                Case ButtonValue.ShowTree
                    CallChekedShowTree()
                Case ButtonValue.First, ButtonValue.Refresh
                    ActiveAcctRow = 0
                    RefreshLedgerData(ActiveAcctRow)
                Case ButtonValue.Last
                    ActiveAcctRow = SubAcctCount - 1
                    RefreshLedgerData(ActiveAcctRow)
                Case ButtonValue.Pre
                    ActiveAcctRow = ActiveAcctRow - 1
                    RefreshLedgerData(ActiveAcctRow)
                Case ButtonValue.Next
                    ActiveAcctRow = ActiveAcctRow + 1
                    RefreshLedgerData(ActiveAcctRow)
                Case ButtonValue.Exit
                    Me.Close()
            End Select
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "31002", "工具箱加载错误。", "")
        End Try
    End Sub

    ''' <summary>
    ''' mszKey names a column and mszText receives its text through ByRef. A key that matches no
    ''' case leaves mszText as the caller passed it.
    ''' </summary>
    Private Sub getPrevNextQueryData(ByRef mszKey As String, ByRef mszText As String)
        '借方余额不一样，贷方余额不一样，求期初，期末，各科目方向可能不同，求的期初、期末绝对值如果不一样就会出错，所以应该区分各科目方向，期初，期末。
        Dim mStrBalanceFDC As String = getstrBalanceFDC(FEndBal_B)
        Select Case mszKey
            Case "Debit" : mszText = g_DataV.mDebit
            Case "Credit" : mszText = g_DataV.mCredit
            Case "DebitFor"
                mszText = g_DataV.mDebit
                ' A foreign-currency column with a debit amount shows mAmountFor instead.
                If g_DataV.mDebit <> 0 Then mszText = g_DataV.mAmountFor
            Case "CreditFor"
                mszText = g_DataV.mCredit
                If g_DataV.mCredit <> 0 Then mszText = g_DataV.mAmountFor
            Case "DC" : mszText = mStrBalanceFDC
            Case "Balance"
                mszText = Nes(FEndBal_B)
            Case "BalanceFor"
                mszText = Nes(FEndBal)
        End Select
        ' The row labels must match exactly, including the three leading spaces. Any other label
        ' keeps the values from the row itself.
        If g_DataV.mExp = "   本 期 合 计" Then
            Select Case mszKey
                Case "Debit"
                    mszText = g_DeBal
                    ' In glTypeForCy mode, the Debit and Credit columns switch to the B-suffixed
                    ' totals. DebitFor and CreditFor keep the plain totals.
                    If iCyMode = glTypeForCy Then mszText = g_DeBalB
                Case "Credit"
                    mszText = g_CrBal
                    If iCyMode = glTypeForCy Then mszText = g_CrBalB
                Case "DebitFor"
                    mszText = g_DeBal
                Case "CreditFor"
                    mszText = g_CrBal
                Case "DC"
                    mszText = mStrBalanceFDC
                Case "Balance"
                    ' The balance shows 0 only when the direction text is "平" and either total
                    ' pair is equal. Example: g_DeBal = 500, g_CrBal = 500 and direction "平" give
                    ' mszText = "0". With the same totals and a different direction, the result
                    ' falls back to Nes(FEndBal_B).
                    If (g_DeBal = g_CrBal Or g_DeBalB = g_CrBalB) And mStrBalanceFDC = "平" Then
                        mszText = 0
                    Else
                        mszText = Nes(FEndBal_B)
                    End If
                Case "BalanceFor"
                    If (g_DeBal = g_CrBal Or g_DeBalB = g_CrBalB) And mStrBalanceFDC = "平" Then
                        mszText = 0
                    Else
                        mszText = Nes(FEndBal)
                    End If
            End Select
        ElseIf g_DataV.mExp = "   本 年 累 计" Then
            Select Case mszKey
                Case "Debit"
                    mszText = g_YtdDeBal
                    If iCyMode = glTypeForCy Then mszText = g_YtdDeBalB
                Case "Credit"
                    mszText = g_YtdCrBal
                    If iCyMode = glTypeForCy Then mszText = g_YtdCrBalB
                Case "DebitFor"
                    mszText = g_YtdDeBal
                Case "CreditFor"
                    mszText = g_YtdCrBal
                Case "DC"
                    mszText = mStrBalanceFDC
                Case "Balance"
                    ' Uses the same balanced-to-zero test as the period-total row, applied to the
                    ' year-to-date pairs.
                    If (g_YtdDeBal = g_YtdCrBal Or g_YtdDeBalB = g_YtdCrBalB) And mStrBalanceFDC = "平" Then
                        mszText = 0
                    Else
                        mszText = Nes(FEndBal_B)
                    End If
                Case "BalanceFor"
                    If (g_YtdDeBal = g_YtdCrBal Or g_YtdDeBalB = g_YtdCrBalB) And mStrBalanceFDC = "平" Then
                        mszText = 0
                    Else
                        mszText = Nes(FEndBal)
                    End If
            End Select
        End If
    End Sub

End Class
