' Lays out and refreshes the subsidiary ledger page shown in the Subldg control, and blocks some
' ways of closing or moving the window. Selecting a tree node stores its tag as the active account
' row and runs the refresh sequence: optional ledger reload, column count and widths, a two-row
' face, merged cells, header refresh, then a font chosen by note type. Column counts and positions
' depend on the currency mode in iCyMode and drop by AcctID2Count, so the width and format
' routines use the same column layout. Activation and closing switch the main form's menu state,
' and closing also detaches the menu handler and empties the AcctSubTemp table.
Partial Public Class frmSubLdg
    Inherits frmCommon

#Region "Windows 窗体设计器生成的代码 "


#End Region

#Region "窗体变量定义"

#End Region

#Region "窗体事件"

''' <summary>
''' Rebuilds the page for the given row; InitLdgColWidth runs before the merge and header steps, so
''' those steps see the column count for the current currency mode.
''' </summary>
Private Sub RefreshLedgerData(ByVal mActiveAcctRow As Integer)

    ' 刷新账页数据
    If Me.Acctblnl Then RefreshLedger(mActiveAcctRow)

    ' Any exception in the rebuild is logged and shown with code 25006 instead of reaching the
    ' tree event.
    Try

        ' Reset first so the font below is applied only if a later step in this sequence raises
        ' the count above zero; with zero the control keeps its current font.
        Me.SubCounts = 0

        ' 初始化账页的列宽
        InitLdgColWidth()

        ' 设置显示的行数
        With Me.Subldg.Face
            .Rows = 2
        End With

        ' 设置账页合并的单元
        SetLdgColMerged()

        ' 刷新表头信息
        TheadRefreshLedger()

        If Me.SubCounts > 0 Then

            ' Note types other than these three leave the font unchanged.
            Select Case Me.NoteType

                Case eNoteType.NoteTypeGeneralLdg  ''普通账
                    Me.Subldg.Font = getLedgerFont("SubLdg")
                Case eNoteType.NoteTypeCashJnl  ''现金
                    Me.Subldg.Font = getLedgerFont("CashJournal")
                Case eNoteType.NoteTypeBankJnl  ''银行
                    Me.Subldg.Font = getLedgerFont("BankJournal")

            End Select

        End If

    Catch ex As Exception
        ' 错误信息处理
        PubModel.WriteErrorLogs(ex.ToString())
        MsgShow(ex, "25006", "生成数据失败。", "")
    End Try

End Sub

