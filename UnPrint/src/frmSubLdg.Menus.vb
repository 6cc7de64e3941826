' Routes the ledger form's menu commands and print-toolbar buttons to printing, filtering, tree
' toggling, font, column-width, export and account-navigation actions. The Pre, Next, First,
' Refresh and Last branches set ActiveAcctRow first and then pass it to RefreshLedgerData, so the
' stored row and the loaded account always match. getPrevNextQueryData supplies one field value at
' a time for printed rows, taken from the current row in Utility.g_DataV and from the period and
' year totals in GLApp. Exceptions are logged and shown with a numeric message code instead of
' being rethrown.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class frmSubLdg
    Inherits UnPrint.frmCommon

    Private Sub MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Menu items can be shared by several child windows, so only the active child acts on a
        ' click.
        If Not PubModel.gMainform.ISActiveChild(Me) Then Exit Sub
        Dim oMnuItem As UnPrint.UMenuItem
        ' The menu item's Name selects the action; a name not listed below does nothing.
        oMnuItem = CType(sender, UnPrint.UMenuItem)
        Try
            Select Case oMnuItem.Name
                Case "NotePrintSet"
                    Me.SubNotePrint.ButtonClick(NotePrint.MenuValue.PrintSet)
                    Return
                Case "Design"
                    Me.SubNotePrint.ButtonClick(NotePrint.MenuValue.Design)
                    Return
                Case "NotePrintSetup"
                    Me.SubNotePrint.ButtonClick(NotePrint.MenuValue.Print)
                    Return
                Case "NotePrintView"
                    Me.SubNotePrint.ButtonClick(NotePrint.MenuValue.PrintView)
                    Return
                Case "NotePrintViewNext"
                    If System.Windows.Forms.MessageBox.Show("确定要连续打印预览吗？", "信息提示", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then Exit Sub

                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                    ' ChkNotePrintViewNext stays set only for the length of this preview call.
                    ' Finally clears it and restores the cursor even if the preview throws, so
                    ' later single previews are not treated as continuous.
                    ChkNotePrintViewNext = True
                    Try
                        Me.SubNotePrint.ButtonClick(NotePrint.MenuValue.PrintView)
                    Finally
                        ChkNotePrintViewNext = False
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                    End Try
                    Return

                Case "Filter"
                    Me.SldgFilter()
                    Return
                Case "ShowTree"
                    Me.CallChekedShowTree()
                    Return
                Case "LedgerFont"
                    ' With no accounts loaded there is no grid to restyle.
                    If SubCounts = 0 Then Exit Sub

                    ' Each note type keeps its own saved font under its own key. Other note types
                    ' leave the font unchanged.
                    Select Case Me.NoteType
                        Case eNoteType.SubLdg
                            Me.Subldg.Font = GLApp.SetLedgerFont("SubLdg")
                        Case eNoteType.BankJournal
                            Me.Subldg.Font = GLApp.SetLedgerFont("BankJournal")
                        Case eNoteType.CashJournal
                            Me.Subldg.Font = GLApp.SetLedgerFont("CashJournal")
                    End Select
                Case "ResetColWidth"
                    Me.InitLdgColWidth()
                    Return
                Case "First", "Refresh"
                    Me.ActiveAcctRow = 0
                    Me.RefreshLedgerData(Me.ActiveAcctRow)
                Case "Pre"
                    Me.ActiveAcctRow = ActiveAcctRow - 1
                    Me.RefreshLedgerData(Me.ActiveAcctRow)
                Case "Next"
                    Me.ActiveAcctRow = ActiveAcctRow + 1
                    Me.RefreshLedgerData(Me.ActiveAcctRow)
                Case "Last"
                    ' The index is zero-based: with 5 accounts, Last selects row 4.
                    Me.ActiveAcctRow = Me.SubAcctCount - 1
                    Me.RefreshLedgerData(Me.ActiveAcctRow)
                Case "ToolBars"
                    PubModel.ShowToolBars(Me.SubNotePrint)
                Case "ExportExcel"
                    ' Exports the data in tSub using the current currency mode.
                    mdlExcel.SaveToExcel(Me.tSub, mdlExcel.FTypes.SubLdg, Nothing, iCyMode, "", "")
            End Select
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "25001", "菜单处理出错。", "")
        End Try

    End Sub

    ''' <summary>
    ''' CheckedShowTree records what the next toggle will do. True means the tree is hidden and will
    ''' be shown, with the ledger grid set to fill its area. False means the tree will be hidden.
    ''' </summary>
    Private Sub CallChekedShowTree()
        If Me.CheckedShowTree Then
            Me.TreeView.Visible = True
            Me.Subldg.Dock = DockStyle.Fill
            Me.CheckedShowTree = False
        Else
            Me.TreeView.Visible = False
            Me.CheckedShowTree = True
        End If
    End Sub

    ''' <summary>
    ''' Handles the same navigation, filter and tree actions as the menu for toolbar buttons, plus
    ''' Exit. It uses its own error code, 25002, so failures here can be told apart from menu
    ''' failures (25001).
    ''' </summary>
    Private Sub SubNotePrint_BottonClick(ByVal btn As UnPrint.ButtonValue) Handles SubNotePrint.BottonClick
        Try
            Select Case btn
                Case ButtonValue.Filter
                    Me.SldgFilter()
                Case ButtonValue.ShowTree
                    Me.CallChekedShowTree()
                Case ButtonValue.First, ButtonValue.Refresh
                    Me.ActiveAcctRow = 0
                    Me.RefreshLedgerData(Me.ActiveAcctRow)
                Case ButtonValue.Last
                    Me.ActiveAcctRow = Me.SubAcctCount - 1
                    Me.RefreshLedgerData(Me.ActiveAcctRow)
                Case ButtonValue.Pre
                    Me.ActiveAcctRow = ActiveAcctRow - 1
                    Me.RefreshLedgerData(Me.ActiveAcctRow)
                Case ButtonValue.Next
                    Me.ActiveAcctRow = ActiveAcctRow + 1
                    Me.RefreshLedgerData(Me.ActiveAcctRow)
                Case ButtonValue.Exit
                    Me.Close()
            End Select
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "25002", "工具箱加载错误。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Sets mszText to the printable value for field mszKey. mszKey is only read. Keys not handled
    ''' below leave mszText as it was passed in. With Option Strict Off, numeric values are
    ''' converted implicitly into the string.
    ''' </summary>
    Private Sub getPrevNextQueryData(ByRef mszKey As String, ByRef mszText As String)
        ' The debit/credit direction is taken from the base-currency ending balance. It is used
        ' both for the DC field and for the balanced test on total rows.
        Dim mszDC As String = Utility.getstrBalanceFDC(Me.FEndBal_B)
        Select Case mszKey
            Case "Debit"
                mszText = Utility.g_DataV.mDebit
            Case "Credit"
                mszText = Utility.g_DataV.mCredit
            Case "DebitFor"
                mszText = Utility.g_DataV.mDebit
                ' If the base debit is not zero, the amount in the other currency is printed instead.
                If Utility.g_DataV.mDebit <> 0 Then mszText = Utility.g_DataV.mAmountFor
            Case "CreditFor"
                mszText = Utility.g_DataV.mCredit
                ' Example: with mCredit = 0, CreditFor prints 0 even if mAmountFor holds a value.
                If Utility.g_DataV.mCredit <> 0 Then mszText = Utility.g_DataV.mAmountFor
        End Select
        ' Balance and direction are printed only when the filter's display-money option is on.
        ' Otherwise Balance prints 0 and DC prints empty.
        If SlFilterTemp.schkDisplayMoney Then
            If mszKey = "DC" Then mszText = mszDC
            If mszKey = "Balance" Then mszText = GLApp.Nes(Me.FEndBal_B)
            If mszKey = "BalanceFor" Then mszText = GLApp.Nes(Me.FEndBal)
        Else
            If mszKey = "Balance" Or mszKey = "BalanceFor" Then mszText = 0
            If mszKey = "DC" Then mszText = ""
        End If
        ' Summary rows are recognised by their exact explanation text, including the leading
        ' spaces. For those rows the rules below replace the row values set above.
        If Utility.g_DataV.mExp = "   本 期 合 计" Then
            Select Case mszKey
                Case "Debit"
                    mszText = GLApp.g_DeBal
                    ' In the currency mode equal to glTypeForCy, the Debit and Credit columns
                    ' print the B totals instead.
                    If Me.iCyMode = Utility.glTypeForCy Then mszText = GLApp.g_DeBalB
                Case "Credit"
                    mszText = GLApp.g_CrBal
                    If Me.iCyMode = Utility.glTypeForCy Then mszText = GLApp.g_CrBalB
                Case "DebitFor"
                    mszText = GLApp.g_DeBal
                Case "CreditFor"
                    mszText = GLApp.g_CrBal
                Case "DC"
                    mszText = mszDC
                Case "Balance"
                    ' Example: g_DeBal = 500, g_CrBal = 500 and direction "平" print a balance of
                    ' 0. Any other case prints Nes of the ending balance.
                    If (GLApp.g_DeBal = GLApp.g_CrBal Or GLApp.g_DeBalB = GLApp.g_CrBalB) And mszDC = "平" Then
                        mszText = 0
                    Else
                        mszText = GLApp.Nes(Me.FEndBal_B)
                    End If
                Case "BalanceFor"
                    If (GLApp.g_DeBal = GLApp.g_CrBal Or GLApp.g_DeBalB = GLApp.g_CrBalB) And mszDC = "平" Then
                        mszText = 0
                    Else
                        mszText = GLApp.Nes(Me.FEndBal)
                    End If
            End Select
        ElseIf Utility.g_DataV.mExp = "   本 年 累 计" Then
            Select Case mszKey
                Case "Debit"
                    mszText = GLApp.g_YtdDeBal
                    If Me.iCyMode = Utility.glTypeForCy Then mszText = GLApp.g_YtdDeBalB
                Case "Credit"
                    mszText = GLApp.g_YtdCrBal
                    If Me.iCyMode = Utility.glTypeForCy Then mszText = GLApp.g_YtdCrBalB
                Case "DebitFor"
                    mszText = GLApp.g_YtdDeBal
                Case "CreditFor"
                    mszText = GLApp.g_YtdCrBal
                Case "DC"
                    mszText = mszDC
                Case "Balance"
                    If (GLApp.g_YtdDeBal = GLApp.g_YtdCrBal Or GLApp.g_YtdDeBalB = GLApp.g_YtdCrBalB) And mszDC = "平" Then
                        mszText = 0
                    Else
                        mszText = GLApp.Nes(Me.FEndBal_B)
                    End If
                Case "BalanceFor"
                    If (GLApp.g_YtdDeBal = GLApp.g_YtdCrBal Or GLApp.g_YtdDeBalB = GLApp.g_YtdCrBalB) And mszDC = "平" Then
                        mszText = 0
                    Else
                        mszText = GLApp.Nes(Me.FEndBal)
                    End If
            End Select
        End If
    End Sub
End Class
