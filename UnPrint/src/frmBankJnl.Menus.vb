' Dispatches the bank journal form's menu and toolbar commands to printing, filtering, tree
' toggling, column and font setup, account navigation and Excel export, and supplies per-field
' values for print output. Menu clicks and toolbar buttons share the navigation logic: both move
' ActiveAcctRow and pass it to RefreshLedgerData. getPrevNextQueryData fills one field by key from
' the current row in g_DataV. It overrides balances and totals for the period-total and
' year-to-date rows.
Option Strict Off
Option Explicit On
Imports System.Management
Imports System.Data.OleDb
Imports System.Data.OracleClient

Partial Public Class frmBankJnl
	Inherits frmCommon

    Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Ignores the click unless gMainform reports this form as its active child.
        If Not gMainform.ISActiveChild(Me) Then Exit Sub
        Dim tMenuItem As UMenuItem = CType(sender, UMenuItem)
        Try
            Select Case tMenuItem.Name
                Case "NotePrintSet"
                    Me.BJnlNPrint.ButtonClick(NotePrint.MenuValue.PrintSet)
                Case "Design"
                    Me.BJnlNPrint.ButtonClick(NotePrint.MenuValue.Design)
                Case "NotePrintSetup"
                    Me.BJnlNPrint.ButtonClick(NotePrint.MenuValue.Print)
                Case "NotePrintView"
                    Me.BJnlNPrint.ButtonClick(NotePrint.MenuValue.PrintView)
                Case "NotePrintViewNext"
                    ' No is the default button, and answering No leaves before any preview starts.
                    If MessageBox.Show("确定要连续打印预览吗？", "信息提示", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then Exit Sub
                    Me.Cursor = Cursors.WaitCursor
                    ' The Finally block clears the continuous-preview flag and restores the cursor
                    ' even if the preview throws, so the flag is set only for the duration of this
                    ' one call.
                    ChkNotePrintViewNext = True
                    Try
                        Me.BJnlNPrint.ButtonClick(NotePrint.MenuValue.PrintView)
                    Finally
                        ChkNotePrintViewNext = False
                        Me.Cursor = Cursors.Default
                    End Try
                Case "Filter" '过滤
                    CJnlldgFilter()
                Case "ShowTree"
                    CallChekedShowTree()
                Case "LedgerFont" '账本字体设置
                    ' The font dialog is skipped when CCounts is zero.
                    If CCounts = 0 Then Exit Sub
                    Me.BJnlLdg.Font = SetLedgerFont("BankJnl")
                Case "ResetColWidth"
                    InitLdgColWidth()
                Case "First", "Refresh"
                    ' First and Refresh both reload from index 0.
                    ActiveAcctRow = 0
                    RefreshLedgerData(ActiveAcctRow)
                Case "Pre"
                    ' Pre and Next shift the index by one with no bounds check here, and
                    ' RefreshLedgerData receives the shifted value.
                    ActiveAcctRow -= 1
                    RefreshLedgerData(ActiveAcctRow)
                Case "Next"
                    ActiveAcctRow += 1
                    RefreshLedgerData(ActiveAcctRow)
                Case "Last"
                    ' The last index is count minus one, so with 5 accounts this loads row 4.
                    ActiveAcctRow = CAcctCount - 1
                    RefreshLedgerData(ActiveAcctRow)
                Case "ToolBars"
                    ShowToolBars(BJnlNPrint)
                Case "ExportExcel"
                    SaveToExcel(dtCash, FTypes.BankJnl, Nothing, iCyMode, "银行存款", "银行存款")
            End Select
        Catch ex As Exception
            ' The error is logged in full before the user sees message code 34001.
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "34001", "菜单处理出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' The flag holds the next action rather than the current visibility: True shows the tree and
    ''' sets the ledger to fill, False hides the tree. Hiding leaves the ledger's Dock unchanged.
    ''' </summary>
    Private Sub CallChekedShowTree()
        If CheckedShowTree Then
            Me.TreeView.Visible = True
            Me.BJnlLdg.Dock = DockStyle.Fill
            CheckedShowTree = False
        Else
            Me.TreeView.Visible = False
            CheckedShowTree = True
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the menu's navigation cases, adds Exit, and reports failures with code 34002 instead
    ''' of 34001.
    ''' </summary>
    Private Sub BJnlNPrint_BottonClick(ByVal btn As ButtonValue) Handles BJnlNPrint.BottonClick
        Try
            Select Case btn
                Case ButtonValue.Filter '过滤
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
                    ActiveAcctRow -= 1
                    RefreshLedgerData(ActiveAcctRow)
                Case ButtonValue.Next
                    ActiveAcctRow += 1
                    RefreshLedgerData(ActiveAcctRow)
                Case ButtonValue.Exit
                    Me.Close()
            End Select
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "34002", "工具箱加载错误。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Any key not matched below leaves mszText as the caller passed it. Steps run in order: row
    ''' debit/credit, then the balance display setting, then overrides for summary rows, so later
    ''' steps win.
    ''' </summary>
    Private Sub getPrevNextQueryData(ByRef mszKey As String, ByRef mszText As String)
        ' Computed once from FEndBal_B and reused for the DC field and for the zero-balance test
        ' on summary rows.
        Dim mszDC As String = getstrBalanceFDC(FEndBal_B)
        Select Case mszKey
            Case "Debit"
                mszText = g_DataV.mDebit
            Case "Credit"
                mszText = g_DataV.mCredit
            Case "DebitFor"
                mszText = g_DataV.mDebit
                ' A row with a debit shows mAmountFor in the foreign debit column instead.
                If g_DataV.mDebit <> 0 Then mszText = g_DataV.mAmountFor
            ' Same rule as DebitFor: a nonzero credit shows mAmountFor.
            Case "CreditFor"
                mszText = g_DataV.mCredit
                If g_DataV.mCredit <> 0 Then mszText = g_DataV.mAmountFor
        End Select
        ' When schkDisplayMoney is off, ordinary rows show balances as 0 and a blank DC.
        If CJnlFltTemp.schkDisplayMoney Then
            If mszKey = "DC" Then mszText = mszDC
            If mszKey = "Balance" Then mszText = Nes(FEndBal_B)
            If mszKey = "BalanceFor" Then mszText = Nes(FEndBal)
        Else
            If mszKey = "Balance" Or mszKey = "BalanceFor" Then mszText = 0
            If mszKey = "DC" Then mszText = ""
        End If
        ' Summary rows are recognised by exact text, including the three leading spaces. Their
        ' values replace whatever the display setting produced above.
        If g_DataV.mExp = "   本 期 合 计" Then
            Select Case mszKey
                Case "Debit" : mszText = cn_DeBal
                Case "Credit" : mszText = cn_CrBal
                Case "DebitFor"
                    mszText = cn_DeBalFor
                    ' Outside the foreign-currency mode, the foreign columns show the local
                    ' totals.
                    If iCyMode <> glTypeForCy Then mszText = cn_DeBal
                Case "CreditFor"
                    mszText = cn_CrBalFor
                    If iCyMode <> glTypeForCy Then mszText = cn_CrBal
                Case "DC" : mszText = mszDC
                Case "Balance"
                    ' Zero is shown only when mszDC is "平" and either the local or the foreign
                    ' totals match. For example, debit 100 and credit 100 give 0; otherwise the
                    ' result is Nes(FEndBal_B).
                    If (cn_DeBal = cn_CrBal Or cn_DeBalFor = cn_CrBalFor) And mszDC = "平" Then
                        mszText = 0
                    Else
                        mszText = Nes(FEndBal_B)
                    End If
                Case "BalanceFor"
                    If (cn_DeBal = cn_CrBal Or cn_DeBalFor = cn_CrBalFor) And mszDC = "平" Then
                        mszText = 0
                    Else
                        mszText = Nes(FEndBal)
                    End If
            End Select
        ElseIf g_DataV.mExp = "   本 年 累 计" Then
            ' Year-to-date rows apply the same rules using the cn_Ytd totals.
            Select Case mszKey
                Case "Debit" : mszText = cn_YtdDeBal
                Case "Credit" : mszText = cn_YtdCrBal
                Case "DebitFor"
                    mszText = cn_YtdDeBalFor
                    If iCyMode <> glTypeForCy Then mszText = cn_YtdDeBal
                Case "CreditFor"
                    mszText = cn_YtdCrBalFor
                    If iCyMode <> glTypeForCy Then mszText = cn_YtdCrBal
                Case "DC" : mszText = mszDC
                Case "Balance"
                    If (cn_YtdDeBal = cn_YtdCrBal Or cn_YtdDeBalFor = cn_YtdCrBalFor) And mszDC = "平" Then
                        mszText = 0
                    Else
                        mszText = Nes(FEndBal_B)
                    End If
                Case "BalanceFor"
                    If (cn_YtdDeBal = cn_YtdCrBal Or cn_YtdDeBalFor = cn_YtdCrBalFor) And mszDC = "平" Then
                        mszText = 0
                    Else
                        mszText = Nes(FEndBal)
                    End If
            End Select
        End If

    End Sub
End Class
