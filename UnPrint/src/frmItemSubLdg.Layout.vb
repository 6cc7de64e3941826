' Lays out and refreshes the ItemSLdg ledger grid according to the currency mode iCyMode.
' InitLdgColWidth sets the column count and widths, and SetLdgFormat formats and aligns the same
' column indexes, so the two Select Case blocks must stay in step for each mode. Selecting a tree
' node reloads the ledger for the row number held in the node's Tag. Activating and closing the
' form switch the main form's menu state. Closing also detaches the menu click handler and empties
' the ItemSubTemp table.
Partial Public Class frmItemSubLdg
    Inherits frmCommon

    '设置账页格式
    Private Sub SetLdgFormat()
        ' Any error in the body jumps to SetLdgFormat_Err, which logs it and shows message 31007
        ' instead of letting it escape.
        On Error GoTo SetLdgFormat_Err

        With ItemSLdg
            .Face.PrefixHeight = 0
            .Face.Switch(LEDGER50Lib.E_LDG_LdgFlag.ldgHideTotalLine) = True
            .Face.Switch(LEDGER50Lib.E_LDG_LdgFlag.ldgHideDContent) = False
            .Face.Switch(LEDGER50Lib.E_LDG_LdgFlag.ldgHideMoreName) = True

            ' Indexes here must fit the counts set in InitLdgColWidth: 10 columns for
            ' glTypeAllCyMoreCol, 7 for glTypeBaseCy and glTypeAllCy, 11 for glTypeForCy; in each
            ' mode the narrow 4-wide column is the one centred.
            Select Case iCyMode
                Case Utility.glTypeAllCyMoreCol
                    .Col(4).Align = LEDGER50Lib.E_LDG_Align.ldgAlignLeft

                    .Col(5).Format = idsCurFmt
                    .Col(5).Align = LEDGER50Lib.E_LDG_Align.ldgAlignRight

                    .Col(6).Format = idsCurFmt
                    .Col(6).Align = LEDGER50Lib.E_LDG_Align.ldgAlignRight

                    .Col(7).Format = idsCurFmt
                    .Col(7).Align = LEDGER50Lib.E_LDG_Align.ldgAlignRight
                    .Col(8).Format = idsCurFmt
                    .Col(8).Align = LEDGER50Lib.E_LDG_Align.ldgAlignRight
                    .Col(9).Align = LEDGER50Lib.E_LDG_Align.ldgAlignCenter
                    .Col(10).Format = idsCurFmt
                    .Col(10).Align = LEDGER50Lib.E_LDG_Align.ldgAlignRight

                Case Utility.glTypeBaseCy, Utility.glTypeAllCy
                    .Col(3).Align = LEDGER50Lib.E_LDG_Align.ldgAlignLeft

                    .Col(4).Format = idsCurFmt
                    .Col(4).Align = LEDGER50Lib.E_LDG_Align.ldgAlignRight

                    .Col(5).Format = idsCurFmt
                    .Col(5).Align = LEDGER50Lib.E_LDG_Align.ldgAlignRight

                    .Col(6).Align = LEDGER50Lib.E_LDG_Align.ldgAlignCenter

                    .Col(7).Format = idsCurFmt
                    .Col(7).Align = LEDGER50Lib.E_LDG_Align.ldgAlignRight

                Case Utility.glTypeForCy
                    .Col(3).Align = LEDGER50Lib.E_LDG_Align.ldgAlignLeft

                    .Col(4).Format = idsCurFmt
                    .Col(4).Align = LEDGER50Lib.E_LDG_Align.ldgAlignRight

                    .Col(5).Format = idsCurFmt
                    .Col(5).Align = LEDGER50Lib.E_LDG_Align.ldgAlignRight

                    .Col(6).Format = idsCurFmt
                    .Col(6).Align = LEDGER50Lib.E_LDG_Align.ldgAlignRight

                    .Col(7).Format = idsCurFmt
                    .Col(7).Align = LEDGER50Lib.E_LDG_Align.ldgAlignRight
                    .Col(8).Format = idsCurFmt
                    .Col(8).Align = LEDGER50Lib.E_LDG_Align.ldgAlignRight
                    .Col(9).Align = LEDGER50Lib.E_LDG_Align.ldgAlignCenter
                    .Col(10).Format = idsCurFmt
                    .Col(10).Align = LEDGER50Lib.E_LDG_Align.ldgAlignRight
                    .Col(11).Format = idsCurFmt
                    .Col(11).Align = LEDGER50Lib.E_LDG_Align.ldgAlignRight

            End Select
            ' If iCyMode matches no case, no column changes, but the face flags above still apply
            ' before this repaint.
            .Face.ForceRefresh()
        End With
        ' Keeps the normal path from running into the error handler below.
        Exit Sub