''' <summary>
''' Applies number formats and alignment codes to the ledger columns, with every index shifted down
''' by AcctID2Count to match InitLdgColWidth; e.g. in glTypeBaseCy mode with AcctID2Count = 1,
''' columns 3 to 7 are styled on a 7-column face.
''' </summary>
Private Sub SetLdgFormat()
    ' 设置格式
    Try
        With Me.Subldg

            .Face.PrefixHeight = 0

            .Face.Switch(LEDGER50Lib.E_LDG_LdgFlag.ldgFlagPage) = True
            .Face.Switch(LEDGER50Lib.E_LDG_LdgFlag.ldgFlagVert) = False : .Face.Switch(LEDGER50Lib.E_LDG_LdgFlag.ldgFlagHorz) = True

            ' An iCyMode not listed here leaves the columns unstyled, but the face is still
            ' force-refreshed.
            Select Case iCyMode
                Case glTypeAllCyMoreCol
                    ' In this mode, the column at 10 − AcctID2Count gets alignment code 2 and no
                    ' currency format, unlike the amount columns around it.
                    .Col(5 - AcctID2Count).Align = 0
                    .Col(6 - AcctID2Count).Format = idsCurFmt : .Col(6 - AcctID2Count).Align = 1
                    .Col(7 - AcctID2Count).Format = idsCurFmt : .Col(7 - AcctID2Count).Align = 1
                    .Col(8 - AcctID2Count).Format = idsCurFmt : .Col(8 - AcctID2Count).Align = 1
                    .Col(9 - AcctID2Count).Format = idsCurFmt : .Col(9 - AcctID2Count).Align = 1
                    .Col(10 - AcctID2Count).Align = 2
                    .Col(11 - AcctID2Count).Format = idsCurFmt : .Col(11 - AcctID2Count).Align = 1
                Case glTypeBaseCy, glTypeAllCy
                    .Col(4 - AcctID2Count).Align = 0
                    .Col(5 - AcctID2Count).Format = idsCurFmt : .Col(5 - AcctID2Count).Align = 1
                    .Col(6 - AcctID2Count).Format = idsCurFmt : .Col(6 - AcctID2Count).Align = 1
                    .Col(7 - AcctID2Count).Align = 2
                    .Col(8 - AcctID2Count).Format = idsCurFmt : .Col(8 - AcctID2Count).Align = 1
                Case glTypeForCy
                    '外币
                    .Col(4 - AcctID2Count).Align = 0
                    .Col(5 - AcctID2Count).Format = idsCurFmt : .Col(5 - AcctID2Count).Align = 1
                    .Col(6 - AcctID2Count).Format = idsCurFmt : .Col(6 - AcctID2Count).Align = 1
                    .Col(7 - AcctID2Count).Format = idsCurFmt : .Col(7 - AcctID2Count).Align = 1
                    .Col(8 - AcctID2Count).Format = idsCurFmt : .Col(8 - AcctID2Count).Align = 1
                    .Col(9 - AcctID2Count).Format = idsCurFmt : .Col(9 - AcctID2Count).Align = 1
                    .Col(10 - AcctID2Count).Align = 2
                    .Col(11 - AcctID2Count).Format = idsCurFmt : .Col(11 - AcctID2Count).Align = 1
                    .Col(12 - AcctID2Count).Format = idsCurFmt : .Col(12 - AcctID2Count).Align = 1
            End Select

            ' Force to refresh the screen
            .Face.ForceRefresh()

        End With
    Catch ex As Exception
        ' 错误信息处理
        PubModel.WriteErrorLogs(ex.ToString())
        MsgShow(ex, "25007", "设置格式出错。", "")
    End Try
End Sub

''' <summary>
''' Sets the column count and each width as a multiple of the current font size, so widths scale
''' with the font; e.g. a 9-point font gives column 3 a width of 180 and, in the Else branches,
''' column 4 a width of 225.
''' </summary>
Private Sub InitLdgColWidth()

    Dim lfont As Single

    ' Failures are logged and reported with code 25008; the column count may already have changed
    ' by then.
    Try
        With Me.Subldg

            ' 获取账页的字体大小
            lfont = .Font.Size

            Select Case iCyMode
                Case glTypeAllCyMoreCol
                    .Face.Cols = 11 - AcctID2Count
                    ' AcctID2Count = 1 gives 10 columns; the Else branch sets widths for 11
                    ' columns, as when AcctID2Count is 0, adding a wide column 4.
                    If AcctID2Count = 1 Then
                        .Col(1).Width = 10 * lfont
                        .Col(2).Width = 8 * lfont
                        .Col(3).Width = 20 * lfont
                        .Col(4).Width = 10 * lfont
                        .Col(5).Width = 10 * lfont
                        .Col(6).Width = 10 * lfont
                        .Col(7).Width = 10 * lfont
                        .Col(8).Width = 10 * lfont
                        .Col(9).Width = 4 * lfont
                        .Col(10).Width = 10 * lfont
                    Else
                        .Col(1).Width = 10 * lfont
                        .Col(2).Width = 8 * lfont
                        .Col(3).Width = 20 * lfont
                        .Col(4).Width = 25 * lfont
                        .Col(5).Width = 10 * lfont
                        .Col(6).Width = 10 * lfont
                        .Col(7).Width = 10 * lfont
                        .Col(8).Width = 10 * lfont
                        .Col(9).Width = 10 * lfont
                        .Col(10).Width = 4 * lfont
                        .Col(11).Width = 10 * lfont
                    End If
                Case glTypeBaseCy, glTypeAllCy
                    .Face.Cols = 8 - AcctID2Count
                    ' Here AcctID2Count = 1 gives 7 columns; the Else branch sets 8, again with a
                    ' wide column 4.
                    If AcctID2Count = 1 Then
                        .Col(1).Width = 10 * lfont
                        .Col(2).Width = 8 * lfont
                        .Col(3).Width = 20 * lfont
                        .Col(4).Width = 10 * lfont
                        .Col(5).Width = 10 * lfont
                        .Col(6).Width = 4 * lfont
                        .Col(7).Width = 10 * lfont
                    Else
                        .Col(1).Width = 10 * lfont
                        .Col(2).Width = 8 * lfont
                        .Col(3).Width = 20 * lfont
                        .Col(4).Width = 25 * lfont
                        .Col(5).Width = 10 * lfont
                        .Col(6).Width = 10 * lfont
                        .Col(7).Width = 4 * lfont
                        .Col(8).Width = 10 * lfont
                    End If
                Case glTypeForCy
                    '外币
                    .Face.Cols = 12 - AcctID2Count
                    ' Here AcctID2Count = 1 gives 11 columns; the Else branch sets 12.
                    If AcctID2Count = 1 Then
                        .Col(1).Width = 10 * lfont
                        .Col(2).Width = 8 * lfont
                        .Col(3).Width = 20 * lfont
                        .Col(4).Width = 10 * lfont
                        .Col(5).Width = 10 * lfont
                        .Col(6).Width = 10 * lfont
                        .Col(7).Width = 10 * lfont
                        .Col(8).Width = 10 * lfont
                        .Col(9).Width = 4 * lfont
                        .Col(10).Width = 10 * lfont
                        .Col(11).Width = 10 * lfont
                    Else
                        .Col(1).Width = 10 * lfont
                        .Col(2).Width = 8 * lfont
                        .Col(3).Width = 20 * lfont
                        .Col(4).Width = 25 * lfont
                        .Col(5).Width = 10 * lfont
                        .Col(6).Width = 10 * lfont
                        .Col(7).Width = 10 * lfont
                        .Col(8).Width = 10 * lfont
                        .Col(9).Width = 10 * lfont
                        .Col(10).Width = 4 * lfont
                        .Col(11).Width = 10 * lfont
                        .Col(12).Width = 10 * lfont
                    End If
            End Select

            ' The first three columns stay fixed in every currency mode.
            .Face.FixedCols = 3

        End With

    Catch ex As Exception
        ' 错误信息处理
        PubModel.WriteErrorLogs(ex.ToString())
        MsgShow(ex, "25008", "预设列宽出错。", "")
    End Try

