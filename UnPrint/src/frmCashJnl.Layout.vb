' Lays out the ledger control CJnlLdg for the currency mode held in iCyMode and wires the form's
' tree and window events. InitLdgColWidth and SetLdgFormat each switch on the same three modes:
' all foreign with more columns, base or all currency, and single foreign. The highest column
' index each one touches in a mode matches the count InitLdgColWidth sets (11, 8, 12). Choosing a
' tree node reloads ledger data for the row number in the node's Tag. Activation and closing
' switch the main form's menu state.
#Region "Imports"

Imports AxLEDGER50Lib
Imports LEDGER50Lib

#End Region

Partial Public Class frmCashJnl

    Inherits frmCommon

#Region "变量"

#End Region

    '-------------------------- 枚举类型 -------------------------

#Region "枚举类型"

#End Region

    '-------------------------- 窗体事件 -------------------------

#Region "窗体事件"

#End Region

    '-------------------------- 私有方法 -------------------------

#Region "私有函数"

    ''' <summary>
    ''' Sets header behaviour, then per-column number format and alignment for the current iCyMode.
    ''' If iCyMode matches none of the cases, only the header flags are applied before the refresh.
    ''' </summary>
    Private Sub SetLdgFormat()
        Try
            ' 设置分类帐的标题行是可拖动式的，即标题有立体效果，也可选中标题行的一列。
            With Me.CJnlLdg
                .Face.PrefixHeight = 0
                .Face.Switch(LEDGER50Lib.E_LDG_LdgFlag.Flag_LDG_HEADER_DRAG) = True  '是否可拖动标题
                .Face.Switch(LEDGER50Lib.E_LDG_LdgFlag.Flag_LDG_SELECTION_LOCK) = False 'flg为False 表示可以选中分类帐的标题行，设置此属性为 true，就无法选择标题行，无法拖动
                .Face.Switch(LEDGER50Lib.E_LDG_LdgFlag.Flag_LDG_GRID_ON_TOP) = True '设置是否要把分类帐显示在最上面，这样就不会被总帐的网络所遮盖

                ' The column a value sits in shifts by mode. For example, the debit/credit flag
                ' column is 10 in the all-foreign and single-foreign layouts but 7 in the
                ' base-currency layout, so each branch centres a different index.
                Select Case iCyMode
                    Case Utility.glTypeAllCyMoreCol '全部外币
                        .Col(5).Align = LEDGER50Lib.E_LDG_Align.LDG_LEFT   ' 第 5 列： 外币类型列
                        .Col(6).Format = Utility.idsCurFmt                ' 格式化第6列： 原币借方
                        .Col(6).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT
                        .Col(7).Format = Utility.idsCurFmt                 ' 格式化第7列： 原币贷方
                        .Col(7).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT
                        .Col(8).Format = Utility.idsCurFmt                 ' 格式化第8列： 原币余额
                        .Col(8).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT
                        .Col(9).Format = Utility.idsCurFmt                 ' 格式化第9列： 本位币金额
                        .Col(9).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT

                        .Col(10).Align = LEDGER50Lib.E_LDG_Align.LDG_CENTER
                        .Col(11).Format = Utility.idsCurFmt
                        .Col(11).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT
                    Case Utility.glTypeBaseCy, Utility.glTypeAllCy  '本位币账户  
                        .Col(4).Align = LEDGER50Lib.E_LDG_Align.LDG_LEFT
                        .Col(5).Format = Utility.idsCurFmt
                        .Col(5).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT
                        .Col(6).Format = Utility.idsCurFmt
                        .Col(6).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT
                        .Col(7).Align = LEDGER50Lib.E_LDG_Align.LDG_CENTER
                        .Col(8).Format = Utility.idsCurFmt
                        .Col(8).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT
                    Case Utility.glTypeForCy      '单个外币户
                        .Col(4).Align = LEDGER50Lib.E_LDG_Align.LDG_LEFT
                        ' In single-foreign mode column 5 holds the exchange rate, so it takes the
                        ' rate format rather than the currency format used for the amount columns.
                        .Col(5).Format = Utility.idsExchrateFmt
                        .Col(5).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT
                        .Col(6).Format = Utility.idsCurFmt
                        .Col(6).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT
                        .Col(7).Format = Utility.idsCurFmt
                        .Col(7).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT
                        .Col(8).Format = Utility.idsCurFmt
                        .Col(8).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT
                        .Col(9).Format = Utility.idsCurFmt
                        .Col(9).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT
                        .Col(10).Align = LEDGER50Lib.E_LDG_Align.LDG_CENTER
                        .Col(11).Format = Utility.idsCurFmt
                        .Col(11).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT
                        .Col(12).Format = Utility.idsCurFmt
                        .Col(12).Align = LEDGER50Lib.E_LDG_Align.LDG_RIGHT
                End Select
                ' Called once, after every flag and column setting in this method has been made.
                .Face.ForceRefresh()
            End With
        Catch SysExc As Exception
            ' The error is logged and shown under code 33007 but not rethrown, so any settings
            ' made before the failure stay in place.
            WriteErrorLogs(SysExc.ToString)
            MsgShow(SysExc, "33007", "设置格式出错。", "")
        End Try
    End Sub


    ''' <summary>
    ''' Sets the column count and widths for the current iCyMode, with each width a multiple of the
    ''' control's font size. For example, a font size of 9 gives the summary column 25 × 9 = 225 and
    ''' the debit/credit flag column 4 × 9 = 36.
    ''' </summary>
    Private Sub InitLdgColWidth()
        Dim FontSize As Single

        Try
            With Me.CJnlLdg
                FontSize = .Font.Size

                Select Case iCyMode
                    Case Utility.glTypeAllCyMoreCol  '全部外币
                        ' In each branch the column count is set before any width, and every index
                        ' written afterwards stays within that count.
                        .Face.Cols = 11
                        .Col(1).Width = FontSize * 10 ' 期间
                        .Col(2).Width = FontSize * 8 ' 凭证-字号
                        .Col(3).Width = FontSize * 20 ' 附件号
                        .Col(4).Width = FontSize * 25 '凭证摘要
                        .Col(5).Width = FontSize * 10 '外币类型
                        .Col(6).Width = FontSize * 10 '原币借方
                        .Col(7).Width = FontSize * 10 '原币贷方
                        .Col(8).Width = FontSize * 10 '原币余额
                        .Col(9).Width = FontSize * 10 '本位币金额
                        .Col(10).Width = FontSize * 4 '借贷标志
                        .Col(11).Width = FontSize * 10 '本位币余额

                    Case Utility.glTypeBaseCy, Utility.glTypeAllCy     '本位币
                        .Face.Cols = 8
                        .Col(1).Width = FontSize * 10  '期间
                        .Col(2).Width = FontSize * 8  '凭证-字号
                        .Col(3).Width = FontSize * 20  '附件号
                        .Col(4).Width = FontSize * 25 '凭证摘要
                        .Col(5).Width = FontSize * 10 '本位币金额-借方
                        .Col(6).Width = FontSize * 10   '本位币金额-贷方
                        .Col(7).Width = FontSize * 4   '借贷标志
                        .Col(8).Width = FontSize * 10 '本位币余额

                    Case Utility.glTypeForCy    ' 单个外币
                        .Face.Cols = 12
                        .Col(1).Width = FontSize * 10  '期间
                        .Col(2).Width = FontSize * 8   '凭证-字号
                        .Col(3).Width = FontSize * 20  '附件号
                        .Col(4).Width = FontSize * 25  '凭证摘要
                        .Col(5).Width = FontSize * 10  '汇率
                        .Col(6).Width = FontSize * 10  '原币借方
                        .Col(7).Width = FontSize * 10  '原币贷方
                        .Col(8).Width = FontSize * 10  '原币余额
                        .Col(9).Width = FontSize * 10  '本位币金额-借方
                        .Col(10).Width = FontSize * 4  '借贷标志
                        .Col(11).Width = FontSize * 10 '本位币金额-贷方
                        .Col(12).Width = FontSize * 10 '本位币余额

                End Select
                ' Runs for every mode, including an unmatched one, so the first three columns
                ' (period, voucher number, attachment number) stay fixed.
                .Face.FixedCols = 3
            End With
        Catch SysExc As Exception
            WriteErrorLogs(SysExc.ToString)
            ' Logged and shown under code 33008 and not rethrown; columns already sized keep their
            ' new widths.
            MsgShow(SysExc, "33008", "预设列宽出错。", "")
        End Try
    End Sub

#End Region

    '-------------------------- 保护方法 -------------------------

#Region "保护方法"

    ''' <summary>
    ''' treeview节点点击，显示该科目凭证
    ''' </summary>
    Private Sub TreeView_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView.AfterSelect
        ' If reading or converting the Tag fails, ActiveAcctRow keeps its previous value and
        ' RefreshLedgerData still runs with that older row.
        On Error Resume Next
        ' The node's Tag must hold a value convertible to Int32, used as the account row to
        ' display.
        ActiveAcctRow = CType(e.Node.Tag, Int32)
        RefreshLedgerData(ActiveAcctRow)
    End Sub

    Private Sub frmCashJnl_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Puts the main form's menus into the SubLdg state each time this form gains activation.
        gMainform.ChangeMenuState(MenuState.SubLdg)
    End Sub

    Private Sub frmCashJnl_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        gMainform.ChangeMenuState(MenuState.MainFormActive)
        ' Detaches MenuItem_Click from the main form's menu click event, so menu clicks stop
        ' reaching this form once it has closed.
        RemoveHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
    End Sub
#End Region

    '-------------------------- 键盘事件 -------------------------

#Region "键盘事件"

#End Region

End Class