SetLdgFormat_Err:
        PubModel.WriteErrorLogs(Err.GetException.ToString)
        PubModel.MsgShow(Err.GetException, "31007", "设置格式出错。", "")
    End Sub


    '设置列宽
    Private Sub InitLdgColWidth()
        On Error GoTo InitLdgColWidth_Err
        Dim dSize As Single
        With ItemSLdg
            ' Widths scale with the font: with a 9-point font, column 3 gets 20 × 9 = 180 and the
            ' narrow column gets 4 × 9 = 36.
            dSize = .Font.Size

            Select Case iCyMode
                Case Utility.glTypeAllCyMoreCol
                    .Face.Cols = 10
                    .Col(1).Width = 10 * dSize
                    .Col(2).Width = 8 * dSize
                    .Col(3).Width = 20 * dSize
                    .Col(4).Width = 10 * dSize
                    .Col(5).Width = 10 * dSize
                    .Col(6).Width = 10 * dSize
                    .Col(7).Width = 10 * dSize
                    .Col(8).Width = 10 * dSize
                    .Col(9).Width = 4 * dSize
                    .Col(10).Width = 10 * dSize
                Case Utility.glTypeBaseCy, Utility.glTypeAllCy
                    .Face.Cols = 7
                    .Col(1).Width = 10 * dSize
                    .Col(2).Width = 8 * dSize
                    .Col(3).Width = 20 * dSize
                    .Col(4).Width = 10 * dSize
                    .Col(5).Width = 10 * dSize
                    .Col(6).Width = 4 * dSize
                    .Col(7).Width = 10 * dSize
                Case Utility.glTypeForCy
                    .Face.Cols = 11
                    .Col(1).Width = 10 * dSize
                    .Col(2).Width = 8 * dSize
                    .Col(3).Width = 20 * dSize
                    .Col(4).Width = 10 * dSize
                    .Col(5).Width = 10 * dSize
                    .Col(6).Width = 10 * dSize
                    .Col(7).Width = 10 * dSize
                    .Col(8).Width = 10 * dSize
                    .Col(9).Width = 4 * dSize
                    .Col(10).Width = 10 * dSize
                    .Col(11).Width = 10 * dSize
            End Select
            ' Set for every mode, even one that matches no case, so the first three columns stay
            ' fixed.
            .Face.FixedCols = 3
        End With
        Exit Sub
InitLdgColWidth_Err:
        PubModel.WriteErrorLogs(Err.GetException.ToString)
        PubModel.MsgShow(Err.GetException, "31008", "预设列宽出错。", "")
    End Sub


    '刷新账页
    Private Sub TreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView.AfterSelect
        ' With Resume Next, a Tag that CInt cannot convert leaves ActiveAcctRow unchanged, and the
        ' ledger is reloaded for the previous row; a failing refresh still reaches
        ' Set_Redraw(True).
        On Error Resume Next

        ActiveAcctRow = CInt(e.Node.Tag)

        '刷新账页
        ItemSLdg.Set_Redraw(False)
        RefreshLedgerData(ActiveAcctRow)
        ItemSLdg.Set_Redraw(True)
    End Sub


    Private Sub frmItemSubLdg_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        PubModel.gMainform.ChangeMenuState(MenuState.ItemSubLdg)
    End Sub

    Private Sub frmItemSubLdg_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        PubModel.gMainform.ChangeMenuState(MenuState.MainFormActive)
        ' Unhooks MenuItem_Click from the shared main-form menu, so the closed form stops
        ' receiving its clicks.
        RemoveHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click

        ' Deletes every row of ItemSubTemp when the form closes.
        ModDTSCall.ExecuteAccess("delete from ItemSubTemp", True)
    End Sub

    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        ' Drops three kinds of message before the base handler sees them: a system-menu close
        ' (&H112 with &HF060), a title-bar double-click (&HA3), and &H3 with &HF052.
        If msg.Msg = &H112 AndAlso CInt(msg.WParam) = &HF060 Then Exit Sub
        If msg.Msg = &HA3 Then Exit Sub
        If msg.Msg = &H3 AndAlso CInt(msg.WParam) = &HF052 Then Exit Sub
        MyBase.WndProc(msg)
    End Sub
End Class