End Sub

''' <summary>
''' The node's Tag holds the account row; under On Error Resume Next a Tag that cannot convert to
''' Integer leaves ActiveAcctRow unchanged, and the refresh still runs with the old value.
''' </summary>
Private Sub TreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView.AfterSelect

    On Error Resume Next

    Me.ActiveAcctRow = CInt(e.Node.Tag)
    Call RefreshLedgerData(Me.ActiveAcctRow)
End Sub

Private Sub frmSubLdg_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    ' While this form is active the main menu shows its ledger state.
    gMainform.ChangeMenuState(MenuState.SubLdg)
End Sub

Private Sub frmSubLdg_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
    ' Closing restores the main form's menu state and stops this form's handler from receiving
    ' menu clicks.
    gMainform.ChangeMenuState(MenuState.MainFormActive)
    RemoveHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
    ' Clears the temporary subject table this form works with.
    ExecuteAccess("delete from AcctSubTemp", True)
End Sub

#End Region

#Region "公共程序 "

''' <summary>
''' Drops some window messages before the base handler sees them: the two system-command codes
''' tested here, title-bar double-clicks, and a WM_MOVE whose wParam equals one of those codes.
''' </summary>
Protected Overrides Sub WndProc(ByRef msg As Message)

    If (msg.Msg = &H112) Then ' WM_SYSCOMMAND
        If (msg.WParam.ToInt32 = &HF060) Then Exit Sub
        If msg.WParam.ToInt32() = &HF012 Then Exit Sub
    ElseIf (msg.Msg = &HA3) Then ' WM_NCLBUTTONDBLCLK
        Exit Sub
    ElseIf (msg.Msg = &H3) Then ' WM_MOVE
        If msg.WParam.ToInt32() = &HF012 Then Exit Sub
    End If

    ' Every message not returned from above reaches the base handler; skipping this call would
    ' stop the form from responding.
    Call MyBase.WndProc(msg)

End Sub

#End Region

End Class
