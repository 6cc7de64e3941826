' Builds, displays, exports and prints a multi-column detail ledger for one main account. Its
' amount columns are the sub-accounts listed in MultiColumn for the selected ledger. After the
' filter dialog returns OK, LoadRefreshMCLdg puts every column on one side and builds the header
' text and column widths. RefreshLedger then clears the scratch table GLMclData, and a worker
' thread fills it with an opening row, one row per voucher or entry, and period-total,
' year-to-date and optional closing rows. Those rows are read back into tMCls; the grid pulls them
' through FillRow and the note-print control through QueryData. Both depend on the column counts,
' header strings, tMCls and the global g_DataV record, so these must be set before either asks for
' data.
Imports LEDGER50Lib

Public Class frmMCLdg
    Inherits frmCommon

    ''' <summary>
    ''' Rows of GLMclData ordered by uid. Grid row n (from 3 on) shows row n-3, and QueryData uses
    ''' its zero-based entry index directly, so row 0 is always the opening-balance row.
    ''' </summary>
    Private tMCls As DataTable
    ''' <summary>
    ''' Currency mode taken from the filter dialog's currency list each time the ledger is loaded.
    ''' </summary>
    Private iCyMode As Integer
    ''' <summary>
    ''' Sum of ColsCount_D and ColsCount_C after GetLedgerTitle has zeroed the smaller side. For
    ''' example, 3 debit and 2 credit columns give 3, 0 and 3.
    ''' </summary>
    Private ColsCount As Integer
    ''' <summary>
    ''' Number of debit-side (DC='0') amount columns. It is zero whenever the credit side has at
    ''' least as many columns.
    ''' </summary>
    Private ColsCount_D As Integer
    ''' <summary>
    ''' Number of credit-side (DC='1') amount columns. The debit side's amount columns come first,
    ''' so credit column c maps to FCol(ColsCount_D + c).
    ''' </summary>
    Private ColsCount_C As Integer
    ''' <summary>
    ''' MultiColumn rows with DC='0', ordered by AccountID. Row k supplies the title for print key
    ''' CName with two-digit k+1.
    ''' </summary>
    Private mdr() As DataRow
    ''' <summary>
    ''' MultiColumn rows with DC='1', ordered by AccountID, used the same way as mdr for credit-side
    ''' titles.
    ''' </summary>
    Private mdr2() As DataRow
    ''' <summary>
    ''' Empty header cells that follow the merged 借方 caption in grid row 1: n-1 pipes for n columns,
    ''' or a single pipe when n is 1.
    ''' </summary>
    Private strDe As String
    ''' <summary>
    ''' Empty header cells that follow the merged 贷方 caption. They are built like strDe and are also
    ''' a single pipe when there are no credit columns.
    ''' </summary>
    Private strCr As String
    ''' <summary>
    ''' Debit column names, each followed by "|", e.g. "A|B|C|". Used for grid header row 2 and for
    ''' the Excel export captions.
    ''' </summary>
    Private ADebitName As String
    Private ACreditName As String
    ''' <summary>
    ''' Width of the FCol block in GLMclData. Every insert pads its FCol values with zeros up to
    ''' this count, so 3 amount columns get 197 trailing zeros.
    ''' </summary>
    Private nMaxCols As Integer = 200
    ''' <summary>
    ''' Filter year and period values are held as strings; StrWhere converts them with CDbl and
    ''' CDate when it builds date bounds.
    ''' </summary>
    Private iStartYear As String
    Private iEndYear As String
    Private iStartPeriod As String
    Private iEndPeriod As String
    ''' <summary>
    ''' Filter dialog handed in by the constructor. Every query, layout choice and display switch in
    ''' this form reads its controls.
    ''' </summary>
    Friend MCFilterTemp As dlgMCFilter
    ''' <summary>
    ''' Row count of tMCls. Zero means nothing is loaded, which makes the double-click, font, date
    ''' and record handlers return early.
    ''' </summary>
    Private MclCounts As Integer
    ''' <summary>
    ''' Running balance stored on the current record. Its sign gives the direction shown: above zero
    ''' 借, below zero 贷, zero 平.
    ''' </summary>
    Private FEndBal As Double
    Private strYearPeriod As String
    Private strCy As String
    ''' <summary>
    ''' Per-row amount accumulators. LoadMCldgFillRow clears them before it builds each grid row.
    ''' </summary>
    Private cyBegBal_D As Double, cyBegBal_C As Double
    Private cySumBal_D As Double, cySumBal_C As Double
    Private cyYTDBal_D As Double, cyYTDBal_C As Double
    ''' <summary>
    ''' Debit and credit sums for the current period. GetDataRecordValue recomputes them, QueryData
    ''' adds to them while printing, and summary rows reset them.
    ''' </summary>
    Private mDebitTotal As Double
    Private mCreditTotal As Double
    ''' <summary>
    ''' Year-to-date debit and credit of the child accounts, filled by getYTDDeCrBal. The previous
    ''' values stay when a query returns no row.
    ''' </summary>
    Private mYTDDebit As Double
    Private mYTDCredit As Double
    Private mLedgerID As Integer
    ''' <summary>
    ''' SQL fragment that leaves the ledger's own main account out of MultiColumn reads, so only the
    ''' sub-account columns remain.
    ''' </summary>
    Private strAcctNot As String
    ''' <summary>
    ''' Main account of the selected ledger. When it is empty no ledger is loaded, and
    ''' LoadRefreshMCLdg stops after clearing the counts.
    ''' </summary>
    Private mFAcctID As String
    ''' <summary>
    ''' Voucher debit and credit sums set by getSumDebitCredit for the grouped insert path.
    ''' </summary>
    Private mSDebit As Double
    Private mSCredit As Double
    ''' <summary>
    ''' Entries per printed page, received from the print control in QueryRecordCounts. QueryData
    ''' uses it to place carry-forward lines.
    ''' </summary>
    Private mPerEntrys As Integer
    ''' <summary>
    ''' False while SaveToGlMclData is writing GLMclData. MCldgFilter only reloads when it is true.
    ''' </summary>
    Private IsLoadMCldg As Boolean = True
    Private mMclName As String = String.Empty
    ''' <summary>
    ''' Count of expected accounts missing from a crosstab result. It keeps the later accounts
    ''' aligned with the crosstab's column positions.
    ''' </summary>
    Private mColShift As Integer

    ''' <summary>
    ''' The argument must be a dlgMCFilter; DirectCast throws for any other form type.
    ''' </summary>
    Public Sub New(ByVal frmMCFlt As Form)
        InitializeComponent()
        MCFilterTemp = DirectCast(frmMCFlt, dlgMCFilter)
    End Sub

    ''' <summary>
    ''' Dispatches toolbar buttons. Only Filter, Refresh and Exit have actions; the tree and
    ''' navigation buttons do nothing here.
    ''' </summary>
    Private Sub MCNotePrint_BottonClick(ByVal btn As ButtonValue) Handles MCNotePrint.BottonClick
        Try
            Select Case btn
                Case ButtonValue.Filter
                    Call MCldgFilter()
                Case ButtonValue.Refresh
                    Call RefreshMCLdg()
                Case ButtonValue.Exit
                    Me.Close()
                Case ButtonValue.ShowTree
                Case ButtonValue.First
                Case ButtonValue.Pre
                Case ButtonValue.Next
                Case ButtonValue.Last
            End Select
        Catch ex As System.Exception
            Call UnPrint.WriteErrorLogs(ex.ToString())
            Call UnPrint.MsgShow(ex, "24001", "工具箱加载错误。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the filter modally and reloads only on OK, and not while a build is still marked as
    ''' running. The selection then moves to row 2, the last of the two fixed header rows.
    ''' </summary>
    Private Sub MCldgFilter()
        If MCFilterTemp.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        If IsLoadMCldg Then LoadRefreshMCLdg()
        MCLdg.Sel.Row = 2
    End Sub

    ''' <summary>
    ''' Order matters. UPDATEMCLFDC rewrites the DC flags that GetLedgerTitle counts. The counts
    ''' size the columns before RefreshLedger loads the rows, and merging and formatting need the
    ''' final column count.
    ''' </summary>
    Public Sub LoadRefreshMCLdg()
        iCyMode = GetCyTypeFromList(MCFilterTemp.cbCury)
        ' Period list loaded once. SaveToGlMclData walks it to decide which year and period groups
        ' get rows.
        If dtVchDate Is Nothing Then
            dtVchDate = UnPrint.getdtVchDate()
        End If
        Call UPDATEMCLFDC()
        Call GetLedgerTitle()
        ' No main account: clear every count and leave only the two header rows, so FillRow and
        ' QueryData have nothing to read.
        If mFAcctID = String.Empty Then
            ColsCount_D = 0
            ColsCount_C = 0
            ColsCount = 0
            MclCounts = 0
            MCLdg.Face.Rows = 2
            Exit Sub
        End If
        Call InitLdgColWidth()
        Call RefreshLedger()
        Call SetLdgColMerged()
        Call SetLdgFormat()
    End Sub
    ''' <summary>
    ''' Finds the ledger from the selected tree node's text and reads its main account. It counts
    ''' the debit and credit columns, and when both sides have columns it rewrites every DC flag to
    ''' one side. The larger side wins: 4 DC='0' rows and 1 DC='1' row make all five '0'. A tie
    ''' takes the main account's own direction.
    ''' </summary>
    Private Sub UPDATEMCLFDC()
        Try
            mFAcctID = String.Empty
            ' With no selected node this throws. The Catch logs it and mFAcctID stays empty, so
            ' LoadRefreshMCLdg stops.
            mMclName = MCFilterTemp.TreVldg.SelectedNode.Text
            mLedgerID = GetMultiColLedger(mMclName)
            Dim dtFd As DataTable = SelectRecord("select accountid from MultiColumnLedger where ledgerid=" & mLedgerID).Tables(0)
            If Not dtFd Is Nothing Then
                If dtFd.Rows.Count = 0 Then Exit Sub
                ' Only the first MultiColumnLedger row for the ledger is used.
                mFAcctID = Trim(VIsDBNulls(dtFd.Rows(0).Item("accountid"), 0))
                dtFd = Nothing
            End If
            If mFAcctID = String.Empty Then Exit Sub
            ' Stored for later use by GetLedgerTitle, TheadSaveToGlMClData and SaveToGlMclData.
            strAcctNot = " and accountid not in('" & SqlLiteral(mFAcctID) & "')"

            Dim ds As DataSet = SelectRecord("select * from  MultiColumn where ledgerID= " & mLedgerID & strAcctNot & "  order by AccountID")
            If ds Is Nothing Then Exit Sub

            mdr = ds.Tables(0).Select("DC='0'")
            If mdr Is Nothing Then Exit Sub
            ColsCount_D = mdr.Length

            mdr2 = ds.Tables(0).Select("DC='1'")
            If mdr2 Is Nothing Then Exit Sub
            ColsCount_C = mdr2.Length
            ' Only a mix of both sides is rewritten. A ledger whose columns all sit on one side is
            ' left unchanged.
            If (Not ColsCount_D = 0) And (Not ColsCount_C = 0) Then
                If ColsCount_D > ColsCount_C Then
                    Call ExecuteAccess("Update MultiColumn Set DC='0' Where LedgerID=" & mLedgerID & " And DC='1'", True)
                ElseIf ColsCount_D < ColsCount_C Then
                    Call ExecuteAccess("Update MultiColumn Set DC='1' Where LedgerID=" & mLedgerID & " And DC='0'", True)
                Else
                    Dim str As String = String.Empty
                    If GetAccountDC(mFAcctID) = "借" Then
                        str = 0
                    Else
                        str = 1
                    End If
                    ' This update has no DC filter, so on a tie every column of the ledger gets
                    ' the direction of the main account.
                    Call ExecuteAccess("Update MultiColumn Set DC='" & str & "' Where LedgerID=" & mLedgerID, True)
                End If
            End If

            If Not ds Is Nothing Then
                ds = Nothing
            End If
        Catch ex As System.Exception
            Call UnPrint.WriteErrorLogs(ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the header strings from the current DC flags. Only the larger side keeps its count;
    ''' the other is set to zero. On a tie the credit branch runs and the debit count is zeroed. For
    ''' debit names A, B and C the result is ADebitName "A|B|C|" and strDe "||".
    ''' </summary>
    Private Sub GetLedgerTitle()
        Try
            ADebitName = ""
            ACreditName = ""
            strDe = ""
            strCr = ""
            If mFAcctID = String.Empty Then Exit Sub
            strAcctNot = " and accountid not in('" & SqlLiteral(mFAcctID) & "')"

            Dim ds As DataSet = SelectRecord("select * from  MultiColumn where ledgerID= " & mLedgerID & strAcctNot & "  order by AccountID")
            If ds Is Nothing Then Exit Sub

            mdr = ds.Tables(0).Select("DC='0'")
            If mdr Is Nothing Then Exit Sub
            ColsCount_D = mdr.Length

            mdr2 = ds.Tables(0).Select("DC='1'")
            If mdr2 Is Nothing Then Exit Sub
            ColsCount_C = mdr2.Length

            Dim k As Integer, x As Integer
            Dim drTb As DataRow
            If ColsCount_D > ColsCount_C Then
                ColsCount_C = 0
                For k = 0 To ColsCount_D - 1
                    drTb = mdr(k)
                    ADebitName = ADebitName & drTb("ColumnName") & "|"
                Next k
                ' One fewer pipe than columns, because FillRow adds the trailing separator itself
                ' when there is more than one column.
                If ColsCount_D > 1 Then
                    For x = 1 To ColsCount_D - 1
                        strDe = strDe & "|"
                    Next x
                Else
                    strDe = "|"
                End If
            Else
                ColsCount_D = 0
                For k = 0 To ColsCount_C - 1
                    drTb = mdr2(k)
                    ACreditName = ACreditName & drTb("ColumnName") & "|"
                Next k
                ' When both sides are empty this branch still runs and sets strCr to a single pipe
                ' with ColsCount_C at 0.
                If ColsCount_C > 1 Then
                    For x = 1 To ColsCount_C - 1
                        strCr = strCr & "|"
                    Next x
                Else
                    strCr = "|"
                End If
            End If
            ' Equals the winning side's count, because the other side was zeroed above.
            ColsCount = ColsCount_D + ColsCount_C
        Catch ex As System.Exception
            Call UnPrint.WriteErrorLogs(ex.ToString())
            Call UnPrint.MsgShow(ex, "24002", "生成表头出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Configures the note-print control for this ledger type and subscribes to the main window's
    ''' shared menu. Closed removes that subscription.
    ''' </summary>
    Private Sub frmMCLdg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            CheckedToolBar = False
            With MCNotePrint
                .ShowDirection = False
                .ShowTreeBtn = False
                .NoteType = eNoteType.MCLdg
                .NoteName = "多栏式明细账"
            End With
            AddHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
        Catch ex As System.Exception
            Call UnPrint.WriteErrorLogs(ex.ToString())
            Call UnPrint.MsgShow(ex, "24003", "获取数据失败。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Every open child receives the shared menu click. This form acts only when it is the active
    ''' child and no build thread is still running.
    ''' </summary>
    Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        If gMainform.ISActiveChild(Me) = False Then Exit Sub
        If thMcl IsNot Nothing AndAlso thMcl.IsAlive Then Exit Sub

        Dim udMnu As UMenuItem = sender
        Try
            Select Case udMnu.Name
                Case "NotePrintSet"
                    MCNotePrint.ButtonClick(NotePrint.MenuValue.PrintSet)
                Case "Design"
                    MCNotePrint.ButtonClick(NotePrint.MenuValue.Design)
                Case "NotePrintSetup"
                    MCNotePrint.ButtonClick(NotePrint.MenuValue.Print)
                Case "NotePrintView"
                    MCNotePrint.ButtonClick(NotePrint.MenuValue.PrintView)
                Case "Filter"
                    Call MCldgFilter()
                Case "Refresh"
                    Call RefreshMCLdg()
                Case "LedgerFont"
                    ' The font is changed only when rows are loaded.
                    If MclCounts = 0 Then Exit Sub
                    MCLdg.Font = SetLedgerFont("MCLdg")
                Case "ResetColWidth"
                    InitLdgColWidth()
                Case "ToolBars"
                    ShowToolBars(MCNotePrint)
                Case "ExportExcel"
                    ' Builds the export captions with a side prefix, e.g. "借方A|借方B|".
                    Dim mGrid As String = ""
                    Dim k As Integer
                    If ADebitName <> "" Then
                        ' The trailing pipe is dropped before counting, so "A|B|" yields 2 names
                        ' rather than 3. Indexing then uses the untrimmed split.
                        For k = 0 To Strings.Left(ADebitName, Len(ADebitName) - 1).Split("|").Length - 1
                            mGrid = mGrid & "借方" & ADebitName.Split("|")(k) & "|"
                        Next k
                    End If
                    If ACreditName <> "" Then
                        For k = 0 To Strings.Left(ACreditName, Len(ACreditName) - 1).Split("|").Length - 1
                            mGrid = mGrid & "贷方" & ACreditName.Split("|")(k) & "|"
                        Next k
                    End If
                    ' The table goes out with a comma-joined header: ledger name, debit count,
                    ' credit count and the last year-to-date totals.
                    SaveToExcel(tMCls, mdlExcel.FTypes.MCLdg, Nothing, 0, mGrid, mMclName & "," & ColsCount_D & "," & ColsCount_C & "," & mYTDDebit & "," & mYTDCredit)
            End Select
        Catch ex As System.Exception
            Call UnPrint.WriteErrorLogs(ex.ToString())
            Call UnPrint.MsgShow(ex, "24004", "菜单处理出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Copies row j of tMCls into the global g_DataV and FEndBal. It returns False when j is
    ''' negative, at or past MclCounts, or when nothing is loaded. It then rescans every row to sum
    ''' debit and credit for rows with the same period and year. Summary rows are inserted with zero
    ''' debit and credit, so they add nothing.
    ''' </summary>
    Private Function GetDataRecordValue(ByRef j As Integer) As Boolean
        Try
            If j < 0 Then Return False
            If MclCounts = 0 Then Return False
            If j >= MclCounts Then Return False

            If tMCls IsNot Nothing Then
                Dim tRow As DataRow = tMCls.Rows(j)
                g_DataV.mPeriod = VIsDBNulls(tRow.Item("period"), 1)
                g_DataV.mdtDate = VIsDBNulls(tRow.Item("dtdate"), 0)
                g_DataV.mGroupName = VIsDBNulls(tRow.Item("groupname"), 0)
                g_DataV.mGroupNum = VIsDBNulls(tRow.Item("groupnumber"), 0)
                g_DataV.mExp = VIsDBNulls(tRow.Item("Explanation"), 0)
                g_DataV.mCyID = VIsDBNulls(tRow.Item("CurrencyID"), 0)
                g_DataV.mExchangeRate = VIsDBNulls(tRow.Item("ExchangeRate"), 1)
                g_DataV.mDebit = VIsDBNulls(tRow.Item("DebitTotal"), 1)
                g_DataV.mCredit = VIsDBNulls(tRow.Item("CreditTotal"), 1)

                ' The year comes from the row date, not the FYear column, and the period scan
                ' below compares on it.
                g_DataV.mYear = g_DataV.mdtDate.Year
                FEndBal = VIsDBNulls(tRow.Item("FEndBal"), 1)
                tRow = Nothing
                mDebitTotal = 0
                mCreditTotal = 0
                For Each pRow As DataRow In tMCls.Rows
                    ' Each call scans the whole table, so filling N rows costs N full passes.
                    If VIsDBNulls(pRow.Item("period"), 1) = g_DataV.mPeriod AndAlso CDate(VIsDBNulls(pRow.Item("dtdate"), 0)).Year = g_DataV.mYear Then
                        mDebitTotal = mDebitTotal + VIsDBNulls(pRow.Item("DebitTotal"), 1)
                        mCreditTotal = mCreditTotal + VIsDBNulls(pRow.Item("CreditTotal"), 1)
                    End If
                Next
            End If
            Return True
        Catch ex As System.Exception
            Call UnPrint.WriteErrorLogs(ex.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Reads column FCol&lt;ColID&gt; of row j; ColID is 1-based. When tMCls is Nothing the
    ''' function returns its default of 0.
    ''' </summary>
    Private Function getMclFCols(ByRef j As Integer, ByRef ColID As Integer) As Double
        If tMCls IsNot Nothing Then
            Return VIsDBNulls(tMCls.Rows(j)("FCol" & ColID), 1)
        End If
    End Function

    ''' <summary>
    ''' Appends the direction and balance cells for FEndBal. With iindex 0 (opening and summary
    ''' rows) both cells are always written. With iindex 1 (voucher rows) they are written only when
    ''' the filter shows money. Otherwise two empty cell ends are added so the column count stays
    ''' the same.
    ''' </summary>
    Private Sub getFDCBal(ByRef strRowData As String, Optional ByRef iindex As Integer = 0)
        ' The sign is taken after gFormat, so a balance that formats to zero is shown as 平.
        Dim dblFmt As Double = gFormat(FEndBal)
        If dblFmt = 0 Then
            If iindex = 0 Then
                strRowData = strRowData & "平" & Z_
            Else
                If MCFilterTemp.schkDisplayMoney Then
                    strRowData = strRowData & "平" & Z_
                End If
            End If
        ElseIf dblFmt > 0 Then
            If iindex = 0 Then
                strRowData = strRowData & "借" & Z_
            Else
                If MCFilterTemp.schkDisplayMoney Then
                    strRowData = strRowData & "借" & Z_
                End If
            End If
        Else
            If iindex = 0 Then
                strRowData = strRowData & "贷" & Z_
            Else
                If MCFilterTemp.schkDisplayMoney Then
                    strRowData = strRowData & "贷" & Z_
                End If
            End If
        End If

        If iindex = 0 Then
            ' schkShowBal0 chooses between the formatted value and VIsZero.
            If MCFilterTemp.schkShowBal0 Then
                strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
            Else
                strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
            End If
        Else
            If MCFilterTemp.schkDisplayMoney Then
                If MCFilterTemp.schkShowBal0 Then
                    strRowData = strRowData & gFormat(Nes(FEndBal)) & Z_
                Else
                    strRowData = strRowData & VIsZero(Nes(FEndBal), 0)
                End If
            Else
                ' Fills both the direction cell and the balance cell when money is hidden on a
                ' voucher row.
                strRowData = strRowData & idsEmpty & Z_ & Z_
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the opening row's amount cells. Debit FCols come first (1..D), then credit FCols
    ''' (D+1..D+C), and each is added to its side's accumulator before the direction and balance
    ''' cells are appended.
    ''' </summary>
    Private Sub getCyBegBal(ByRef strRowData As String, ByRef i As Integer)
        Dim k As Integer, c As Integer
        If ColsCount_D > 0 Then
            For k = 1 To ColsCount_D
                cyBegBal_D = cyBegBal_D + getMclFCols(i, k)
                strRowData = strRowData & VIsZero(getMclFCols(i, k), 0)
            Next k
        End If
        If ColsCount_C > 0 Then
            ' With D = 0 and C = 3 this visits FCol1 to FCol3, because credit columns start right
            ' after the debit block.
            For c = ColsCount_D + 1 To ColsCount_D + ColsCount_C
                cyBegBal_C = cyBegBal_C + getMclFCols(i, c)
                strRowData = strRowData & VIsZero(getMclFCols(i, c), 0)
            Next c
        End If
        Call getFDCBal(strRowData)
    End Sub

    ''' <summary>
    ''' Writes one cell per amount column for the column-only layout, with zero written as idsEmpty.
    ''' On return the ByRef totals hold the last column read, not a sum.
    ''' </summary>
    Private Sub getCyBal_BZS(ByRef strRowData As String, ByRef i As Integer, ByRef cyBal_D As Double, ByRef cyBal_C As Double)
        Dim k As Integer, c As Integer
        If ColsCount_D > 0 Then
            For k = 1 To ColsCount_D
                cyBal_D = getMclFCols(i, k)
                If cyBal_D = 0 Then
                    strRowData = strRowData & idsEmpty & Z_
                Else
                    strRowData = strRowData & cyBal_D & Z_
                End If
            Next k
        End If

        If ColsCount_C > 0 Then
            For c = ColsCount_D + 1 To ColsCount_D + ColsCount_C
                cyBal_C = getMclFCols(i, c)
                If cyBal_C = 0 Then
                    strRowData = strRowData & idsEmpty & Z_
                Else
                    strRowData = strRowData & cyBal_C & Z_
                End If
            Next c
        End If
    End Sub

    ''' <summary>
    ''' Same cell sequence as getCyBal_BZS. It is used by the amount layout, where these columns
    ''' follow the balance.
    ''' </summary>
    Private Sub getcyBal_YES(ByRef strRowData As String, ByRef i As Integer, ByRef cyBal_D As Double, ByRef cyBal_C As Double)
        Dim k As Integer, c As Integer
        If ColsCount_D > 0 Then
            For k = 1 To ColsCount_D
                cyBal_D = getMclFCols(i, k)
                If cyBal_D = 0 Then
                    strRowData = strRowData & idsEmpty & Z_
                Else
                    strRowData = strRowData & cyBal_D & Z_
                End If
            Next k
        End If

        If ColsCount_C > 0 Then
            For c = ColsCount_D + 1 To ColsCount_D + ColsCount_C
                cyBal_C = getMclFCols(i, c)
                If cyBal_C = 0 Then
                    strRowData = strRowData & idsEmpty & Z_
                Else
                    strRowData = strRowData & cyBal_C & Z_
                End If
            Next c
        End If
    End Sub

    ''' <summary>
    ''' Builds the cell text for data row lRow from tMCls row lRow-3. The first layout
    ''' (radShowType1) is date, voucher, explanation, amount columns, direction, balance. The other
    ''' is date, voucher, explanation, debit, credit, direction, balance, then the amount columns.
    ''' Row 3 is always the opening row. Summary rows are recognised by their explanation text and
    ''' rebuilt in full.
    ''' </summary>
    Private Sub LoadMCldgFillRow(ByRef lRow As Integer, ByRef strRowData As String, ByRef clrBack As UInteger)
        Dim i As Integer
        Dim fMonthBegin As String = iStartPeriod
        Try
            cyBegBal_D = 0
            cyBegBal_C = 0
            cySumBal_D = 0
            cySumBal_C = 0
            cyYTDBal_D = 0
            cyYTDBal_C = 0

            ' Grid rows past the loaded data are left empty.
            If lRow > MclCounts + 2 Then Exit Sub

            i = lRow - 3
            If iStartPeriod.Length < 2 Then fMonthBegin = "0" & iStartPeriod
            If GetDataRecordValue(i) = False Then Exit Sub
            ' Banded colour first; summary rows override it below.
            clrBack = SepLdgRowColor(lRow)
            If MCFilterTemp.radShowType1.Checked Then
                If lRow = 3 Then
                    strRowData = FormatFDate() & Z_ & Z_
                    strRowData = strRowData & "   期 初 余 额" & Z_
                    getCyBegBal(strRowData, i)
                    Call getFDCBal(strRowData)
                    clrBack = SetDCLdgColor
                Else
                    strRowData = FormatFDate() & Z_
                    strRowData = strRowData & GetGroupNameNumber() & Z_
                    strRowData = strRowData & g_DataV.mExp & Z_
                    getCyBal_BZS(strRowData, i, cySumBal_D, cySumBal_C)
                    Call getFDCBal(strRowData, 1)
                    ' For a summary row the voucher row built above is thrown away and rebuilt
                    ' with an empty voucher cell and the summary colour.
                    If g_DataV.mExp = "   本 期 合 计" Then
                        strRowData = FormatFDate() & Z_ & Z_ & "   本 期 合 计" & Z_
                        getCyBal_BZS(strRowData, i, cyYTDBal_D, cyYTDBal_C)
                        Call getFDCBal(strRowData)
                        clrBack = SetDCLdgColor
                    ElseIf g_DataV.mExp = "   本 年 累 计" Then
                        strRowData = FormatFDate() & Z_ & Z_ & "   本 年 累 计" & Z_
                        getCyBal_BZS(strRowData, i, cyYTDBal_D, cyYTDBal_C)
                        Call getFDCBal(strRowData)
                        clrBack = SetYTDBalLdgColor
                    ElseIf g_DataV.mExp = "   期 末 余 额" Then
                        strRowData = FormatFDate() & Z_ & Z_ & "   期 末 余 额" & Z_
                        getCyBal_BZS(strRowData, i, cyYTDBal_D, cyYTDBal_C)
                        Call getFDCBal(strRowData)
                    End If
                End If
            Else
                If lRow = 3 Then
                    strRowData = FormatFDate() & Z_ & Z_
                    strRowData = strRowData & "   期 初 余 额" & Z_
                    ' The opening row has no debit or credit, so those two cells are left blank
                    ' before the balance.
                    strRowData = strRowData & Z_ & Z_
                    Call getFDCBal(strRowData)
                    getcyBal_YES(strRowData, i, cyBegBal_D, cyBegBal_C)
                    clrBack = SetDCLdgColor
                Else
                    strRowData = FormatFDate() & Z_ & GetGroupNameNumber() & Z_
                    strRowData = strRowData & g_DataV.mExp & Z_
                    strRowData = strRowData & VIsZero(g_DataV.mDebit, 0)
                    strRowData = strRowData & VIsZero(g_DataV.mCredit, 0)
                    Call getFDCBal(strRowData, 1)
                    getcyBal_YES(strRowData, i, cySumBal_D, cySumBal_C)
                    ' Uses the period sums GetDataRecordValue computed for this row's period, then
                    ' clears them so the next period starts from zero.
                    If g_DataV.mExp = "   本 期 合 计" Then
                        strRowData = FormatFDate() & Z_ & Z_ & "   本 期 合 计" & Z_
                        strRowData = strRowData & VIsZero(mDebitTotal, 0)
                        strRowData = strRowData & VIsZero(mCreditTotal, 0)
                        Call getFDCBal(strRowData)
                        getcyBal_YES(strRowData, i, cySumBal_D, cySumBal_C)
                        clrBack = SetDCLdgColor
                        mDebitTotal = 0
                        mCreditTotal = 0
                    ElseIf g_DataV.mExp = "   本 年 累 计" Then
                        strRowData = FormatFDate() & Z_ & Z_ & "   本 年 累 计" & Z_
                        ' Shows the larger of the period sum and the balance table's year-to-date
                        ' figure on each side. A period sum of 500 against a year-to-date of 1200
                        ' shows 1200.
                        Call getYTDDeCrBal(g_DataV.mYear, g_DataV.mPeriod)
                        If mDebitTotal > mYTDDebit Then
                            strRowData = strRowData & VIsZero(mDebitTotal, 0)
                        Else
                            strRowData = strRowData & VIsZero(mYTDDebit, 0)
                        End If
                        If mCreditTotal > mYTDCredit Then
                            strRowData = strRowData & VIsZero(mCreditTotal, 0)
                        Else
                            strRowData = strRowData & VIsZero(mYTDCredit, 0)
                        End If
                        Call getFDCBal(strRowData)
                        getcyBal_YES(strRowData, i, cyYTDBal_D, cyYTDBal_C)
                        clrBack = SetYTDBalLdgColor
                    ElseIf g_DataV.mExp = "   期 末 余 额" Then
                        strRowData = FormatFDate() & Z_ & Z_ & "   期 末 余 额" & Z_
                        ' The closing row leaves the debit and credit cells blank.
                        strRowData = strRowData & Z_ & Z_
                        Call getFDCBal(strRowData)
                        getcyBal_YES(strRowData, i, cyYTDBal_D, cyYTDBal_C)
                    End If
                End If
            End If
        Catch ex As System.Exception
            Call UnPrint.WriteErrorLogs(ex.ToString())
            Call UnPrint.MsgShow(ex, "24010", "获取多栏账数据失败。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Sums the year-to-date debit and credit of the main account's direct children for one year
    ''' and period. Children are matched by AccountID prefix and a level one deeper, and the main
    ''' account itself is excluded. StrWhere(1, 0, 2) adds the FStartDate/FEndDate range, the
    ''' currency and any detail filter.
    ''' </summary>
    Private Sub getYTDDeCrBal(ByVal mFYear As Integer, ByVal mPeriod As Integer)
        Try
            If mFAcctID = String.Empty Then Exit Sub

            Dim strSql As String
            strSql = "SELECT Sum(YTDDebit) As sumYTDDebit,Sum(YTDCredit) As sumYTDCredit FROM V_Balance"
            ' In VB, + binds tighter than &, so the level is incremented before it is
            ' concatenated: level 1 gives "Levenl=2".
            strSql = strSql & StrWhere(1, 0, 2) & " And Levenl=" & getAcctLevenl(mFAcctID) + 1 & " AND left(AccountID,len('" & SqlLiteral(mFAcctID) & "'))='" & SqlLiteral(mFAcctID) & "' And AccountID NOT In('" & SqlLiteral(mFAcctID) & "')"
            strSql = strSql & " And Fyear=" & mFYear & " And Period=" & mPeriod & ""

            Dim ds As DataSet = SelectRecord(strSql)
            If ds Is Nothing Then Exit Sub
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            mYTDDebit = VIsDBNulls(ds.Tables(0).Rows(0).Item("sumYTDDebit"), 1)
            mYTDCredit = VIsDBNulls(ds.Tables(0).Rows(0).Item("sumYTDCredit"), 1)
            ds = Nothing
        Catch ex As System.Exception
            Call UnPrint.WriteErrorLogs(ex.ToString())
            Call UnPrint.MsgShow(ex, "24033", "获取借贷累计金额失败。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Merges the two fixed header rows. The leading label columns (3 or 5) are merged vertically.
    ''' k is the last amount column in the first layout. In the first layout with 3 debit columns, k
    ''' is 6, the side caption spans columns 4–6 of row 1, and the balance caption spans 7–8.
    ''' </summary>
    Private Sub SetLdgColMerged()
        Dim i As Integer, k As Integer, iColsCounts As Integer
        Try
            MCLdg.Face.FixedRows = 2
            MCLdg.Merge.UnMergeAll()
            iColsCounts = 3
            If Not MCFilterTemp.radShowType1.Checked Then
                iColsCounts = 5
            End If
            For i = 1 To iColsCounts
                MCLdg.Merge.MergeCell(1, i, 2, i) '凭证字号、摘要
            Next
            k = (iColsCounts + ColsCount_D + ColsCount_C)
            If MCFilterTemp.radShowType1.Checked Then
                MCLdg.Merge.MergeCell(1, iColsCounts + 1, 1, k) '借方
                MCLdg.Merge.MergeCell(1, k + 1, 1, k + 2) '余额
            Else
                ' In the second layout with 2 amount columns, k is 7, so this spans row 1 columns
                ' 6–7 and the next merge spans 8–9.
                MCLdg.Merge.MergeCell(1, iColsCounts + 1, 1, iColsCounts + 2) '借方金额、贷方金额
                MCLdg.Merge.MergeCell(1, iColsCounts + 3, 1, k + 2) '借方
            End If
        Catch ex As System.Exception
            Call UnPrint.WriteErrorLogs(ex.ToString())
            Call UnPrint.MsgShow(ex, "24010", "多栏账表头融合出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the voucher form filtered to the clicked row's voucher. Column 2 holds "group-number"
    ''' and column 1 the date. Summary and opening rows have an empty column 2 and are ignored. On
    ''' Error Resume Next makes any failure fall through to the next statement.
    ''' </summary>
    Private Sub MCLdg_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MCLdg.DblClick
        On Error Resume Next
        If MclCounts = 0 Then Exit Sub

        Dim rowText As String, strMsg As String()
        Dim strvVoucherDate As String

        rowText = Trim(MCLdg.Cell(MCLdg.Sel.Row, 2).Text)

        If rowText = "" Then Exit Sub
        Dim svlf As frmldgVoucher = getLdgForm(eNoteType.Voucher, "")
        If svlf.Visible Then
            svlf.Activate()
        Else
            svlf.Show()
        End If
        strvVoucherDate = Trim(MCLdg.Cell(MCLdg.Sel.Row, 1).Text)
        ' "A-12" splits into group "A" and number 12 for the shared strSqlWhere filter.
        strMsg = rowText.Split("-")
        If strMsg.Length > 0 Then
            strSqlWhere = " where Format(Voucher.dtDate,'YYYY-mm-dd')='" & SqlLiteral(strvVoucherDate) & "' and Voucher.groupname='" & SqlLiteral(strMsg(0).ToString) & "' and Voucher.groupnumber=" & Val(strMsg(1).ToString)
        End If
        svlf.LoadVoucherLedger(idsFilter)
    End Sub

    ''' <summary>
    ''' Rows 1 and 2 are built as pipe-separated header text, and data rows are passed to
    ''' LoadMCldgFillRow. In the first layout with debit names A, B and C, row 1 is
    ''' "日期|凭证字号|摘要|借方|||余额||" and row 2 is "|||A|B|C|方向||". Both have 8 cells, matching ColsCount +
    ''' 5.
    ''' </summary>
    Private Sub MCldg_FillRow(ByVal sender As Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FillRowEvent) Handles MCLdg.FillRow
        Dim i As Integer = e.lRow
        Try
            If i = 1 Then
                If MCFilterTemp.radShowType1.Checked Then
                    e.strRowData = "日期|凭证字号|摘要|"

                    If ColsCount_D > 0 Then
                        e.strRowData = e.strRowData & "借方"
                        ' One column needs no extra separator; several need strDe plus one, so the
                        ' caption and its blank cells fill exactly n cells.
                        If ColsCount_D = 1 Then
                            e.strRowData = e.strRowData & strDe
                        ElseIf ColsCount_D > 1 Then
                            e.strRowData = e.strRowData & strDe & "|"
                        End If
                    End If

                    If ColsCount_C > 0 Then
                        e.strRowData = e.strRowData & "贷方"
                        If ColsCount_C = 1 Then
                            e.strRowData = e.strRowData & strCr
                        ElseIf ColsCount_C > 1 Then
                            e.strRowData = e.strRowData & strCr & "|"
                        End If
                    End If

                    e.strRowData = e.strRowData & "余额||"

                Else
                    ' The second layout puts the seven fixed captions first, then the side caption
                    ' over the amount columns.
                    e.strRowData = "日期|凭证字号|摘要|借方金额|贷方金额|余额||"
                    If ColsCount_D > 0 Then
                        e.strRowData = e.strRowData & "借方"
                        If ColsCount_D = 1 Then
                            e.strRowData = e.strRowData & strDe
                        ElseIf ColsCount_D > 1 Then
                            e.strRowData = e.strRowData & strDe & "|"
                        End If
                    End If
                    If ColsCount_C > 0 Then
                        e.strRowData = e.strRowData & "贷方"
                        If ColsCount_C = 1 Then
                            e.strRowData = e.strRowData & strCr
                        ElseIf ColsCount_C > 1 Then
                            e.strRowData = e.strRowData & strCr & "|"
                        End If
                    End If
                End If

            ElseIf i = 2 Then
                If MCFilterTemp.radShowType1.Checked Then
                    e.strRowData = "|||"
                    e.strRowData = e.strRowData & ADebitName & ACreditName & "方向||"
                Else
                    ' Blank cells under the five vertically merged captions, then 方向 under the
                    ' direction column; the amount column names follow the balance.
                    e.strRowData = "|||||方向||"
                    e.strRowData = e.strRowData & ADebitName & ACreditName
                End If
            Else
                LoadMCldgFillRow(e.lRow, e.strRowData, e.clrBack)
            End If

        Catch ex As System.Exception
            Call UnPrint.WriteErrorLogs(ex.ToString())
            Call UnPrint.MsgShow(ex, "24005", "读取数据失败。", "")
        End Try
    End Sub
    Private Sub getcyBalNotePrint(ByRef i As Integer)
        Dim k As Integer, c As Integer
        Dim cyBal_D As Double = 0
        Dim cyBal_C As Double = 0
        If ColsCount_D > 0 Then
            For k = 1 To ColsCount_D
                cyBal_D = cyBal_D + getMclFCols(i, k)
            Next k
        End If
        If ColsCount_C > 0 Then
            For c = ColsCount_D + 1 To ColsCount_D + ColsCount_C
                cyBal_C = cyBal_C + getMclFCols(i, c)
            Next c
        End If
    End Sub
    ''' <summary>
    ''' Fills print fields for a summary line. The voucher number is blank, the explanation is
    ''' given, and debit and credit come from the passed totals. Printing either amount also resets
    ''' its running accumulator. Direction and balance come from FEndBal, and the balance text is
    ''' left unchanged when FEndBal is zero.
    ''' </summary>
    Private Sub getSumYTDBalNotePrint(ByRef mszKey As String, ByRef mszText As String, ByRef mExp As String, ByRef mDe As Double, ByRef mCr As Double)
        Select Case mszKey
            Case "Year"
                mszText = g_DataV.mYear
            Case "Month"
                mszText = g_DataV.mPeriod
            Case "Day"
                mszText = g_DataV.mdtDate.Day
            Case "VchNo"
                mszText = ""
            Case "Exp"
                mszText = mExp
            Case "Debit"
                mszText = mDe
                mDebitTotal = 0
            Case "Credit"
                mszText = mCr
                mCreditTotal = 0
            Case "DC"
                mszText = getstrBalanceFDC(FEndBal)
            Case "Balance"
                If Not FEndBal = 0 Then
                    mszText = FEndBal
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Supplies fields for a carry-forward or brought-forward line at a page break. These are the
    ''' current record's debit and credit, direction and balance when money is shown, and the
    ''' summary values when the record is a summary row.
    ''' </summary>
    Private Sub getPrevNextQueryData(ByRef mszKey As String, ByRef mszText As String)
        Select Case mszKey
            Case "Debit"
                mszText = g_DataV.mDebit
            Case "Credit"
                mszText = g_DataV.mCredit
        End Select

        If MCFilterTemp.schkDisplayMoney Then
            If mszKey = "DC" Then
                mszText = getstrBalanceFDC(FEndBal)
            End If
            If mszKey = "Balance" Then
                If Not FEndBal = 0 Then
                    mszText = FEndBal
                End If
            End If
        End If
        If g_DataV.mExp = "   本 期 合 计" Then
            Call getSumYTDBalNotePrint(mszKey, mszText, "   本 期 合 计", mDebitTotal, mCreditTotal)
        ElseIf g_DataV.mExp = "   本 年 累 计" Then
            Call getYTDDeCrBal(g_DataV.mYear, g_DataV.mPeriod)
            Call getSumYTDBalNotePrint(mszKey, mszText, "   本 年 累 计", mYTDDebit, mYTDCredit)
        ElseIf g_DataV.mExp = "   期 末 余 额" Then
            Call getSumYTDBalNotePrint(mszKey, mszText, "   期 末 余 额", 0, 0)
        End If
    End Sub
    ''' <summary>
    ''' Answers the print engine one field key at a time for 1-based entry nEntryNo. Ledger-level
    ''' keys are answered first, then column titles, then page-break lines, then per-record fields.
    ''' Amount keys such as "C03Amt" map to FCol3 of the record.
    ''' </summary>
    Private Sub MCNotePrint_QueryData(ByVal szKey As String, ByVal nRecordNo As Long, ByVal nEntryNo As Long, ByRef szText As String, ByVal nRcdNo As Integer) Handles MCNotePrint.QueryData
        Dim entryNO As Long
        Dim g As Integer, i As Integer, j As String, c As Integer, k As Integer, strc As String
        Try
            Select Case szKey
                Case "PeriodRange", "MclPeriod"
                    szText = LabelValue(strYearPeriod)
                Case "CyName"
                    szText = LabelValue(strCy)
                Case "CyCode"
                    szText = g_DataV.mCyID
                Case "LedgerName"
                    szText = mMclName
                Case "Year"
                    szText = g_DataV.mYear
                Case "AcctCodeAndName"
                    szText = mFAcctID & " " & GetAcctIDName(mFAcctID, "")
            End Select

            ' CDir reports the side whose column count is nonzero; the credit block below runs
            ' after this one.
            If mdr IsNot Nothing Then
                If ColsCount_D > 0 Then
                    If szKey = "CDir" Then
                        szText = "借"
                    End If

                    If InStr(szKey, "CName") > 0 Then
                        For g = 0 To ColsCount_D - 1
                            i = g + 1
                            j = CStr(i)
                            ' Keys are zero-padded to two digits, so column 3 answers "CName03".
                            If j.Length < 2 Then j = "0" & j
                            If szKey = "CName" & j Then
                                szText = mdr(g).Item("ColumnName")
                            End If
                        Next
                    End If
                End If
            End If


            If mdr2 IsNot Nothing Then
                If ColsCount_C > 0 Then
                    If szKey = "CDir" Then
                        szText = "贷"
                    End If
                    If InStr(szKey, "CName") > 0 Then
                        For c = 0 To ColsCount_C - 1
                            k = c + 1
                            strc = CStr(k)
                            If strc.Length < 2 Then strc = "0" & strc
                            If szKey = "CName" & strc Then
                                szText = mdr2(c).Item("ColumnName")
                            End If
                        Next
                    End If
                End If
            End If

            entryNO = nEntryNo - 1
            ' With page-break lines on, entry mPerEntrys*i-1 is the last line of page i ("过次页")
            ' and mPerEntrys*i is the first line of the next page ("承前页"). With 20 per page that
            ' is entries 19 and 20. Other entries are mapped back to a data row by
            ' PubModel.getCounts.
            If CheckedPrevNext Then
                If nEntryNo >= mPerEntrys And MclCounts > mPerEntrys Then
                    If nRcdNo = 0 Then Exit Sub
                    For i = 1 To nRcdNo - 1
                        If entryNO = (mPerEntrys * i - 1) Or (entryNO = (mPerEntrys * i)) Then
                            If szKey = "Exp" Then
                                szText = IIf(entryNO = (mPerEntrys * i - 1), "   过次页", "   承前页")
                            End If
                            Call getPrevNextQueryData(szKey, szText)
                            Exit Sub
                        End If
                    Next i
                    entryNO = PubModel.getCounts(nEntryNo, mPerEntrys, nRcdNo)
                End If
            End If

            ' Loads the record into g_DataV and FEndBal. Out-of-range entries produce no field
            ' text.
            If Not GetDataRecordValue(entryNO) Then Exit Sub

            If InStr(szKey, "Amt") > 0 Then
                For g = 1 To ColsCount
                    j = CStr(g)
                    If j.Length < 2 Then j = "0" & j
                    If szKey = "C" & j & "Amt" Then
                        szText = getMclFCols(entryNO, g)
                    End If
                Next
            End If

            ' Entry 0 is the opening-balance row written with uid 1, so it gets fixed date parts,
            ' zero amounts and the opening label.
            If entryNO = 0 Then
                Select Case szKey
                    Case "Year"
                        szText = g_DataV.mYear
                    Case "Month"
                        szText = g_DataV.mPeriod
                    Case "Day"
                        szText = g_DataV.mdtDate.Day
                    Case "VchNo"
                        szText = ""
                    Case "Debit", "Credit"
                        szText = 0
                    Case "Exp"
                        szText = "   期 初 余 额"
                    Case "DC"
                        Call getcyBalNotePrint(entryNO)
                        szText = getstrBalanceFDC(FEndBal)
                    Case "Balance"
                        If Not FEndBal = 0 Then
                            szText = FEndBal
                        End If
                End Select
                Exit Sub
            End If


            Select Case szKey
                Case "Year"
                    szText = g_DataV.mYear
                Case "Month"
                    szText = g_DataV.mPeriod
                Case "Day"
                    szText = g_DataV.mdtDate.Day
                Case "VchNo"
                    szText = GetGroupNameNumber()
                Case "Exp"
                    szText = g_DataV.mExp
                Case "CyName"
                    szText = GetCyIDFromList("", g_DataV.mCyID)
                Case "CyRate"
                    ' The rate is used as a Boolean, so a rate of 0 leaves the text unchanged.
                    If (g_DataV.mExchangeRate) Then
                        szText = g_DataV.mExchangeRate
                    End If
                Case "Debit"
                    szText = g_DataV.mDebit
                    ' The printed amounts are accumulated here so the following period-total line
                    ' reports what was printed. getSumYTDBalNotePrint and QueryRecordCounts reset
                    ' them.
                    mDebitTotal = mDebitTotal + g_DataV.mDebit
                Case "Credit"
                    szText = g_DataV.mCredit
                    mCreditTotal = mCreditTotal + g_DataV.mCredit
            End Select

            If MCFilterTemp.schkDisplayMoney Then
                If szKey = "DC" Then
                    szText = getstrBalanceFDC(FEndBal)
                End If
                If szKey = "Balance" Then
                    If Not FEndBal = 0 Then
                        szText = FEndBal
                    End If
                End If
            Else
                ' With money hidden, the direction is blank and the balance is 0 for ordinary
                ' records.
                If szKey = "DC" Then
                    szText = ""
                End If
                If szKey = "Balance" Then
                    szText = 0
                End If
            End If

            If g_DataV.mExp = "   本 期 合 计" Then
                Call getSumYTDBalNotePrint(szKey, szText, "   本 期 合 计", mDebitTotal, mCreditTotal)
            ElseIf g_DataV.mExp = "   本 年 累 计" Then
                Call getYTDDeCrBal(g_DataV.mYear, g_DataV.mPeriod)
                Call getSumYTDBalNotePrint(szKey, szText, "   本 年 累 计", mYTDDebit, mYTDCredit)
            ElseIf g_DataV.mExp = "   期 末 余 额" Then
                Call getSumYTDBalNotePrint(szKey, szText, "   期 末 余 额", 0, 0)
            End If

        Catch ex As System.Exception
            Call UnPrint.WriteErrorLogs(ex.ToString())
            Call UnPrint.MsgShow(ex, "24011", "套打请求数据出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Gives the print control the date span from the first to the last loaded row.
    ''' </summary>
    Private Sub MCNotePrint_QueryDate(ByRef BeginDate As Date, ByRef EndDate As Date) Handles MCNotePrint.QueryDate
        If MclCounts = 0 Then Exit Sub
        If tMCls IsNot Nothing Then
            BeginDate = tMCls.Rows(0)("dtdate")
            EndDate = tMCls.Rows(MclCounts - 1)("dtdate")
        End If
    End Sub

    ''' <summary>
    ''' Resets the print accumulators and reports one record count from PubModel.getPrevNextEntrys.
    ''' It also keeps the page size that QueryData uses for page-break lines.
    ''' </summary>
    Private Sub MCNotePrint_QueryRecordCounts(ByRef rCounts() As Long, ByVal PerEntrys As Integer) Handles MCNotePrint.QueryRecordCounts
        mDebitTotal = 0
        mCreditTotal = 0
        ReDim rCounts(0)
        rCounts(0) = PubModel.getPrevNextEntrys(MclCounts, PerEntrys)

        mPerEntrys = PerEntrys
    End Sub
    Private Sub MCldg_FormatValue(ByVal sender As Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FormatValueEvent) Handles MCLdg.FormatValue
        e.strResult = Format(e.varValue, e.strFormat)
    End Sub

    ''' <summary>
    ''' Sets alignment and currency format per column for the active layout. In the first layout the
    ''' loops leave i equal to the debit count and j to the credit count, so 4+i+j lands on the
    ''' direction column. With 3 debit columns i ends at 3 and j stays 0, giving direction column 7
    ''' and balance column 8.
    ''' </summary>
    Private Sub SetLdgFormat()
        Dim i As Long, j As Long
        Try
            With MCLdg
                .Face.PrefixHeight = 0
                .Face.Switch(OutlineVisible) = True
                .Face.Switch(ColBandVisible) = False
                .Face.Switch(HorzGridVisible) = True
                .Col(1).Align = E_LDG_Align.LDG_CENTER
                .Col(2).Align = E_LDG_Align.LDG_CENTER
                .Col(3).Align = E_LDG_Align.LDG_LEFT
                If MCFilterTemp.radShowType1.Checked Then
                    If ColsCount_D > 0 Then
                        For i = 0 To ColsCount_D - 1
                            .Col(4 + i).Format = idsCurFmt
                            .Col(4 + i).Align = E_LDG_Align.LDG_RIGHT
                        Next
                    End If

                    If ColsCount_C > 0 Then
                        For j = 0 To ColsCount_C - 1
                            .Col(4 + i + j).Format = idsCurFmt
                            .Col(4 + i + j).Align = E_LDG_Align.LDG_RIGHT
                        Next
                    End If

                    .Col(4 + i + j).Align = E_LDG_Align.LDG_CENTER
                    .Col(5 + i + j).Format = idsCurFmt
                    .Col(5 + i + j).Align = E_LDG_Align.LDG_RIGHT

                Else
                    ' Second layout: debit, credit and balance sit at columns 4, 5 and 7,
                    ' direction at 6, and the amount columns start at 8.
                    .Col(4).Format = idsCurFmt
                    .Col(4).Align = E_LDG_Align.LDG_RIGHT
                    .Col(5).Format = idsCurFmt
                    .Col(5).Align = E_LDG_Align.LDG_RIGHT
                    .Col(6).Align = E_LDG_Align.LDG_CENTER

                    .Col(7).Format = idsCurFmt
                    .Col(7).Align = E_LDG_Align.LDG_RIGHT

                    If ColsCount_D > 0 Then
                        For i = 0 To ColsCount_D - 1
                            .Col(8 + i).Format = idsCurFmt
                            .Col(8 + i).Align = E_LDG_Align.LDG_RIGHT
                        Next
                    End If

                    If ColsCount_C > 0 Then
                        For j = 0 To ColsCount_C - 1
                            .Col(8 + i + j).Format = idsCurFmt
                            .Col(8 + i + j).Align = E_LDG_Align.LDG_RIGHT
                        Next
                    End If
                End If

                .Face.ForceRefresh()
            End With
        Catch ex As System.Exception
            Call UnPrint.WriteErrorLogs(ex.ToString())
            Call UnPrint.MsgShow(ex, "24006", "设置格式出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Sizes the columns as multiples of the font size. The column count is ColsCount + 5 in the
    ''' first layout (3 labels, amounts, direction, balance) and ColsCount + 7 in the second (7
    ''' fixed columns, then amounts). The same loop-variable reuse as in SetLdgFormat places the
    ''' last two columns.
    ''' </summary>
    Private Sub InitLdgColWidth()
        Dim ldgWidth As Single, i As Long, j As Long
        Try
            With MCLdg

                ldgWidth = .Font.Size
                If MCFilterTemp.radShowType1.Checked Then
                    .Face.Cols = ColsCount + 5
                    .Col(1).Width = 10 * ldgWidth
                    .Col(2).Width = 8 * ldgWidth
                    .Col(3).Width = 20 * ldgWidth

                    If ColsCount_D > 0 Then
                        For i = 0 To ColsCount_D - 1
                            .Col(4 + i).Width = 10 * ldgWidth
                        Next
                    End If

                    If ColsCount_C > 0 Then
                        For j = 0 To ColsCount_C - 1
                            .Col(4 + i + j).Width = 10 * ldgWidth
                        Next
                    End If

                    .Col(4 + i + j).Width = 4 * ldgWidth  '余额方向
                    .Col(5 + i + j).Width = 10 * ldgWidth
                Else
                    .Face.Cols = ColsCount + 7
                    .Col(1).Width = 10 * ldgWidth
                    .Col(2).Width = 8 * ldgWidth
                    .Col(3).Width = 20 * ldgWidth
                    .Col(4).Width = 10 * ldgWidth
                    .Col(5).Width = 10 * ldgWidth
                    .Col(6).Width = 4 * ldgWidth '余额方向
                    .Col(7).Width = 10 * ldgWidth

                    If ColsCount_D > 0 Then
                        For i = 0 To ColsCount_D - 1
                            .Col(8 + i).Width = 10 * ldgWidth
                        Next
                    End If

                    If ColsCount_C > 0 Then
                        For j = 0 To ColsCount_C - 1
                            .Col(8 + i + j).Width = 10 * ldgWidth
                        Next
                    End If
                End If
                ' Date and voucher stay visible during horizontal scrolling.
                .Face.FixedCols = 2
                .Face.ForceRefresh()
            End With
        Catch ex As System.Exception
            Call UnPrint.WriteErrorLogs(ex.ToString())
            Call UnPrint.MsgShow(ex, "24007", "预设列宽出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Appends an Access crosstab body to the TRANSFORM head passed in strsql, with one row per
    ''' voucher entry. The 13 fixed columns occupy indexes 0–12, so pivoted account columns start at
    ''' 13, matching colsLens 12 in SaveToGlMclData. An empty strPIV defaults to the AccountID
    ''' prefix the length of strAcctID, and both ByRef arguments are changed in the caller.
    ''' </summary>
    Private Function SQLStrings(ByRef strsql As String, ByRef strFDC As String, ByRef strAcctID As String, ByRef strPIV As String) As String
        If strPIV = "" Then
            strPIV = "left(AccountID,len('" & SqlLiteral(strAcctID) & "'))"
        End If
        strsql = strsql & "  SELECT  FYear,period,dtdate,groupname,groupnumber,CurrencyID,ExchangeRate,DetailNumber,Explanation,DebitTotal,CreditTotal,EntryID,VoucherID FROM V_Voucher " & StrWhere(0, 0, 1)
        strsql = strsql & " AND left(AccountID,len('" & SqlLiteral(mFAcctID) & "'))='" & SqlLiteral(mFAcctID) & "' "
        strsql = strsql & " group by FYear,period,dtdate,groupname,groupnumber,DetailNumber,Explanation,DebitTotal,CreditTotal,CurrencyID,ExchangeRate,EntryID,VoucherID  order by FYear,period,dtdate,groupname,groupnumber,EntryID  PIVOT " & strPIV

        Return strsql
    End Function
    ''' <summary>
    ''' Voucher-level version with 8 fixed columns (indexes 0–7), so the pivot starts at index 8,
    ''' matching colsLens 7. The amounts are fetched later by getSumDebitCredit.
    ''' </summary>
    Private Function SQLStrings1(ByRef strsql As String, ByRef strFDC As String, ByRef strAcctID As String, ByRef strPIV As String) As String
        If strPIV = "" Then
            strPIV = "left(AccountID,len('" & SqlLiteral(strAcctID) & "'))"
        End If
        strsql = strsql & "  SELECT  FYear,period,dtdate,groupname,groupnumber,CurrencyID,ExchangeRate,VoucherID FROM V_Voucher " & StrWhere(0, 0, 1)
        strsql = strsql & " AND left(AccountID,len('" & SqlLiteral(mFAcctID) & "'))='" & SqlLiteral(mFAcctID) & "' "
        strsql = strsql & " group by FYear,period,dtdate,groupname,groupnumber,CurrencyID,ExchangeRate,VoucherID  order by FYear,period,dtdate,groupname,groupnumber  PIVOT " & strPIV

        Return strsql
    End Function
    ''' <summary>
    ''' Builds the WHERE clause from the filter. The range runs from day 01 of the start period to
    ''' the last day of the end period; start period 3 and end period 5 span month 3 of the start
    ''' year to the end of month 5 of the end year. i moves both periods back, and a result of 0
    ''' becomes 1. iDateSign picks StartDate/EndDate (0), dtdate (1) or FStartDate/FEndDate (other).
    ''' </summary>
    Private Function StrWhere(ByVal iindex As Integer, Optional ByVal i As Integer = 0, Optional ByVal iDateSign As Integer = 0) As String
        Dim sqlWhere As String = ""
        Dim iStartPeriod_V As Integer = CInt(CDbl(iStartPeriod) - i)
        Dim iEndPeriod_V As Integer = CInt(CDbl(iEndPeriod) - i)
        If iStartPeriod_V = 0 Then iStartPeriod_V = 1
        If iEndPeriod_V = 0 Then iEndPeriod_V = 1
        If iDateSign = 0 Then '业务日期
            sqlWhere = " where format(StartDate,'YYYY-MM-dd')>='" & Format(CDate(iStartYear & "-" & iStartPeriod_V & "-" & "01"), "yyyy-MM-dd") & _
                       "' and  format(EndDate,'YYYY-MM-dd')<='" & Format(CDate(iEndYear & "-" & iEndPeriod_V & "-" & System.DateTime.DaysInMonth(iEndYear, iEndPeriod_V)), "yyyy-MM-dd") & "'"
        Else
            If iDateSign = 1 Then '会计日期
                sqlWhere = " where format(dtdate,'YYYY-MM-dd')>='" & Format(CDate(iStartYear & "-" & iStartPeriod_V & "-" & "01"), "yyyy-MM-dd") & _
                           "' and  format(dtdate,'YYYY-MM-dd')<='" & Format(CDate(iEndYear & "-" & iEndPeriod_V & "-" & System.DateTime.DaysInMonth(iEndYear, iEndPeriod_V)), "yyyy-MM-dd") & "'"
            Else '单据日期
                sqlWhere = " where format(FStartDate,'YYYY-MM-dd')>='" & Format(CDate(iStartYear & "-" & iStartPeriod_V & "-" & "01"), "yyyy-MM-dd") & _
                           "' and  format(FEndDate,'YYYY-MM-dd')<='" & Format(CDate(iEndYear & "-" & iEndPeriod_V & "-" & System.DateTime.DaysInMonth(iEndYear, iEndPeriod_V)), "yyyy-MM-dd") & "'"
            End If
        End If

        sqlWhere = sqlWhere & " AND CurrencyID ='" & GetCyIDFromList(MCFilterTemp.cbCury.Text, "") & "'"

        Dim mStrItem As String
        Dim mIDStart As String
        Dim mIDEnd As String
        ' With g_SoftTag = 1, the item boxes are turned into detail ID lists. Equal boxes give one
        ' IN list, two boxes an OR of two lists, one box its own list. Otherwise each non-empty
        ' box adds a substring LIKE, and both are joined with AND.
        If g_SoftTag = 1 Then
            mStrItem = getStrItemClass(MCFilterTemp.cbItemClass.Text, "")
            mIDStart = GetItemDetailID(mStrItem, MCFilterTemp.cbItemStartID.Text)
            mIDEnd = GetItemDetailID(mStrItem, MCFilterTemp.cbItemEndID.Text)
            If Not mIDStart = "" And Not mIDEnd = "" Then
                If Not IsEmptyStr(MCFilterTemp.cbItemStartID.Text) And Not IsEmptyStr(MCFilterTemp.cbItemEndID.Text) Then
                    If MCFilterTemp.cbItemStartID.Text = MCFilterTemp.cbItemEndID.Text Then
                        sqlWhere = sqlWhere & " AND DetailNumber in (" & mIDStart & ")"
                    Else
                        sqlWhere = sqlWhere & " AND (DetailNumber in (" & mIDStart & ")"
                        sqlWhere = sqlWhere & " OR DetailNumber in (" & mIDEnd & "))"
                    End If
                Else
                    If Not IsEmptyStr(MCFilterTemp.cbItemStartID.Text) Then
                        sqlWhere = sqlWhere & " AND DetailNumber in (" & mIDStart & ")"
                    Else
                        If Not IsEmptyStr(MCFilterTemp.cbItemEndID.Text) Then
                            sqlWhere = sqlWhere & " AND DetailNumber in (" & mIDEnd & ")"
                        End If
                    End If
                End If
            End If
        Else
            If Not IsEmptyStr(MCFilterTemp.cbItemStartID.Text) Then sqlWhere = sqlWhere & " AND DetailNumber like '%" & Replace(MCFilterTemp.cbItemStartID.Text, "'", "''") & "%'"
            If Not IsEmptyStr(MCFilterTemp.cbItemEndID.Text) Then sqlWhere = sqlWhere & " AND DetailNumber like '%" & Replace(MCFilterTemp.cbItemEndID.Text, "'", "''") & "%'"
        End If
        ' A nonzero iindex with both item boxes empty restricts rows to DetailNumber idsDummy.
        If Not iindex = 0 And (IsEmptyStr(MCFilterTemp.cbItemStartID.Text) And IsEmptyStr(MCFilterTemp.cbItemEndID.Text)) Then
            sqlWhere = sqlWhere & " AND DetailNumber = '" & idsDummy & "' "
        End If
        Return sqlWhere
    End Function

    ''' <summary>
    ''' Reads the period range, builds the captions, empties GLMclData and runs the build. The grid
    ''' is cut back to its header rows first, so no stale data row is drawn during the rebuild.
    ''' </summary>
    Private Sub RefreshLedger()
        Dim mAcctMsg As String
        Dim mDetailMsg As String
        Dim YearPeriod As String
        Try
            mDebitTotal = 0
            mCreditTotal = 0
            iStartYear = ""
            iEndYear = ""
            iStartPeriod = ""
            iEndPeriod = ""

            With MCFilterTemp
                iStartYear = .NumUpDoYear1.Value
                iEndYear = .NumUpDoYear2.Value
                iStartPeriod = .NumUpDoPeriod1.Value
                iEndPeriod = .NumUpDoPeriod2.Value
            End With

            YearPeriod = "会计期间：" & iStartYear & "年第" & iStartPeriod & "期"
            strCy = "币别：" & Trim(MCFilterTemp.cbCury.Text)
            MCNotePrint.MSG2 = strCy

            ' Caption forms: a single period; "-N期" for a range within one year; or the full end
            ' year and period.
            If iStartYear = iEndYear And iStartPeriod = iEndPeriod Then
                strYearPeriod = YearPeriod
            ElseIf iStartYear = iEndYear And Not iStartPeriod = iEndPeriod Then
                strYearPeriod = YearPeriod & "-" & iEndPeriod & "期"
            Else
                strYearPeriod = YearPeriod & "-" & iEndYear & "年第" & iEndPeriod & "期"
            End If
            MCNotePrint.MSG1 = strYearPeriod

            ' The same start/end rules as StrWhere, recorded as text in g_DataV for the printed
            ' header.
            If Not IsEmptyStr(MCFilterTemp.cbItemStartID.Text) And Not IsEmptyStr(MCFilterTemp.cbItemEndID.Text) Then
                If MCFilterTemp.cbItemStartID.Text = MCFilterTemp.cbItemEndID.Text Then
                    g_DataV.mDetailID = MCFilterTemp.cbItemStartID.Text
                Else
                    g_DataV.mDetailID = MCFilterTemp.cbItemStartID.Text & "," & MCFilterTemp.cbItemEndID.Text
                End If
            Else
                If Not IsEmptyStr(MCFilterTemp.cbItemStartID.Text) Then
                    g_DataV.mDetailID = MCFilterTemp.cbItemStartID.Text
                Else
                    If Not IsEmptyStr(MCFilterTemp.cbItemEndID.Text) Then
                        g_DataV.mDetailID = MCFilterTemp.cbItemEndID.Text
                    Else
                        g_DataV.mDetailID = ""
                    End If
                End If
            End If

            mAcctMsg = (Trim("账簿名称：" & mMclName))
            mDetailMsg = GetmDetailNumber("")
            If Trim(mDetailMsg) <> idsEmpty Then
                mDetailMsg = " -" & mDetailMsg
            End If
            MCNotePrint.AcctMSG = mAcctMsg & mDetailMsg
            Text = "多栏式明细账 - " & mAcctMsg & mDetailMsg
            MclCounts = 0
            MCLdg.Face.Rows = 2
            ' GLMclData is a scratch table rebuilt on each load. If it cannot be emptied, the
            ' build is skipped.
            If Not ExecuteAccess("delete from GLMclData", True) Then Exit Sub
            TheadRefreshLedger()
        Catch ex As System.Exception
            Call UnPrint.WriteErrorLogs(ex.ToString())
            Call UnPrint.MsgShow(ex, "24012", "获取数据失败。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the build on a worker thread while this thread pumps messages every 50 ms until it
    ''' stops. The grid and print control are disabled meanwhile, so no handler reads a half-built
    ''' table.
    ''' </summary>
    Private Sub TheadRefreshLedger()
        Try
            MCLdg.Enabled = False
            MCNotePrint.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            ' The worker sets the cursor, grid rows and font directly, which would otherwise raise
            ' a cross-thread exception.
            CheckForIllegalCrossThreadCalls = False
            thMcl = New System.Threading.Thread(AddressOf Me.TheadSaveToGlMClData)
            thMcl.Start()
            Do While (thMcl.ThreadState <> System.Threading.ThreadState.Stopped)
                Call UnPrint.SetMsgString("正在生成多栏账,请稍候...")
                Application.DoEvents()
                System.Threading.Thread.Sleep(50)
            Loop
            Me.Cursor = Cursors.Default
            Call UnPrint.SetMsgString("")
            MCLdg.Enabled = True
            MCNotePrint.Enabled = True
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Picks the side to read (strFDC '0' when debit columns outnumber credit, else '1') and reads
    ''' that side's MultiColumn accounts. It builds the crosstab head for amounts and for the
    ''' year-to-date balance and chooses the entry-level or voucher-level query. It then writes
    ''' GLMclData and reloads tMCls and the grid row count.
    ''' </summary>
    Private Sub TheadSaveToGlMClData()
        Try
            Dim mSql As String
            Dim strSelect As String
            Dim strFDC As String = String.Empty
            Dim strYTD As String
            Dim mFDatas As DataTable
            Dim strAcctID_A As String = String.Empty
            Dim strAcctID_strDetail As String
            Dim strAcctID As String = String.Empty

            mSql = String.Concat("select AccountID from MultiColumn  where ledgerID=", mLedgerID, strAcctNot, "")
            If ColsCount_D > ColsCount_C Then
                strFDC = "0"
            Else
                strFDC = "1"
            End If
            mSql = mSql & " and DC='" & strFDC & "' "

            mFDatas = SelectRecord(mSql).Tables(0)
            If mFDatas Is Nothing Then Exit Sub
            If mFDatas.Rows.Count = 0 Then Exit Sub

            Dim str As String = String.Empty
            strAcctID_A = VIsDBNulls(mFDatas.Rows(0).Item("AccountID"), 0)
            ' Accounts stored as "account,detail" pivot on AccountID+','+DetailNumber. The detail
            ' parts are gathered into a quoted list: rows "X,01" and "X,02" give "'01','02'".
            If InStr(strAcctID_A, ",") > 0 Then
                strAcctID = "AccountID+','+DetailNumber"
                Dim temp As String = String.Empty
                Dim c As Integer
                Dim detailStr As String()
                For c = 0 To mFDatas.Rows.Count - 1
                    temp = VIsDBNulls(mFDatas.Rows(c).Item("AccountID"), 0)
                    detailStr = temp.Split(",")
                    If detailStr.Length > 0 Then
                        str = str & ",'" & SqlLiteral(detailStr(1).ToString) & "'"
                    End If
                Next
                If str <> "" Then
                    ' The Mid statement overwrites the leading comma with a space, and Trim then
                    ' removes it.
                    Mid(str, 1, 1) = " "
                    str = Trim(str)
                End If
            End If
            If MCFilterTemp.chkShowNeg.Checked Then
                ' A nonzero debit sum is shown as is; otherwise the credit sum is negated. Debit 0
                ' and credit 80 give -80.
                strSelect = " TRANSFORM IIF(sum(DebitTotal),sum(DebitTotal),-sum(CreditTotal))"
                strAcctID_strDetail = "TRANSFORM IIF(sum(CreditTotal),sum(CreditTotal),-sum(DebitTotal)) "
            Else
                strSelect = "TRANSFORM sum(DebitTotal)"
                strAcctID_strDetail = "TRANSFORM sum(CreditTotal)"
            End If

            If ColsCount_D > ColsCount_C Then
                If MCFilterTemp.RbtSetYtd1.Checked Then
                    ' RbtSetYtd1 gives net year-to-date (debit minus credit); otherwise only the
                    ' chosen side's year-to-date is summed.
                    strYTD = "TRANSFORM sum(Balance.YTDDebit)-sum(Balance.YTDCredit)"
                Else
                    strYTD = "TRANSFORM sum(Balance.YTDDebit) AS YTDDeBal"
                End If
                If MCFilterTemp.chkForwardNext.Checked Then
                    mSql = SQLStrings(strSelect, strFDC, strAcctID_A, strAcctID)
                Else
                    mSql = SQLStrings1(strSelect, strFDC, strAcctID_A, strAcctID)
                End If

            Else
                If MCFilterTemp.RbtSetYtd1.Checked Then
                    strYTD = "TRANSFORM sum(Balance.YTDDebit)-sum(Balance.YTDCredit)"
                Else
                    strYTD = "TRANSFORM sum(Balance.YTDCredit) AS YTDCrBal"
                End If
                If MCFilterTemp.chkForwardNext.Checked Then
                    mSql = SQLStrings(strAcctID_strDetail, strFDC, strAcctID_A, strAcctID)
                Else
                    mSql = SQLStrings1(strAcctID_strDetail, strFDC, strAcctID_A, strAcctID)
                End If
            End If

            Me.Cursor = Cursors.WaitCursor
            Call SaveToGlMclData(mSql, strYTD, strFDC, strAcctID_A, str)
            Me.Cursor = Cursors.Default

            tMCls = SelectRecord("select * from GLMclData order by uid").Tables(0)
            If Not tMCls Is Nothing Then
                MclCounts = tMCls.Rows.Count
                If MclCounts = 0 Then Exit Sub
                ' Two extra rows for the fixed headers. Setting the row count makes the grid
                ' request rows through FillRow.
                MCLdg.Face.Rows = MclCounts + 2
                MCLdg.Font = getLedgerFont("MCLdg")
            End If
        Catch ex As System.Exception
            Call UnPrint.WriteErrorLogs(ex.ToString())
            Call UnPrint.MsgShow(ex, "24023", "获取数据失败。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads the existing GLMclData without rebuilding it. The row count drops to 2 first so the
    ''' grid refills every row.
    ''' </summary>
    Private Sub RefreshMCLdg()
        MclCounts = 0
        MCLdg.Face.Rows = 2
        tMCls = SelectRecord("select * from GLMclData order by uid").Tables(0)
        If Not tMCls Is Nothing Then
            MclCounts = tMCls.Rows.Count
            If MclCounts = 0 Then Exit Sub
            MCLdg.Face.Rows = MclCounts + 2
        End If
    End Sub

    ''' <summary>
    ''' Writes every ledger row into GLMclData with uid x counting up from 1. Row 1 holds the
    ''' opening balances. Then, for each period in dtVchDate that has crosstab rows, it writes one
    ''' row per crosstab row, a period total, a year-to-date row and an optional closing row. dblBal
    ''' carries the running balance: opening, plus debits, minus credits.
    ''' </summary>
    Private Sub SaveToGlMclData(ByRef StrSelect As String, ByRef strYTD As String, ByRef FDC As String, ByRef strAcctID As String, ByRef strDetailID As String)
        Dim dblBal As Double
        Dim dtEndDate As Date
        Dim linSum As DataTable, mFDatas As DataTable
        Dim x As Integer = 1
        Dim strS As String = ""
        ' Marks a build in progress. The Finally block restores it on every exit path.
        IsLoadMCldg = False
        Dim CurID As String
        Dim period As Integer
        Dim dtdates As Date
        Dim Fyear As Integer
        Dim strName As String
        Dim detailSum As DataTable
        Dim detailName As String
        Dim ycredit As Double, ydebit As Double
        Dim detailNumber As String
        Dim dtdate As Date
        Dim exp As String
        Dim groupname As String
        Dim groupnumber As Integer
        Dim vchPeriod As Integer, vchYear As Integer
        Dim foursum As String
        Dim BegSum As Double
        Dim i As Integer, kk As Integer, ii As Integer
        Dim ousdr() As DataRow
        Dim gbe As Integer, geg As Integer, g As Integer
        Dim colsLens As Integer
        Dim strF As String
        Dim tSum As DataTable, tForSum As DataTable, tForSumAmt As DataTable
        Dim strSum As String, strSumC As String, strEndSum As String
        Dim SumStr As String
        Dim strexp1 As String, temps2 As String
        Dim tSums As Integer
        Dim mAmts As Double, mYtdAmt As Double

        Try
            If StrSelect = "" Then Exit Sub
            mFDatas = SelectRecord(StrSelect).Tables(0)
            If mFDatas Is Nothing Then Exit Sub
            ' No voucher rows: nothing is inserted, so the reload finds MclCounts 0.
            If mFDatas.Rows.Count = 0 Then
                IsLoadMCldg = True
                Exit Sub
            End If
            period = VIsDBNulls(mFDatas.Rows(0).Item("Period"), 1)
            Fyear = VIsDBNulls(mFDatas.Rows(0).Item("Fyear"), 1)
            CurID = VIsDBNulls(mFDatas.Rows(0).Item("CurrencyID"), 0)

            dtdates = Fyear & "-" & period & "-" & "01"
            strName = String.Empty
            detailName = String.Empty
            foursum = String.Empty
            ' Detail-based columns pivot opening balances by account plus detail; otherwise they
            ' pivot by account over all of the ledger's columns.
            If InStr(strAcctID, ",") > 0 Then
                foursum = "TRANSFORM sum(Balance.BeginBalance) AS BegBal " & " SELECT Balance.Fyear,Balance.Period,Balance.CurrencyID FROM Balance LEFT JOIN V_Vchdate ON V_Vchdate.fyear=Balance.fYear AND V_Vchdate.period=balance.period " & StrWhere(0)
                foursum = foursum & " AND Balance.AccountID='" & SqlLiteral(mFAcctID) & "' and Balance.DetailNumber In (" & strDetailID & ") GROUP BY Balance.Fyear,Balance.Period,Balance.CurrencyID PIVOT Balance.AccountID+','+Balance.DetailNumber"
            Else
                foursum = "TRANSFORM sum(Balance.BeginBalance) AS BegBal " & " SELECT Balance.Fyear,Balance.Period,Balance.CurrencyID FROM Balance LEFT JOIN V_Vchdate ON V_Vchdate.fyear=Balance.fYear AND V_Vchdate.period=balance.period " & StrWhere(1)
                foursum = foursum & " AND Balance.AccountID in( select accountid from MultiColumn  where  ledgerID=" & mLedgerID & strAcctNot & ") group by Balance.Fyear,Balance.Period,Balance.CurrencyID PIVOT Balance.AccountID"
            End If
            mColShift = 0
            ' One-row crosstab with a column per MultiColumn account after LedgerID. Columns
            ' 1..ColsCount give the expected account order that every other crosstab is matched
            ' against.
            linSum = SelectRecord("TRANSFORM sum(ColumnID) AS Columns  Select  LedgerID FROM MultiColumn " & _
                                  "WHERE LedgerID=" & mLedgerID & strAcctNot & _
                                  "   GROUP BY LedgerID PIVOT AccountID;").Tables(0)
            If linSum Is Nothing Then Exit Sub
            If linSum.Rows.Count = 0 Then Exit Sub
            detailSum = SelectRecord(foursum).Tables(0)
            If detailSum Is Nothing Then Exit Sub
            ' Opening balances start at column 3, after Fyear, Period and CurrencyID. When an
            ' expected account is missing, mColShift grows and the next account is compared with
            ' the same column. With expected A, B, C and result columns A, C: A matches 3, B
            ' misses (0 written, shift 1), C matches 2+3-1 = 4.
            If detailSum.Rows.Count > 0 Then
                For i = 1 To ColsCount
                    strName = linSum.Columns(i).ColumnName
                    If 2 + i - mColShift <= detailSum.Columns.Count - 1 Then
                        detailName = detailSum.Columns(2 + i - mColShift).ColumnName
                    End If
                    If strName = detailName Then
                        If 2 + i - mColShift <= detailSum.Columns.Count - 1 Then
                            BegSum = VIsDBNulls(detailSum.Rows(0).Item(2 + i - mColShift), 1)
                            dblBal += VIsDBNulls(detailSum.Rows(0).Item(2 + i - mColShift), 1)
                            ' The credit side's opening amounts are shown negated, while dblBal
                            ' adds the raw value.
                            If CDbl(FDC) = 1 Then
                                BegSum = -BegSum
                            End If
                            strS = strS & "," & BegSum
                        Else
                            strS = strS & "," & 0
                        End If
                    Else
                        mColShift = mColShift + 1
                        strS = strS & "," & 0
                    End If
                Next i
                ' Pads to nMaxCols so the insert supplies every FCol.
                For kk = 1 To nMaxCols - ColsCount
                    strS = strS & "," & 0
                Next kk
            Else
                For kk = 1 To nMaxCols
                    strS = strS & "," & 0
                Next kk
            End If
            strF = "insert into GLMclData Values(" & x & "," & _
                        period & ",'" & _
                        dtdates & "','',0,'','   期 初 余 额',0,0,0,'" & _
                        SqlLiteral(CurID) & "',0,0 " & _
                        strS & _
                        ")"
            If Not ExecuteAccess(strF, True) Then
                Exit Sub
            End If
            ' The opening row's balance is set after the insert, to the sum of every matched
            ' opening amount.
            ExecuteAccess("update GLMclData set FEndBal=" & dblBal & " where uid=1", True)
            '保存中间数据.end
            If dtVchDate Is Nothing Then Exit Sub
            If dtVchDate.Rows.Count = 0 Then Exit Sub

            detailNumber = String.Empty
            ' Periods with no crosstab rows produce no rows at all, summary rows included.
            For gbe = 0 To dtVchDate.Rows.Count - 1
                vchYear = dtVchDate.Rows(gbe).Item("FYear")
                vchPeriod = dtVchDate.Rows(gbe).Item("Period")
                ousdr = mFDatas.Select("FYear='" & vchYear & "' and Period='" & vchPeriod & "'")
                If ousdr IsNot Nothing Then
                    If ousdr.Length > 0 Then
                        For geg = 0 To ousdr.Length - 1
                            strF = String.Empty
                            x = x + 1
                            mColShift = 0
                            For g = 1 To ColsCount
                                strName = linSum.Columns(g).ColumnName
                                ' Index of the last fixed column of the crosstab query, so
                                ' colsLens + g is the g-th pivoted account.
                                If MCFilterTemp.chkForwardNext.Checked Then
                                    colsLens = 12
                                Else
                                    colsLens = 7
                                End If
                                If colsLens + g - mColShift <= mFDatas.Columns.Count - 1 Then
                                    detailName = mFDatas.Columns(colsLens + g - mColShift).ColumnName
                                End If
                                If strName = detailName Then
                                    If colsLens + g - mColShift <= mFDatas.Columns.Count - 1 Then
                                        strF = strF & "," & VIsDBNulls(ousdr(geg).Item(colsLens + g - mColShift), 1)
                                    Else
                                        strF = strF & "," & 0
                                    End If
                                Else
                                    mColShift = mColShift + 1
                                    strF = strF & "," & 0
                                End If
                            Next g
                            For ii = 1 To nMaxCols - ColsCount
                                strF = strF & "," & 0
                            Next ii
                            period = ousdr(geg).Item("Period")
                            Fyear = ousdr(geg).Item("FYear")
                            If MCFilterTemp.chkForwardNext.Checked Then
                                exp = VIsDBNulls(ousdr(geg).Item("Explanation"), 0)
                                detailNumber = VIsDBNulls(ousdr(geg).Item("DetailNumber"), 0)
                                If exp = "" Then
                                    exp = getExplanation(ousdr(geg).Item("VoucherID"), mFAcctID)
                                End If

                                ydebit = VIsDBNulls(ousdr(geg).Item("DebitTotal"), 1)
                                ycredit = VIsDBNulls(ousdr(geg).Item("CreditTotal"), 1)
                                ' Running balance: debit adds and credit subtracts, whatever side
                                ' the columns are on.
                                dblBal += ydebit - ycredit
                                If Not ExecuteAccess("insert into GLMclData Values(" & x & "," & _
                                period & ",'" & _
                                ousdr(geg).Item("dtdate") & "','" & _
                                SqlLiteral(VIsDBNulls(ousdr(geg).Item("groupname"), 0)) & "'," & _
                                ousdr(geg).Item("groupnumber") & ", " & _
                                "'" & SqlLiteral(detailNumber) & "','" & _
                                CheckSQL(exp) & "'," & _
                                ydebit & "," & _
                                ycredit & "," & _
                                ousdr(geg).Item("EntryID") & ",'" & _
                                SqlLiteral(VIsDBNulls(ousdr(geg).Item("CurrencyID"), 0)) & "'," & _
                                ousdr(geg).Item("ExchangeRate") & "," & _
                                dblBal & " " & _
                                strF & _
                                ")", True) Then
                                    ' A failed insert ends this period's row loop, but its summary
                                    ' rows are still written.
                                    Exit For
                                End If
                            Else
                                exp = getExplanation(ousdr(geg).Item("VoucherID"), mFAcctID)
                                detailNumber = ""
                                dtdate = ousdr(geg).Item("dtdate")
                                groupname = VIsDBNulls(ousdr(geg).Item("groupname"), 0)
                                groupnumber = ousdr(geg).Item("groupnumber")
                                ' Voucher-level rows carry no amounts, so the debit and credit of
                                ' that voucher are queried here. A False result ends this period's
                                ' row loop.
                                If Not getSumDebitCredit(groupname, groupnumber, dtdate) Then
                                    Exit For
                                End If
                                dblBal += mSDebit - mSCredit
                                If Not ExecuteAccess("insert into GLMclData Values(" & x & "," & _
                                 period & ",'" & _
                                 dtdate & "','" & _
                                 SqlLiteral(groupname) & "'," & _
                                 groupnumber & ", " & _
                                 "'" & SqlLiteral(detailNumber) & "','" & _
                                 CheckSQL(exp) & "'," & _
                                 mSDebit & "," & _
                                 mSCredit & ",0,'" & _
                                 SqlLiteral(VIsDBNulls(ousdr(geg).Item("CurrencyID"), 0)) & "'," & _
                                 ousdr(geg).Item("ExchangeRate") & "," & _
                                 dblBal & " " & _
                                 strF & _
                                 ")", True) Then
                                    Exit For
                                End If
                            End If
                            ' Last day of the row's period, used as the date of the summary rows.
                            dtEndDate = Fyear & "-" & period & "-" & DateTime.DaysInMonth(Fyear, period)
                        Next geg
                        x = x + 1
                        mColShift = 0
                        strSum = ""
                        strSumC = ""
                        strEndSum = ""
                        ' This period's rows apart from the opening row. Their FCol sums form the
                        ' period total. With chkSum every value counts; otherwise only values at
                        ' or above zero.
                        tSum = SelectRecord("select * from GLMclData where UID>1 and Period=" & vchPeriod & " and Year(dtdate)=" & vchYear).Tables(0)
                        If tSum Is Nothing Then
                            Exit For
                        End If
                        If tSum.Rows.Count = 0 Then
                            Exit For
                        End If
                        ' Every non-summary row so far, opening row included. Summed per column,
                        ' these give the closing-balance figures.
                        tForSum = SelectRecord("select * from GLMclData where Explanation<>'   本 期 合 计' And Explanation<>'   本 年 累 计' And Explanation<>'   期 末 余 额'").Tables(0)
                        If tForSum Is Nothing Then
                            Exit For
                        End If
                        For ii = 1 To ColsCount
                            SumStr = "FCol" & ii
                            If MCFilterTemp.chkSum.Checked Then
                                strSum = strSum & "," & VIsDBNulls(tSum.Compute("sum(" & SumStr & ")", ""), 1)
                            Else
                                strSum = strSum & "," & VIsDBNulls(tSum.Compute("sum(" & SumStr & ")", SumStr & ">=0"), 1)
                            End If
                            strEndSum = strEndSum & "," & VIsDBNulls(tForSum.Compute("SUM(" & SumStr & ")", ""), 1)
                        Next
                        strexp1 = String.Empty
                        temps2 = String.Empty

                        ' strexp1 reads year-to-date for the filter range. For account columns,
                        ' temps2 reads the same one period back via StrWhere(1, 1).
                        If InStr(strAcctID, ",") > 0 Then
                            strexp1 = strYTD & "  SELECT Balance.Fyear,Balance.Period,Balance.CurrencyID FROM Balance LEFT JOIN V_Vchdate ON V_Vchdate.fyear=Balance.fYear AND V_Vchdate.period=balance.period " & StrWhere(0) & _
                       " AND Balance.AccountID='" & SqlLiteral(mFAcctID) & "' and Balance.DetailNumber In (" & strDetailID & ") GROUP BY Balance.Fyear,Balance.Period,Balance.CurrencyID  PIVOT Balance.AccountID+','+Balance.DetailNumber"
                            temps2 = strexp1
                        Else
                            strexp1 = strYTD & "  SELECT Balance.Fyear,Balance.Period,Balance.CurrencyID FROM Balance LEFT JOIN V_Vchdate ON V_Vchdate.fyear=Balance.fYear AND V_Vchdate.period=balance.period " & StrWhere(1) & _
                            "  AND Balance.AccountID in( select accountid from MultiColumn  where DC='" & FDC & "' and  ledgerID=" & mLedgerID & strAcctNot & ")  GROUP BY Balance.Fyear,Balance.Period,Balance.CurrencyID  PIVOT Balance.AccountID"

                            temps2 = strYTD & "  SELECT Balance.Fyear,Balance.Period,Balance.CurrencyID FROM Balance LEFT JOIN V_Vchdate ON V_Vchdate.fyear=Balance.fYear AND V_Vchdate.period=balance.period " & StrWhere(1, 1) & _
                            "  AND Balance.AccountID in( select accountid from MultiColumn  where DC='" & FDC & "' and  ledgerID=" & mLedgerID & strAcctNot & ")  GROUP BY Balance.Fyear,Balance.Period,Balance.CurrencyID  PIVOT Balance.AccountID"
                        End If
                        ' With chkSum or net year-to-date, the previous period's figure is read
                        ' (period 1 reads itself after the clamp). If there is none, the current
                        ' period's figure is used instead.
                        If MCFilterTemp.chkSum.Checked Or MCFilterTemp.RbtSetYtd1.Checked Then
                            tForSumAmt = SelectRecord(temps2).Tables(0)
                            tSums = vchPeriod - 1
                            If tSums = 0 Then tSums = 1
                            ousdr = tForSumAmt.Select("FYear='" & vchYear & "' and Period='" & tSums & "'")
                            If tForSumAmt Is Nothing Then Exit Sub
                            If ousdr Is Nothing Then Exit Sub
                            If ousdr.Length = 0 Then
                                ousdr = tForSumAmt.Select("FYear='" & vchYear & "' and Period='" & vchPeriod & "'")
                            End If
                        Else
                            tForSumAmt = SelectRecord(strexp1).Tables(0)
                            ousdr = tForSumAmt.Select("FYear='" & vchYear & "' and Period='" & vchPeriod & "'")
                            If tForSumAmt Is Nothing Then Exit Sub
                            If ousdr Is Nothing Then Exit Sub
                        End If
                        If ousdr.Length > 0 Then
                            For kk = 1 To ColsCount
                                SumStr = "FCol" & kk
                                If MCFilterTemp.chkSum.Checked Then
                                    mAmts = VIsDBNulls(tSum.Compute("sum(" & SumStr & ")", ""), 1)
                                Else
                                    mAmts = VIsDBNulls(tSum.Compute("sum(" & SumStr & ")", SumStr & ">=0"), 1)
                                End If
                                strName = linSum.Columns(kk).ColumnName
                                If 2 + kk - mColShift <= tForSumAmt.Columns.Count - 1 Then
                                    detailName = tForSumAmt.Columns(2 + kk - mColShift).ColumnName
                                End If
                                If strName = detailName Then
                                    If 2 + kk - mColShift <= tForSumAmt.Columns.Count - 1 Then
                                        mYtdAmt = VIsDBNulls(ousdr(0).Item(2 + kk - mColShift), 1)
                                        If MCFilterTemp.chkSum.Checked Or MCFilterTemp.RbtSetYtd1.Checked Then
                                            ' Year-to-date is the period sum plus the earlier
                                            ' figure: 300 and 900 give 1200. When the two are
                                            ' equal the period sum is dropped, so 500 and 500 give
                                            ' 500.
                                            If mAmts = mYtdAmt Then
                                                mAmts = 0
                                            End If
                                            strSumC = strSumC & "," & (mAmts + mYtdAmt)
                                        Else
                                            strSumC = strSumC & "," & mYtdAmt
                                        End If
                                    Else
                                        strSumC = strSumC & "," & 0
                                    End If
                                Else
                                    ' When an account is missing from the year-to-date crosstab,
                                    ' its period sum is written instead.
                                    mColShift = mColShift + 1
                                    strSumC = strSumC & "," & mAmts
                                End If
                            Next kk
                            For kk = 1 To nMaxCols - ColsCount
                                strSum = strSum & "," & 0
                                strSumC = strSumC & "," & 0
                                strEndSum = strEndSum & "," & 0
                            Next kk
                        Else
                            For kk = 1 To nMaxCols - ColsCount
                                strSum = strSum & "," & 0
                                strEndSum = strEndSum & "," & 0
                            Next kk
                            For kk = 1 To nMaxCols
                                strSumC = strSumC & "," & 0
                            Next kk
                        End If
                        ' Period-total row, stored with the running balance as its FEndBal.
                        If Not ExecuteAccess("insert into GLMclData Values(" & x & "," & _
                            period & ",'" & _
                            dtEndDate & "','',0,'" & _
                            SqlLiteral(detailNumber) & "','   本 期 合 计',0,0,0,'" & _
                            SqlLiteral(CurID) & "',0," & _
                            dblBal & " " & _
                            strSum & _
                            ")", True) Then
                            Exit Sub
                        End If
                        x = x + 1
                        If Not ExecuteAccess("insert into GLMclData Values(" & x & "," & _
                            period & ",'" & _
                            dtEndDate & "','',0,'" & _
                            SqlLiteral(detailNumber) & "','   本 年 累 计',0,0,0,'" & _
                            SqlLiteral(CurID) & "',0," & _
                            dblBal & " " & _
                            strSumC & _
                            ")", True) Then
                            Exit Sub
                        End If
                        ' The closing row is optional. When the balance formats to zero its amount
                        ' cells are all zero.
                        If MCFilterTemp.schkShowEndBal Then
                            If gFormat(dblBal) = 0 Then
                                strEndSum = ""
                                For kk = 1 To nMaxCols
                                    strEndSum = strEndSum & "," & 0
                                Next kk
                            End If
                            x = x + 1
                            If Not ExecuteAccess("insert into GLMclData Values(" & x & "," & _
                                period & ",'" & _
                                dtEndDate & "','',0,'" & _
                                SqlLiteral(detailNumber) & "','   期 末 余 额',0,0,0,'" & _
                                SqlLiteral(CurID) & "',0," & _
                                dblBal & " " & _
                                strEndSum & _
                                ")", True) Then
                                Exit Sub
                            End If
                        End If
                    End If
                    ousdr = Nothing
                End If
            Next gbe
            IsLoadMCldg = True
        Catch ex As System.Exception
            Call UnPrint.WriteErrorLogs(ex.ToString())
            IsLoadMCldg = True
            Call UnPrint.MsgShow(ex, "24008", "生成多栏账失败。", "")
        Finally
            IsLoadMCldg = True
        End Try
    End Sub

    ''' <summary>
    ''' Restores the main menu, drops the menu subscription and empties the scratch table.
    ''' </summary>
    Private Sub frmMCLdg_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Call gMainform.ChangeMenuState(MenuState.MainFormActive)
        RemoveHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
        Call ExecuteAccess("delete from GLMclData", True)
    End Sub

    Private Sub frmMCLdg_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Call gMainform.ChangeMenuState(MenuState.MCLdg)
    End Sub
    ''' <summary>
    ''' Sums the debit and credit of the main account's entries for one voucher (group, number,
    ''' date) within the filter range and stores them in mSDebit and mSCredit. An empty group,
    ''' number 0, no matching row or an exception returns False.
    ''' </summary>
    Private Function getSumDebitCredit(ByRef mGroupName As String, ByRef mGroupNum As Integer, ByRef tDate As Date) As Boolean
        Dim strSql As String
        Try
            If mGroupName = String.Empty Or mGroupNum = 0 Then Exit Function
            strSql = "  SELECT dtdate,groupname,groupnumber,sum(DebitTotal)as SumDebit,sum(CreditTotal)as SumCredit  FROM V_Voucher " & StrWhere(0, 0, 1)
            strSql = strSql & " AND left(AccountID,len('" & SqlLiteral(mFAcctID) & "'))='" & SqlLiteral(mFAcctID) & "'" & _
                                "   and groupname='" & SqlLiteral(mGroupName) & "' and groupnumber=" & mGroupNum
            strSql = strSql & "  and format(dtdate,'YYYY-MM-dd')='" & Format(tDate, "yyyy-MM-dd") & "' group by dtdate,groupname,groupnumber"
            Dim ds As DataTable = SelectRecord(strSql).Tables(0)
            If Not ds Is Nothing Then
                If ds.Rows.Count = 0 Then Return False
                mSDebit = VIsDBNulls(ds.Rows(0).Item("SumDebit"), 1)
                mSCredit = VIsDBNulls(ds.Rows(0).Item("SumCredit"), 1)
                ds = Nothing
            End If
            Return True
        Catch ex As Exception
            Call UnPrint.WriteErrorLogs(ex.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Doubles single quotes so the value can be placed inside a quoted SQL literal.
    ''' </summary>
    Private Shared Function SqlLiteral(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function
End Class
