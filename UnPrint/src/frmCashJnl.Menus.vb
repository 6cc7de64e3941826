' Routes the cash journal form's menu items and print-toolbar buttons to printing, filtering, tree
' toggling, font, column width, Excel export and account navigation, and supplies the cell text
' for each printed journal line. Both MenuItem_Click and CJnlNPrint_BottonClick move between
' accounts the same way: they change the shared ActiveAcctRow index and then pass it to
' RefreshLedgerData. getPrevNextQueryData fills one column value at a time from g_DataV and the
' running totals, and later rules override earlier ones. Option Strict Off lets numbers be
' assigned into String variables here and lets the dialog result be held as MsgBoxResult.
Option Strict Off
Option Explicit On

Partial Public Class frmCashJnl
    Inherits frmCommon

#Region "定义和声明"
#End Region

#Region "菜单和工具栏事件"

    ''' <summary>
    ''' Handles every shared menu item. Only the form that is the active child reacts, so other open
    ''' journal forms ignore the click. Any exception is logged and shown with code 33001 instead of
    ''' escaping the handler.
    ''' </summary>
    Private Sub MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '菜单事件处理
        If gMainform.ISActiveChild(Me) = False Then
            Exit Sub
        End If
        Dim Item As UMenuItem = CType(sender, UMenuItem)
        Try
            ' The four print items map their names to a NotePrint.MenuValue and forward it to the
            ' print toolbar, reusing its own button handling.
            Dim bValue As NotePrint.MenuValue
            Select Case Item.Name
                Case "NotePrintSet"
                    bValue = NotePrint.MenuValue.PrintSet
                    CJnlNPrint.ButtonClick(bValue)
                Case "Design"
                    bValue = NotePrint.MenuValue.Design
                    CJnlNPrint.ButtonClick(bValue)
                Case "NotePrintSetup"
                    bValue = NotePrint.MenuValue.Print
                    CJnlNPrint.ButtonClick(bValue)
                Case "NotePrintView"
                    bValue = NotePrint.MenuValue.PrintView
                    CJnlNPrint.ButtonClick(bValue)
                Case "NotePrintViewNext"
                    '连续预览单据
                    Dim MsgBoxRslt As MsgBoxResult
                    ' Button2 makes No the default, so pressing Enter cancels the continuous
                    ' preview.
                    MsgBoxRslt = MessageBox.Show("确定要连续打印预览吗？", "信息提示", MessageBoxButtons.YesNo, _
                                                 MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                    If MsgBoxRslt = MsgBoxResult.No Then
                        Exit Sub
                    End If
                    Cursor = Cursors.WaitCursor ' Cursor 改变
                    ' The flag is raised only for this one preview call. The Finally block lowers
                    ' it and restores the cursor even when the preview throws, so a later single
                    ' preview does not run in continuous mode.
                    ChkNotePrintViewNext = True
                    Try
                        CJnlNPrint.ButtonClick(NotePrint.MenuValue.PrintView)
                    Finally
                        ChkNotePrintViewNext = False
                        Cursor = Cursors.Default ' Cursor 改变为默认
                    End Try
                Case "Filter"
                    CJnlldgFilter()
                Case "ShowTree"
                    CallChekedShowTree()
                Case "LedgerFont"
                    ' With no accounts loaded (CCounts = 0), the font dialog is skipped.
                    If CCounts = 0 Then
                        Exit Sub
                    End If
                    'add 2006-03-16
                    CJnlLdg.Font = SetLedgerFont("CashJnl")
                Case "ResetColWidth"
                    InitLdgColWidth()
                Case "First", "Refresh"
                    ' Navigation sets the shared index before refreshing. Last uses CAcctCount -
                    ' 1, so with 5 accounts it moves to row 4.
                    ActiveAcctRow = 0
                    RefreshLedgerData(ActiveAcctRow)
                Case "Pre"
                    ActiveAcctRow = ActiveAcctRow - 1
                    RefreshLedgerData(ActiveAcctRow)
                Case "Next"
                    ActiveAcctRow = ActiveAcctRow + 1
                    RefreshLedgerData(ActiveAcctRow)
                Case "Last"
                    ActiveAcctRow = CAcctCount - 1
                    RefreshLedgerData(ActiveAcctRow)
                Case "ToolBars"
                    ShowToolBars(CJnlNPrint)
                    'add 2006-11-09--2006-11-09
                Case "ExportExcel"
                    ' Exports dtCash with the current currency mode iCyMode.
                    SaveToExcel(dtCash, FTypes.CashJnl, Nothing, iCyMode, "", "")
            End Select
            '------ END -----
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)  'add 2006-05-08
            ''出错！
            MsgShow(ex, "33001", "菜单处理出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the tree, using CheckedShowTree as the next action to take. When it is True, the
    ''' tree is shown, the ledger is set to fill, and the flag is cleared. When it is False, the
    ''' tree is hidden and the flag is set, so each call flips the state.
    ''' </summary>
    Private Sub CallChekedShowTree()
        '显示树型科目列表
        If CheckedShowTree Then
            Me.TreeView.Visible = True
            CJnlLdg.Dock = DockStyle.Fill
            CheckedShowTree = False
        Else
            Me.TreeView.Visible = False
            CheckedShowTree = True
        End If
    End Sub

    ''' <summary>
    ''' Toolbar counterpart of MenuItem_Click with the same navigation rules, plus Exit, which
    ''' closes the form. Errors are logged and reported with code 33002.
    ''' </summary>
    Private Sub CJnlNPrint_BottonClick(ByVal btn As ButtonValue) Handles CJnlNPrint.BottonClick
        Try
            Select Case btn
                Case ButtonValue.Filter
                    CJnlldgFilter()
                Case ButtonValue.ShowTree
                    CallChekedShowTree()
                Case ButtonValue.Refresh, ButtonValue.First
                    ActiveAcctRow = 0
                    RefreshLedgerData(ActiveAcctRow)
                Case ButtonValue.Last
                    ActiveAcctRow = CAcctCount - 1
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
            WriteErrorLogs(ex.ToString)  'add 2006-05-08
            ''工具箱加载错误。
            MsgShow(ex, "33002", "工具箱加载错误。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Sets mszText for the column named by mszKey on the current line in g_DataV. Keys that match
    ''' no case leave mszText as it was passed in. Three passes run in order, so later ones win:
    ''' plain amounts, then balance visibility, then totals for summary lines.
    ''' </summary>
    Private Sub getPrevNextQueryData(ByRef mszKey As String, ByRef mszText As String)
        '一行票据处理   :与格式相关  格式有改变  2006-11-17
        Dim szDC_B As String
        'FEndBal_B=>期初+借方累计-贷方累计  
        'add 2005-11-17
        szDC_B = getstrBalanceFDC(FEndBal_B)
        Select Case mszKey
            Case "Debit"     ''借方
                mszText = g_DataV.mDebit
            Case "Credit"
                mszText = g_DataV.mCredit
            Case "DebitFor"   '借方外币
                mszText = g_DataV.mAmountFor
                ' The foreign columns show mAmountFor only when the base amount on that side is
                ' not 0.
                If g_DataV.mDebit = 0 Then mszText = 0
            ' For example, mDebit 0, mCredit 200 and mAmountFor 30 give DebitFor 0 and CreditFor
            ' 30.
            Case "CreditFor"
                mszText = g_DataV.mAmountFor '贷方外币
                If g_DataV.mCredit = 0 Then mszText = 0
        End Select
        'add 2006-05-08
        If CJnlFltTemp.schkDisplayMoney Then
            'add 2005-10-13
            If mszKey = "DC" Then mszText = szDC_B
            ' When balances are shown, Balance uses the base ending balance FEndBal_B and
            ' BalanceFor uses the foreign FEndBal, both passed through Nes.
            If mszKey = "Balance" Then mszText = Nes(FEndBal_B)
            If mszKey = "BalanceFor" Then mszText = Nes(FEndBal)
            'add end
        Else
            'add 2006-03-19
            If mszKey = "Balance" Or mszKey = "BalanceFor" Then mszText = 0
            ' Hidden balances print as 0, with an empty direction.
            If mszKey = "DC" Then mszText = "" '零
            'add end
        End If

        '-------- 本期累计 20060209 begin
        '1----外币借方 palance debit
        'add-begin 2005-10-15
        If g_DataV.mExp = "   本 期 合 计" Then   '本行是 "合计"
            ' On the period-total line, the debit and credit columns take the period totals
            ' instead of the line amounts. Outside foreign-currency mode (iCyMode <> glTypeForCy),
            ' the foreign columns repeat the base totals.
            Select Case mszKey
                Case "Debit"   '期末借方
                    mszText = cn_DeBal
                Case "Credit"  '期末贷方
                    mszText = cn_CrBal
                Case "DebitFor" '期末借方外币
                    mszText = cn_DeBalFor
                    If iCyMode <> glTypeForCy Then mszText = cn_DeBal
                Case "CreditFor" '期末贷方外币
                    mszText = cn_CrBalFor
                    If iCyMode <> glTypeForCy Then mszText = cn_CrBal
                Case "DC"
                    mszText = szDC_B
                Case "Balance" '余额
                    ' The balance is forced to 0 only when the direction is 平 and either the base
                    ' or the foreign totals match, for example cn_DeBal 500 and cn_CrBal 500.
                    ' Otherwise the ending balance is shown, even when the display-money option
                    ' hid it in the earlier pass.
                    If (((cn_DeBal = cn_CrBal) Or (cn_DeBalFor = cn_CrBalFor)) And szDC_B = "平") Then
                        mszText = 0
                    Else
                        mszText = Nes(FEndBal_B)
                    End If
                Case "BalanceFor" '余额外币
                    If (((cn_DeBal = cn_CrBal) Or (cn_DeBalFor = cn_CrBalFor)) And szDC_B = "平") Then
                        mszText = 0
                    Else
                        mszText = Nes(FEndBal)
                    End If
            End Select
            '----
        ElseIf g_DataV.mExp = "   本 年 累 计" Then
            ' The year-to-date line follows the same rules, using the cn_Ytd totals.
            Select Case mszKey
                Case "Debit"   '累计借方
                    mszText = cn_YtdDeBal
                Case "Credit"  '累计贷方
                    mszText = cn_YtdCrBal
                Case "DebitFor" '累计借方外币
                    mszText = cn_YtdDeBalFor
                    If iCyMode <> glTypeForCy Then mszText = cn_YtdDeBal
                Case "CreditFor" '累计贷方外币
                    mszText = cn_YtdCrBalFor
                    If iCyMode <> glTypeForCy Then mszText = cn_YtdCrBal
                Case "DC"
                    mszText = szDC_B
                Case "Balance" '余额
                    If (((cn_YtdDeBal = cn_YtdCrBal) Or (cn_YtdDeBalFor = cn_YtdCrBalFor)) And szDC_B = "平") Then
                        mszText = 0
                    Else
                        mszText = Nes(FEndBal_B)
                    End If
                Case "BalanceFor" '余额外币
                    If (((cn_YtdDeBal = cn_YtdCrBal) Or (cn_YtdDeBalFor = cn_YtdCrBalFor)) And szDC_B = "平") Then
                        mszText = 0
                    Else
                        mszText = Nes(FEndBal)
                    End If
            End Select
        End If
    End Sub
#End Region


End Class
