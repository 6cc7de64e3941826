' Lays out the bank journal ledger grid BJnlLdg and wires the form to the tree view and the main
' menu. iCyMode picks one of three column layouts, with 13, 10 or 14 columns. InitLdgColWidth sets
' the column count and widths, and SetLdgFormat sets number formats and alignment on the same
' column indexes. Picking a tree node reloads the ledger for the account row stored in that node's
' Tag. Activating the form changes the main menu state, and closing it restores that state and
' detaches the menu click handler.
Option Strict Off
Option Explicit On
Partial Public Class frmBankJnl
	Inherits frmCommon
	
	
	
	''' <summary>
	''' Column indexes here match the layouts sized in InitLdgColWidth for the same iCyMode. A mode
	''' matching no case leaves every column's format unchanged.
	''' </summary>
	Private Sub SetLdgFormat()

		Try

			With BJnlLdg.Face
				.PrefixHeight = 0
				' Turns off the prefix column and grid lines but leaves automatic new rows
				' allowed, because the NO_AUTO_NEW_ROW flag is set False.
				.Switch(LEDGER50Lib.E_LDG_LdgFlag.LDG_FLAG_NO_PREFIX_COL) = True
                .Switch(LEDGER50Lib.E_LDG_LdgFlag.LDG_FLAG_NO_AUTO_NEW_ROW) = False
                .Switch(LEDGER50Lib.E_LDG_LdgFlag.LDG_FLAG_NO_GRID_LINES) = True
                Select Case iCyMode

                    ' Amount columns get idsCurFmt with Align 1. Column 12 is the narrow 4-unit
                    ' column in this layout and gets Align 2.
                    Case Utility.glTypeAllCyMoreCol

                        BJnlLdg.Col(4).Align = 0
                        BJnlLdg.Col(8).Format = Utility.idsCurFmt
                        BJnlLdg.Col(8).Align = 1
                        BJnlLdg.Col(9).Format = Utility.idsCurFmt
                        BJnlLdg.Col(9).Align = 1
                        BJnlLdg.Col(10).Format = Utility.idsCurFmt
                        BJnlLdg.Col(10).Align = 1
                        BJnlLdg.Col(11).Format = Utility.idsCurFmt
                        BJnlLdg.Col(11).Align = 1
                        BJnlLdg.Col(12).Align = 2
                        BJnlLdg.Col(13).Format = Utility.idsCurFmt
                        BJnlLdg.Col(13).Align = 1

                    ' Both modes share the 10-column layout. Columns 7, 8 and 10 are amounts, and
                    ' column 9 is the narrow column.
                    Case Utility.glTypeBaseCy, Utility.glTypeAllCy
                        BJnlLdg.Col(4).Align = 0
                        BJnlLdg.Col(7).Format = Utility.idsCurFmt
                        BJnlLdg.Col(7).Align = 1
                        BJnlLdg.Col(8).Format = Utility.idsCurFmt
                        BJnlLdg.Col(8).Align = 1

                        BJnlLdg.Col(9).Align = 2
                        BJnlLdg.Col(10).Format = Utility.idsCurFmt
                        BJnlLdg.Col(10).Align = 1
                    ' Column 7 uses the exchange-rate format instead of the currency format. The
                    ' amount columns then run 8 to 11, plus 13 and 14.
                    Case Utility.glTypeForCy
                        BJnlLdg.Col(4).Align = 0
                        BJnlLdg.Col(7).Format = Utility.idsExchrateFmt
                        BJnlLdg.Col(7).Align = 1
                        BJnlLdg.Col(8).Format = Utility.idsCurFmt
                        BJnlLdg.Col(8).Align = 1
                        BJnlLdg.Col(9).Format = Utility.idsCurFmt
                        BJnlLdg.Col(9).Align = 1
                        BJnlLdg.Col(10).Format = Utility.idsCurFmt
                        BJnlLdg.Col(10).Align = 1

                        BJnlLdg.Col(11).Format = Utility.idsCurFmt
                        BJnlLdg.Col(11).Align = 1

                        BJnlLdg.Col(12).Align = 2
                        BJnlLdg.Col(13).Format = Utility.idsCurFmt
                        BJnlLdg.Col(13).Align = 1

                        BJnlLdg.Col(14).Format = Utility.idsCurFmt
                        BJnlLdg.Col(14).Align = 1

                End Select

                ' Redraws once, after every switch and column setting above has been applied.
                .ForceRefresh()

			End With
		Catch ex As Exception
			WriteErrorLogs(ex.ToString)
			' Logs the full exception first, then shows error code 34007 with a format-setting
			' message.
			MsgShow(ex, "34007", "设置格式出错。", "")
		End Try
	End Sub
	
	''' <summary>
	''' Widths are multiples of the grid font size, so the layout scales with the font. For example,
	''' a 10-point font makes column 4 250 units wide. The 10-column layout then totals 117 × 10 =
	''' 1170.
	''' </summary>
	Private Sub InitLdgColWidth()
		
		
		'Set COLUMN widths
		
		Dim Esize As Single
		
		Try
			
			With BJnlLdg
				
				Esize = .Font.Size
				
				Select Case iCyMode
					
					
					
					Case Utility.glTypeAllCyMoreCol
						
						' The column count is set before the widths, and it matches the highest
						' index used in this case.
						.Face.Cols = 13
						.Col(1).Width = 10 * Esize
						.Col(2).Width = 8 * Esize
						.Col(3).Width = 20 * Esize
						.Col(4).Width = 25 * Esize
						.Col(5).Width = 10 * Esize
						.Col(6).Width = 10 * Esize
						.Col(7).Width = 10 * Esize
						.Col(8).Width = 10 * Esize
						.Col(9).Width = 10 * Esize
						.Col(10).Width = 10 * Esize
						.Col(11).Width = 10 * Esize
						.Col(12).Width = 4 * Esize
						.Col(13).Width = 10 * Esize
						
						
					Case Utility.glTypeBaseCy, Utility.glTypeAllCy
						
						.Face.Cols = 10
						.Col(1).Width = 10 * Esize
						.Col(2).Width = 8 * Esize
						.Col(3).Width = 20 * Esize
						.Col(4).Width = 25 * Esize
						.Col(5).Width = 10 * Esize
						.Col(6).Width = 10 * Esize
						.Col(7).Width = 10 * Esize
						.Col(8).Width = 10 * Esize
						.Col(9).Width = 4 * Esize
						.Col(10).Width = 10 * Esize
						
					Case Utility.glTypeForCy
						
						.Face.Cols = 14
						.Col(1).Width = 10 * Esize
						.Col(2).Width = 8 * Esize
						.Col(3).Width = 20 * Esize
						.Col(4).Width = 25 * Esize
						.Col(5).Width = 10 * Esize
						.Col(6).Width = 10 * Esize
						.Col(7).Width = 10 * Esize
						.Col(8).Width = 10 * Esize
						.Col(9).Width = 10 * Esize
						.Col(10).Width = 10 * Esize
						.Col(11).Width = 10 * Esize
						.Col(12).Width = 4 * Esize
						.Col(13).Width = 10 * Esize
						.Col(14).Width = 10 * Esize
						
				End Select
				
				
				
				' Applies to every mode. The first three columns stay fixed while the others
				' scroll.
				.Face.FixedCols = 3
				
				
			End With
		Catch ex As Exception
			WriteErrorLogs(ex.ToString)
			' Logs the exception, then shows error code 34008 with a column-width message.
			MsgShow(ex, "34008", "预设列宽出错。", "")
		End Try
		
	End Sub
	
	'======================================================================================
	' TREEVIEW EVENTS
    Private Sub TreeView_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView.AfterSelect
		' If CInt fails on the node's Tag, ActiveAcctRow keeps its previous value, and the ledger
		' is refreshed for that earlier row.
		On Error Resume Next
		ActiveAcctRow = CInt(e.Node.Tag)
		
		RefreshLedgerData(ActiveAcctRow)
		
	End Sub
	'======================================================================================
	
    Private Sub frmBankJnl_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Runs on each activation, so switching back from another window restores the ledger menu
        ' state.
        PubModel.gMainform.ChangeMenuState((MenuState.SubLdg))
    End Sub
	
    Private Sub frmBankJnl_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        PubModel.gMainform.ChangeMenuState((MenuState.MainFormActive))
        ' Detaching on close stops the main form's menu clicks from reaching this form after it
        ' has closed.
        RemoveHandler gMainform.MenuItems.Click, AddressOf Me.MenuItem_Click
	End Sub
End Class
