' Builds and reads the bank journal's ledger records and handles the ledger's display and edit
' events. One path copies each account listed in dtCAcct into the temporary table
' cn_AllBankAccTemp and counts its entries. Another reads one row, either from that table
' (dtAllCs) or from the single-account table dtCash, into the shared g_DataV structure and the
' form's balance fields. gedtAllCsAcctRecord must run before GetAllDataRecordValue, because it
' fills dtAllCs and AllCCount. Both record readers overwrite the same shared fields, so whatever
' reads them sees the row loaded last.
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports AxLEDGER50Lib

Partial Public Class frmBankJnl
    Inherits UnPrint.frmCommon


    ''' <summary>
    ''' Returns one count per account in dtCAcct, each taken from getPrevNextEntrys, after
    ''' rebuilding cn_AllBankAccTemp one account at a time. It returns Nothing only when an
    ''' exception is caught and logged. Each early exit returns an array of zeros instead.
    ''' </summary>
    Private Function gedtAllCsAcctRecord() As Long()
        Dim mEntryNums As Long() = Nothing ''Entry的数目
        Dim CyID As String = String.Empty
        Dim AcctID As String = String.Empty
        Dim Cpos As Integer
        Try
            ' Before any account is processed, the result is a one-element array holding 0, so the
            ' two guards below return that array rather than Nothing.
            ReDim mEntryNums(0)
            mEntryNums(0) = 0
            Cpos = 0
            AllCCount = 0

            If dtCAcct Is Nothing Then Return mEntryNums
            If CAcctCount = 0 Then Return mEntryNums
            ReDim mEntryNums(CAcctCount - 1)
            ' The temporary table is emptied first so that the rows saved below are the only ones.
            ' If the delete fails, the array already sized to CAcctCount is returned with every
            ' slot still 0.
            If ExecuteAccess("delete from cn_AllBankAccTemp", True) = False Then Return mEntryNums
            Dim mFUID As Integer = 0
            Dim ldt As DataTable
            For i As Integer = 0 To CAcctCount - 1
                ' The current highest UID is re-read on each pass because the previous
                ' SaveCn_AllAcct call has added rows.
                ldt = ModDTSCall.SelectRecord("select max(UID) as FUID from cn_AllBankAccTemp").Tables(0)
                ' Leaving the loop here skips the remaining accounts, whose slots stay 0. The
                ' table is still reloaded and returned below.
                If ldt Is Nothing Then Exit For
                mFUID = VIsDBNulls(ldt.Rows(0)("FUID"), 1)
                ' Cpos accumulates, growing by the current max UID plus one on each pass. For
                ' example, Cpos 1 with a max UID of 10 becomes 12.
                Cpos = Cpos + mFUID + 1

                g_DataV.mAcctID = Trim(VIsDBNulls(dtCAcct.Rows(i)("AccountID"), 0))
                CyID = Trim(VIsDBNulls(dtCAcct.Rows(i)("CurrencyID"), 0))
                ' Writes this account's journal rows into the temporary table, using Cpos as the
                ' position value.
                SaveCn_AllAcct(g_DataV.mAcctID, CyID, Cpos)

                Dim Foundrws As DataRow()
                ' dtAllCs is reloaded here so it holds the rows just saved for this account.
                dtAllCs = SelectRecord("select * from cn_AllBankAccTemp order by UID").Tables(0)
                ' Picks out only the rows for this account and currency pair. Their count becomes
                ' AllSubEntryCount and is combined with mPerEntrys to give this account's slot.
                Foundrws = dtAllCs.Select("AccountID='" & g_DataV.mAcctID & "' And CurrencyID='" & CyID & "'")
                ''/找出有多少笔记录
                If Foundrws Is Nothing Then Return mEntryNums
                AllSubEntryCount = Foundrws.Length
                mEntryNums(i) = getPrevNextEntrys(AllSubEntryCount, mPerEntrys)
                SetMsgString("正在生成，请稍候...")
            Next i

            ' The final reload leaves dtAllCs holding every account's rows, so AllCCount is the
            ' total row count across all accounts, not the number of accounts.
            dtAllCs = SelectRecord("select * from cn_AllBankAccTemp order by UID").Tables(0)
            AllCCount = dtAllCs.Rows.Count
            SetMsgString("")
            Return mEntryNums
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Loads one row of the multi-account table into g_DataV and the balance fields. RecordNo picks
    ''' the account in dtCAcct, and EntryNo picks the row among that account's matching rows in
    ''' dtAllCs. Returns True once the row has been read; every guard failure or caught exception
    ''' gives False.
    ''' </summary>
    Private Function GetAllDataRecordValue(ByRef EntryNo As Integer, ByRef RecordNo As Integer) As Boolean
        Try

            ''/先检查dtcash是否存在。
            If EntryNo < 0 Then Return False
            If dtAllCs Is Nothing Then Return False
            If dtCAcct Is Nothing Then Return False
            ' Both indexes are checked only against the total number of temporary rows. The
            ' tighter limits come from dtCAcct's row count and the number of matching rows found
            ' below.
            If EntryNo >= AllCCount Or RecordNo >= AllCCount Then Return False
            '/=====先检查记录
            If AllCCount = 0 Then Return False
            If RecordNo < 0 Then Return False

            Dim AcctID As String = String.Empty

            ' This untrimmed value is used only to build the filter. It is replaced below by the
            ' trimmed AccountID of the row that is found.
            g_DataV.mAcctID = VIsDBNulls(dtCAcct.Rows(RecordNo)("AccountID"), 0)
            Dim CyID As String = Trim(VIsDBNulls(dtCAcct.Rows(RecordNo)("CurrencyID"), 0))

            Dim Foundrws As DataRow()
            Foundrws = dtAllCs.Select("AccountID='" & g_DataV.mAcctID & "' and CurrencyID='" & CyID & "'")
            ''/找出有多少笔记录
            If Foundrws Is Nothing Then Return False
            AllSubEntryCount = Foundrws.Length
            If AllSubEntryCount = 0 Then Return False
            Dim nDatarow As DataRow
            ' An EntryNo past this account's own row count raises here. The catch logs it, and the
            ' function ends without a Return, so it yields False.
            nDatarow = Foundrws(EntryNo)

            g_DataV.mPeriod = VIsDBNulls(nDatarow.Item("Period"), 1)
            g_DataV.mAcctID = Trim(VIsDBNulls(nDatarow.Item("AccountID"), 0))
            g_DataV.mAcctID2 = Trim(VIsDBNulls(nDatarow.Item("AccountID2"), 0))
            g_DataV.mCyID = VIsDBNulls(nDatarow.Item("CurrencyID"), 0)
            g_DataV.mAcctName = GetCn_AcctName(g_DataV.mAcctID)
            g_DataV.mFullName = GetAccountFullName(g_DataV.mAcctID)
            If g_DataV.mFullName = "" Then g_DataV.mFullName = g_DataV.mAcctName
            g_DataV.mdtDate = VIsDBNulls(nDatarow.Item("dtdate"), 0)

            g_DataV.mGroupName = VIsDBNulls(nDatarow.Item("groupname"), 0)
            g_DataV.mGroupNum = VIsDBNulls(nDatarow.Item("groupnumber"), 0)
            g_DataV.mAmountFor = Nes(VIsDBNulls(nDatarow.Item("AmountFor"), 1))
            g_DataV.mDebit = VIsDBNulls(nDatarow.Item("DebitTotal"), 1)
            g_DataV.mCredit = VIsDBNulls(nDatarow.Item("CreditTotal"), 1)
            g_DataV.mExchangeRate = VIsDBNulls(nDatarow.Item("ExchangeRate"), 1)
            g_DataV.mExp = VIsDBNulls(nDatarow.Item("Explanation"), 0)
            g_DataV.mSettleType = VIsDBNulls(nDatarow.Item("SettleType"), 0)
            g_DataV.mSettleNo = VIsDBNulls(nDatarow.Item("SettleNo"), 0)
            g_DataV.mYear = g_DataV.mdtDate.Year
            AcctName2 = VIsDBNulls(nDatarow.Item("FAcctidside"), 0)
            gYHmc = VIsDBNulls(nDatarow.Item("Fyhmc"), 0)
            gYHzh = VIsDBNulls(nDatarow.Item("fyhzh"), 0)
            gBegDeBal = VIsDBNulls(nDatarow.Item("FBegDebit"), 1)
            gBegCrBal = VIsDBNulls(nDatarow.Item("FBegCredit"), 1)
            gBegDeBalFor = VIsDBNulls(nDatarow.Item("FBegDebitfor"), 1)
            gBegCrBalFor = VIsDBNulls(nDatarow.Item("FBegCreditfor"), 1)

            ' Summary rows are recognised only by an exact match on the explanation text,
            ' including the three leading spaces and the inner spacing. The three texts mark the
            ' opening balance, the period total and the year-to-date total. For the opening
            ' balance row, the credit column is stored as cn_BegBalFor.
            Dim mStr As String = g_DataV.mExp
            If mStr = "   期 初 余 额" Then
                cn_BegBal = g_DataV.mDebit
                cn_BegBalFor = g_DataV.mCredit
            ElseIf mStr = "   本 期 合 计" Then
                cn_DeBal = g_DataV.mDebit
                cn_CrBal = g_DataV.mCredit
                cn_DeBalFor = VIsDBNulls(nDatarow.Item("Debitfor"), 1)
                cn_CrBalFor = VIsDBNulls(nDatarow.Item("Creditfor"), 1)
            ElseIf mStr = "   本 年 累 计" Then
                cn_YtdDeBal = g_DataV.mDebit
                cn_YtdCrBal = g_DataV.mCredit
                cn_YtdDeBalFor = VIsDBNulls(nDatarow.Item("Debitfor"), 1)
                cn_YtdCrBalFor = VIsDBNulls(nDatarow.Item("Creditfor"), 1)
            End If
            ' Every row read, summary or not, refreshes these two fields. They therefore reflect
            ' the last row loaded: FEndBal_B comes from FEndBal, and FEndBal comes from
            ' FEndBalFor.
            FEndBal_B = VIsDBNulls(nDatarow.Item("FEndBal"), 1)
            FEndBal = VIsDBNulls(nDatarow.Item("FEndBalFor"), 1)
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Sets up the tree and toolbar flags and the print note's type, name ("bank deposit journal")
    ''' and tree-button tip ("account tree"). It then subscribes to the main form's menu clicks. A
    ''' failure is logged and reported with code 34003 ("failed to read data").
    ''' </summary>
    Private Sub frmBankJnl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            CheckedShowTree = True
            CheckedToolBar = False
            Me.TreeView.Sorted = False
            Me.BJnlNPrint.NoteType = eNoteType.CashJournal
            Me.BJnlNPrint.NoteName = "银行存款日记账"
            Me.BJnlNPrint.TreeBtnTip = "科目树"
            ' The handler is added on every Load and is not removed in this code.
            AddHandler gMainform.MenuItems.Click, AddressOf Me.MenuItem_Click
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "34003", "读取数据失败。", "")
            Exit Sub
        End Try

    End Sub


    ''' <summary>
    ''' Opens frmEditJnl pre-filled from the selected ledger row, and refreshes the ledger if the
    ''' dialog returns OK. Column 1 holds the date, column 2 the voucher text, columns 3 to 6 the
    ''' explanation, counter account, settle type and settle number, and the amount columns depend
    ''' on the currency mode.
    ''' </summary>
    Private Sub BJnlLdg_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BJnlLdg.DblClick
        Dim nFrmEdit As frmEditJnl = Nothing

        Try
            Dim Vchrinfo As String  ''凭证类型-凭证号
            Dim VchDate As Date

            If CCounts = 0 Then Exit Sub

            ''//1、首先生成信息
            Vchrinfo = CType(BJnlLdg.Cell(BJnlLdg.Sel.Row, 2), LEDGER50Lib.ILdgIFace_Cell).Text ''//凭证类型和号码
            If Trim(Vchrinfo) = "" Then Exit Sub
            ' The cell text is converted implicitly to Date, so a blank or non-date cell raises
            ' and ends the handler through the catch.
            VchDate = Trim(CType(BJnlLdg.Cell(BJnlLdg.Sel.Row, 1), LEDGER50Lib.ILdgIFace_Cell).Text) ''//这里可能行号要从偏移行处开始计算

            ' For a cell such as "A-12" where A is a voucher group, the type is "A" and the number
            ' is "12". If A is not a group, the whole text is the type and the number is 0.
            Dim strArr As String() = Vchrinfo.Split(CChar("-"))

            nFrmEdit = New frmEditJnl(Me.Text)
            nFrmEdit.seblExp = False
            nFrmEdit.seblAcct2 = False
            nFrmEdit.seblDetail = False

            nFrmEdit.mAcctID = g_DataV.mAcctID
            ' The currency always comes from the first row of dtCash, whichever ledger row was
            ' clicked.
            nFrmEdit.mCyID = VIsDBNulls(dtCash.Rows(0)("CurrencyID"), 0)
            nFrmEdit.sAcct = g_DataV.mAcctID & " " & GetCn_AcctName(g_DataV.mAcctID)
            nFrmEdit.sDate = VchDate
            nFrmEdit.sYear = VchDate.Year
            nFrmEdit.sPeriod = VchDate.Month
            If strArr.Length > 0 Then
                If ChkISVchGroup(Trim(strArr(0))) = False Then ''//摘要，不是凭证记录。
                    nFrmEdit.sVchType = Vchrinfo
                    nFrmEdit.sVchNo = 0
                Else
                    nFrmEdit.sVchType = strArr(0).ToString
                    nFrmEdit.sVchNo = strArr(1).ToString
                End If
            End If

            nFrmEdit.sExp = CType(BJnlLdg.Cell(BJnlLdg.Sel.Row, 3), LEDGER50Lib.ILdgIFace_Cell).Text
            nFrmEdit.sAcct2 = CType(BJnlLdg.Cell(BJnlLdg.Sel.Row, 4), LEDGER50Lib.ILdgIFace_Cell).Text
            nFrmEdit.sCury = GetCyIDFromList("", nFrmEdit.mCyID)
            nFrmEdit.sSettleType = CType(BJnlLdg.Cell(BJnlLdg.Sel.Row, 5), LEDGER50Lib.ILdgIFace_Cell).Text
            nFrmEdit.sSettleNo = CType(BJnlLdg.Cell(BJnlLdg.Sel.Row, 6), LEDGER50Lib.ILdgIFace_Cell).Text
            ' In base-currency mode, columns 7 and 8 are debit and credit, the base amounts copy
            ' them, and sDehl/sCrhl are set to "1.0000". Otherwise, column 7 feeds sDehl/sCrhl,
            ' columns 8 and 10 are the debit and credit, and columns 9 and 11 are their base
            ' amounts.
            If iCyMode = glTypeBaseCy Then
                nFrmEdit.sDebit = CType(BJnlLdg.Cell(BJnlLdg.Sel.Row, 7), LEDGER50Lib.ILdgIFace_Cell).Text
                nFrmEdit.sDebitB = nFrmEdit.sDebit
                If Trim(nFrmEdit.sDebit) <> "" Then nFrmEdit.sDehl = "1.0000"

                nFrmEdit.sCredit = CType(BJnlLdg.Cell(BJnlLdg.Sel.Row, 8), LEDGER50Lib.ILdgIFace_Cell).Text
                nFrmEdit.sCreditB = nFrmEdit.sCredit
                If Trim(nFrmEdit.sCredit) <> "" Then nFrmEdit.sCrhl = "1.0000"
            Else

                nFrmEdit.sDebit = CType(BJnlLdg.Cell(BJnlLdg.Sel.Row, 8), LEDGER50Lib.ILdgIFace_Cell).Text
                nFrmEdit.sDebitB = CType(BJnlLdg.Cell(BJnlLdg.Sel.Row, 9), LEDGER50Lib.ILdgIFace_Cell).Text
                If Trim(nFrmEdit.sDebit) <> "" Then nFrmEdit.sDehl = CType(BJnlLdg.Cell(BJnlLdg.Sel.Row, 7), LEDGER50Lib.ILdgIFace_Cell).Text

                nFrmEdit.sCredit = CType(BJnlLdg.Cell(BJnlLdg.Sel.Row, 10), LEDGER50Lib.ILdgIFace_Cell).Text
                nFrmEdit.sCreditB = CType(BJnlLdg.Cell(BJnlLdg.Sel.Row, 11), LEDGER50Lib.ILdgIFace_Cell).Text
                If Trim(nFrmEdit.sCredit) <> "" Then nFrmEdit.sCrhl = CType(BJnlLdg.Cell(BJnlLdg.Sel.Row, 7), LEDGER50Lib.ILdgIFace_Cell).Text
            End If
            If Trim(nFrmEdit.sExp) = "" Then nFrmEdit.seblExp = True
            ' In a single-line If, both statements after Then depend on the condition, so
            ' seblDetail is set only when the counter account is blank.
            If Trim(nFrmEdit.sAcct2) = "" Then nFrmEdit.seblAcct2 = True : nFrmEdit.seblDetail = True
            ''//2、然后初始化
            nFrmEdit.labSettleType.Visible = True
            nFrmEdit.labSettleNo.Visible = True
            nFrmEdit.txtSettleType.Visible = True
            nFrmEdit.txtSettleNo.Visible = True
            If nFrmEdit.ShowDialog = Windows.Forms.DialogResult.OK Then

                ' The ledger is reloaded only after an OK result, using ActiveAcctRow so the same
                ' account stays shown.
                RefreshLedgerData(ActiveAcctRow)
            End If
            ' This runs on the normal path. After an exception, the catch below disposes the form.
            If Not nFrmEdit Is Nothing Then nFrmEdit.Dispose()

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            If Not nFrmEdit Is Nothing Then nFrmEdit.Dispose()
            Exit Sub
        End Try

    End Sub


    ''' <summary>
    ''' Formats each value the ledger control asks about with the VB Format function and the format
    ''' string the control supplies.
    ''' </summary>
    Private Sub BJnlLdg_FormatValue(ByVal sender As Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FormatValueEvent) Handles BJnlLdg.FormatValue
        e.strResult = Format(e.varValue, e.strFormat)
    End Sub

    ''' <summary>
    ''' Single-account counterpart of GetAllDataRecordValue. It reads row j of dtCash directly, with
    ''' j valid from 0 to CCounts - 1, into the same shared fields. It sets the same summary-row and
    ''' end-balance fields.
    ''' </summary>
    Private Function GetDataRecordValue(ByRef j As Integer) As Boolean

        Try

            ''/先检查dtcash是否存在。
            If j < 0 Then Return False
            If CCounts = 0 Then Return False
            If j >= (CCounts) Then Return False
            '/=====先检查记录
            If Not dtCash Is Nothing Then
                Dim nDatarow As DataRow
                nDatarow = dtCash.Rows(j)
                g_DataV.mPeriod = VIsDBNulls(nDatarow.Item("Period"), 1)
                g_DataV.mAcctID = Trim(VIsDBNulls(nDatarow.Item("AccountID"), 0))
                g_DataV.mAcctID2 = Trim(VIsDBNulls(nDatarow.Item("AccountID2"), 0))
                g_DataV.mCyID = VIsDBNulls(nDatarow.Item("CurrencyID"), 0)
                g_DataV.mAcctName = GetCn_AcctName(g_DataV.mAcctID)
                g_DataV.mFullName = GetAccountFullName(g_DataV.mAcctID)
                If g_DataV.mFullName = "" Then g_DataV.mFullName = g_DataV.mAcctName
                g_DataV.mdtDate = VIsDBNulls(nDatarow.Item("dtdate"), 0)

                g_DataV.mGroupName = VIsDBNulls(nDatarow.Item("groupname"), 0)
                g_DataV.mGroupNum = VIsDBNulls(nDatarow.Item("groupnumber"), 0)
                g_DataV.mAmountFor = Nes(VIsDBNulls(nDatarow.Item("AmountFor"), 1))
                g_DataV.mDebit = VIsDBNulls(nDatarow.Item("DebitTotal"), 1)
                g_DataV.mCredit = VIsDBNulls(nDatarow.Item("CreditTotal"), 1)
                g_DataV.mExchangeRate = VIsDBNulls(nDatarow.Item("ExchangeRate"), 1)
                g_DataV.mExp = VIsDBNulls(nDatarow.Item("Explanation"), 0)
                g_DataV.mSettleType = VIsDBNulls(nDatarow.Item("SettleType"), 0)
                g_DataV.mSettleNo = VIsDBNulls(nDatarow.Item("SettleNo"), 0)
                g_DataV.mYear = g_DataV.mdtDate.Year
                AcctName2 = VIsDBNulls(nDatarow.Item("FAcctidside"), 0)
                gYHmc = VIsDBNulls(nDatarow.Item("Fyhmc"), 0)
                gYHzh = VIsDBNulls(nDatarow.Item("fyhzh"), 0)
                gBegDeBal = VIsDBNulls(nDatarow.Item("FBegDebit"), 1)
                gBegCrBal = VIsDBNulls(nDatarow.Item("FBegCredit"), 1)
                gBegDeBalFor = VIsDBNulls(nDatarow.Item("FBegDebitfor"), 1)
                gBegCrBalFor = VIsDBNulls(nDatarow.Item("FBegCreditfor"), 1)

                Dim mStr As String = g_DataV.mExp
                If mStr = "   期 初 余 额" Then
                    cn_BegBal = g_DataV.mDebit
                    cn_BegBalFor = g_DataV.mCredit
                ElseIf mStr = "   本 期 合 计" Then
                    cn_DeBal = g_DataV.mDebit
                    cn_CrBal = g_DataV.mCredit
                    ' dtCash.Rows(j) is the same row as nDatarow, so these reads match the
                    ' multi-account reader's use of nDatarow.
                    cn_DeBalFor = VIsDBNulls(dtCash.Rows(j)("Debitfor"), 1)
                    cn_CrBalFor = VIsDBNulls(dtCash.Rows(j)("Creditfor"), 1)
                ElseIf mStr = "   本 年 累 计" Then
                    cn_YtdDeBal = g_DataV.mDebit
                    cn_YtdCrBal = g_DataV.mCredit
                    cn_YtdDeBalFor = VIsDBNulls(dtCash.Rows(j)("Debitfor"), 1)
                    cn_YtdCrBalFor = VIsDBNulls(dtCash.Rows(j)("Creditfor"), 1)
                End If
                FEndBal_B = VIsDBNulls(dtCash.Rows(j)("FEndBal"), 1)
                FEndBal = VIsDBNulls(dtCash.Rows(j)("FEndBalFor"), 1)
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Function
End Class
