' Supplies the cash journal form with its record data and its event handlers. gedtAllCsAcctRecord
' rebuilds the cn_AllCashAccTemp table one cash account at a time, keeps the result in dtAllCs and
' puts its row count in AllCCount. GetAllDataRecordValue then reads one entry of one account from
' dtAllCs, and GetDataRecordValue reads one row of dtCash. Both readers copy the row into g_DataV
' and the form's balance fields, so a caller reads those shared values after each call.
' Double-clicking a ledger row opens an edit dialog filled from the grid, and the ledger is
' refreshed when the dialog is accepted.
Partial Public Class frmCashJnl
    Inherits frmCommon

#Region "私有变量"
#End Region

    ''' <summary>
    ''' Returns one getPrevNextEntrys result per cash account in dtCAcct, in the same order as
    ''' dtCAcct's rows. When dtCAcct is missing or CAcctCount is 0 it returns the one-element array
    ''' {0}, and on an exception it returns Nothing, so callers must check for both.
    ''' </summary>
    Private Function gedtAllCsAcctRecord() As Long()
        Dim strCyid As String = String.Empty
        Dim strAcctid As String = String.Empty
        Dim RecordNum As Integer
        Dim AllRecordNum As Integer
        Dim dr() As DataRow
        Dim orData() As Long
        Dim j As Integer
        Dim dtTemp As DataTable

        Try
            ' A one-slot zero array is set up first so that the early returns below hand back a
            ' usable result.
            ReDim orData(0)
            orData(0) = 0
            AllRecordNum = 0
            ' AllCCount is reset first, so a run that returns early leaves it at 0 rather than at
            ' the previous total.
            AllCCount = 0

            If dtCAcct Is Nothing Then Return orData
            If CAcctCount = 0 Then Return orData

            ReDim orData(CAcctCount - 1)
            ' The temp table is emptied before the rebuild; if the delete fails, the zero-filled
            ' array sized to CAcctCount is returned and nothing is saved.
            If ExecuteAccess("delete from cn_AllCashAccTemp", True) = False Then Return orData
            RecordNum = 0
            For j = 0 To CAcctCount - 1
                dtTemp = SelectRecord("select max(UID) as FUID from cn_AllCashAccTemp").Tables(0)
                If dtTemp Is Nothing Then Exit For
                RecordNum = CInt(VIsDBNulls(dtTemp.Rows(0).Item("FUID"), 1))
                ' AllRecordNum grows on every pass by the current highest UID plus one and is
                ' passed to SaveCn_AllAcct; for example, starting at 0 with a highest UID of 5 it
                ' becomes 6, and a next highest UID of 12 makes it 19.
                AllRecordNum = AllRecordNum + RecordNum + 1
                g_DataV.mAcctID = Trim(CStr(VIsDBNulls(dtCAcct.Rows(j).Item("AccountID"), 0)))
                strCyid = Trim(CStr(VIsDBNulls(dtCAcct.Rows(j).Item("CurrencyID"), 0)))
                '插入数据库
                SaveCn_AllAcct(g_DataV.mAcctID, strCyid, AllRecordNum)
                ' dtAllCs is reloaded here so it holds the rows just saved for this account.
                dtAllCs = SelectRecord("select * from cn_AllCashAccTemp order by UID").Tables(0)
                ' Only this account and currency's rows are counted, and that count together with
                ' mPerEntrys gives this account's slot in orData.
                dr = dtAllCs.Select("AccountID='" & g_DataV.mAcctID & "' And CurrencyID='" & strCyid & "'")
                If dr Is Nothing Then Return orData

                AllSubEntryCount = dr.Length
                orData(j) = getPrevNextEntrys(AllSubEntryCount, mPerEntrys)
                SetMsgString("正在生成，请稍候...")
            Next

            ' The final reload leaves dtAllCs holding every account's rows in UID order, and
            ' AllCCount their total, which GetAllDataRecordValue uses as its bound.
            dtAllCs = SelectRecord("select * from cn_AllCashAccTemp order by UID").Tables(0)
            AllCCount = dtAllCs.Rows.Count

            SetMsgString("")
            Return orData
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Loads entry EntryNo of the account at row RecordNo of dtCAcct from dtAllCs into g_DataV and
    ''' the balance fields. It returns True only when a row was read, and False for out-of-range
    ''' indexes, missing tables, no matching rows or an exception, which is logged.
    ''' </summary>
    Private Function GetAllDataRecordValue(ByRef EntryNo As Integer, ByRef RecordNo As Integer) As Boolean

        Dim dr() As DataRow
        Dim mCurrencyID As String
        Dim drv As DataRow
        Dim mAcctID As String

        Try

            If EntryNo < 0 Then Exit Function
            If dtAllCs Is Nothing Then Exit Function
            If dtCAcct Is Nothing Then Exit Function
            ' Both indexes are checked against AllCCount, the row count of dtAllCs across all
            ' accounts, not against the number of rows of one account.
            If EntryNo >= AllCCount Or RecordNo >= AllCCount Then Return False
            If AllCCount = 0 Then Exit Function
            If RecordNo < 0 Then Exit Function
            mAcctID = String.Empty
            g_DataV.mAcctID = CStr(VIsDBNulls(dtCAcct.Rows(RecordNo).Item("AccountID"), 0))
            mCurrencyID = Trim(CStr(VIsDBNulls(dtCAcct.Rows(RecordNo).Item("CurrencyID"), 0)))
            dr = dtAllCs.Select("AccountID='" & g_DataV.mAcctID & "' and CurrencyID='" & mCurrencyID & "'")
            If dr Is Nothing Then Exit Function
            AllSubEntryCount = dr.Length

            If AllSubEntryCount = 0 Then Return False

            ' EntryNo counts only within this account's matching rows, in the UID order that
            ' dtAllCs was loaded with.
            drv = dr(EntryNo)


            g_DataV.mPeriod = CInt(VIsDBNulls(drv.Item("Period"), 1))

            g_DataV.mAcctID = Trim(CStr(VIsDBNulls(drv.Item("AccountID"))))
            g_DataV.mAcctID2 = Trim(CStr(VIsDBNulls(drv.Item("AccountID2"))))
            g_DataV.mCyID = CStr(VIsDBNulls(drv.Item("CurrencyID")))
            g_DataV.mAcctName = GetCn_AcctName(g_DataV.mAcctID)
            g_DataV.mFullName = GetAccountFullName(g_DataV.mAcctID)
            g_DataV.mdtDate = CDate(VIsDBNulls(drv.Item("dtdate"), 0))
            g_DataV.mGroupName = CStr(VIsDBNulls(drv.Item("groupname")))
            g_DataV.mGroupNum = CStr(VIsDBNulls(drv.Item("groupnumber")))
            g_DataV.mAmountFor = Nes((VIsDBNulls(drv.Item("AmountFor"), 1)))
            g_DataV.mDebit = CDbl(VIsDBNulls(drv.Item("DebitTotal"), 1))
            g_DataV.mCredit = CDbl(VIsDBNulls(drv.Item("CreditTotal"), 1))
            g_DataV.mExchangeRate = CDbl(VIsDBNulls(drv.Item("ExchangeRate"), 1))
            g_DataV.mExp = CStr(VIsDBNulls(drv.Item("Explanation"), 0))
            g_DataV.mYear = g_DataV.mdtDate.Year

            AcctName2 = CStr(VIsDBNulls(drv.Item("FAcctidside")))
            gBegDeBal = CDbl(VIsDBNulls(drv.Item("FBegDebit"), 1))           '期初余额
            gBegCrBal = CDbl(VIsDBNulls(drv.Item("FBegCredit"), 1))
            gBegDeBalFor = CDbl(VIsDBNulls(drv.Item("FBegDebitfor"), 1))           '期初余额
            gBegCrBalFor = CDbl(VIsDBNulls(drv.Item("FBegCreditfor"), 1))

            ' Summary rows are recognised by their exact padded explanation text. The
            ' opening-balance row puts its debit and credit columns into cn_BegBal and
            ' cn_BegBalFor. The period-total and year-to-date rows take base totals from
            ' DebitTotal/CreditTotal and the other pair from Debitfor/Creditfor. Any other row
            ' leaves these fields unchanged.
            Select Case g_DataV.mExp
                Case "   期 初 余 额"
                    cn_BegBal = g_DataV.mDebit
                    cn_BegBalFor = g_DataV.mCredit
                Case "   本 期 合 计"
                    cn_DeBal = g_DataV.mDebit
                    cn_CrBal = g_DataV.mCredit
                    cn_DeBalFor = CDbl(VIsDBNulls(drv.Item("Debitfor"), 1))
                    cn_CrBalFor = CDbl(VIsDBNulls(drv.Item("Creditfor"), 1))
                Case "   本 年 累 计"
                    cn_YtdDeBal = g_DataV.mDebit
                    cn_YtdCrBal = g_DataV.mCredit
                    cn_YtdDeBalFor = CDbl(VIsDBNulls(drv.Item("Debitfor"), 1))
                    cn_YtdCrBalFor = CDbl(VIsDBNulls(drv.Item("Creditfor"), 1))
            End Select

            ' The names cross over here: FEndBal_B takes the FEndBal column, while FEndBal takes
            ' the FEndBalFor column.
            FEndBal_B = CDbl(VIsDBNulls(drv.Item("FEndBal"), 1))
            FEndBal = CDbl(VIsDBNulls(drv.Item("FEndBalFor"), 1))

            GetAllDataRecordValue = True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Sets up the tree pane and print settings before the form is shown, then subscribes
    ''' MenuItem_Click to the main form's menu clicks; a failure is logged and reported with message
    ''' code 33003.
    ''' </summary>
    Private Sub frmCashJnl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            CheckedShowTree = True

            CheckedToolBar = False

            TreeView.Sorted = False

            CJnlNPrint.NoteType = eNoteType.CashJournal
            CJnlNPrint.NoteName = "现金日记账"
            CJnlNPrint.TreeBtnTip = "科目树"

            AddHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "33003", "读取数据失败。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens frmEditJnl filled from the selected ledger row and refreshes the ledger for
    ''' ActiveAcctRow when the dialog returns OK; a row whose column 2 reference is blank is
    ''' ignored.
    ''' </summary>
    Private Sub CJnlLdg_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CJnlLdg.DblClick
        Dim EditJnlForm As frmEditJnl
        Dim VchDate As Date
        Dim ss() As String
        Dim VchNoRef As String
        Try
            If CCounts = 0 Then Exit Sub
            VchNoRef = CStr(CJnlLdg.Cell(CJnlLdg.Sel.Row, 2).Text)
            If Trim(VchNoRef) = "" Then Exit Sub

            VchDate = CDate(Trim(CJnlLdg.Cell(CJnlLdg.Sel.Row, 1).Text))
            ss = VchNoRef.Split("-"c)

            EditJnlForm = New frmEditJnl(Me.Text)
            EditJnlForm.seblExp = False
            EditJnlForm.seblAcct2 = False
            EditJnlForm.seblDetail = False
            EditJnlForm.mAcctID = g_DataV.mAcctID
            ' The currency is taken from the first row of dtCash, not from the selected grid row.
            EditJnlForm.mCyID = CStr(VIsDBNulls(dtCash.Rows(0).Item("CurrencyID")))

            EditJnlForm.sAcct = g_DataV.mAcctID & " " & GetCn_AcctName(g_DataV.mAcctID)
            EditJnlForm.sDate = CStr(VchDate)
            EditJnlForm.sYear = CStr(VchDate.Year)
            EditJnlForm.sPeriod = CStr(VchDate.Month)
            If ss.Length > 0 Then
                ' When the part before '-' passes ChkISVchGroup, it becomes the voucher type and
                ' the next part the number (A-12 gives type A and number 12); otherwise the whole
                ' reference is the type and the number is 0.
                If ChkISVchGroup(Trim(ss(0))) = False Then
                    EditJnlForm.sVchType = VchNoRef
                    EditJnlForm.sVchNo = CStr(0)
                Else
                    EditJnlForm.sVchType = ss(0).ToString
                    EditJnlForm.sVchNo = ss(1).ToString
                End If
            End If
            EditJnlForm.sExp = CJnlLdg.Cell(CJnlLdg.Sel.Row, 3).Text
            EditJnlForm.sAcct2 = CJnlLdg.Cell(CJnlLdg.Sel.Row, 4).Text

            EditJnlForm.sCury = GetCyIDFromList("", EditJnlForm.mCyID)
            ' In base-currency mode, columns 5 and 6 are debit and credit and are copied to both
            ' amount fields, with a rate of 1.0000 set only on a side that has an amount.
            ' Otherwise column 5 is the rate, and columns 6/7 and 8/9 hold the debit and credit
            ' amounts with their base values.
            If iCyMode = glTypeBaseCy Then
                EditJnlForm.sDebit = CJnlLdg.Cell(CJnlLdg.Sel.Row, 5).Text
                EditJnlForm.sDebitB = EditJnlForm.sDebit
                If Trim(EditJnlForm.sDebit) <> "" Then EditJnlForm.sDehl = "1.0000"
                EditJnlForm.sCredit = CJnlLdg.Cell(CJnlLdg.Sel.Row, 6).Text
                EditJnlForm.sCreditB = EditJnlForm.sCredit
                If Trim(EditJnlForm.sCredit) <> "" Then EditJnlForm.sCrhl = "1.0000"
            Else
                EditJnlForm.sDebit = CJnlLdg.Cell(CJnlLdg.Sel.Row, 6).Text
                EditJnlForm.sDebitB = CJnlLdg.Cell(CJnlLdg.Sel.Row, 7).Text
                If Trim(EditJnlForm.sDebit) <> "" Then EditJnlForm.sDehl = CJnlLdg.Cell(CJnlLdg.Sel.Row, 5).Text
                EditJnlForm.sCredit = CJnlLdg.Cell(CJnlLdg.Sel.Row, 8).Text
                EditJnlForm.sCreditB = CJnlLdg.Cell(CJnlLdg.Sel.Row, 9).Text
                If Trim(EditJnlForm.sCredit) <> "" Then EditJnlForm.sCrhl = CJnlLdg.Cell(CJnlLdg.Sel.Row, 5).Text
            End If
            ' The explanation, and the contra account with its detail, can be edited only when the
            ' matching grid cell is blank.
            If Trim(EditJnlForm.sExp) = "" Then
                EditJnlForm.seblExp = True
            End If

            If Trim(EditJnlForm.sAcct2) = "" Then
                EditJnlForm.seblAcct2 = True
                EditJnlForm.seblDetail = True
            End If

            EditJnlForm.labSettleType.Visible = False
            EditJnlForm.labSettleNo.Visible = False
            EditJnlForm.txtSettleType.Visible = False
            EditJnlForm.txtSettleNo.Visible = False

            If EditJnlForm.ShowDialog() = Windows.Forms.DialogResult.OK Then RefreshLedgerData(ActiveAcctRow)

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        Finally
            ' Disposing in Finally releases the dialog whether it closed normally or an exception
            ' was logged.
            If EditJnlForm IsNot Nothing Then EditJnlForm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Formats each value the ledger control asks for, using VB's Format with the format string the
    ''' control supplies.
    ''' </summary>
    Private Sub CJnlLdg_FormatValue(ByVal sender As Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FormatValueEvent) Handles CJnlLdg.FormatValue

        e.strResult = Format(e.varValue, e.strFormat)

    End Sub

    ''' <summary>
    ''' Loads row j of dtCash into g_DataV and the balance fields. It returns False for a negative
    ''' or too-large j, a zero CCounts or an exception. When dtCash is Nothing and j is in range,
    ''' nothing is loaded but the result is still True.
    ''' </summary>
    Private Function GetDataRecordValue(ByRef j As Integer) As Boolean
        Dim dr As DataRow

        Try
            If j < 0 Then Exit Function
            If CCounts = 0 Then Exit Function
            If j >= CCounts Then Return False

            If dtCash IsNot Nothing Then

                dr = dtCash.Rows(j)

                g_DataV.mPeriod = CInt(VIsDBNulls(dr.Item("Period"), 1))

                g_DataV.mAcctID = Trim(CStr(VIsDBNulls(dr.Item("AccountID"))))
                g_DataV.mAcctID2 = Trim(CStr(VIsDBNulls(dr.Item("AccountID2"))))
                g_DataV.mCyID = CStr(VIsDBNulls(dr.Item("CurrencyID")))
                g_DataV.mAcctName = GetCn_AcctName(g_DataV.mAcctID)
                g_DataV.mFullName = GetAccountFullName(g_DataV.mAcctID)
                g_DataV.mdtDate = CDate(VIsDBNulls(dr.Item("dtdate"), 0))
                g_DataV.mGroupName = CStr(VIsDBNulls(dr.Item("groupname")))
                g_DataV.mGroupNum = CStr(VIsDBNulls(dr.Item("groupnumber")))
                g_DataV.mAmountFor = Nes(VIsDBNulls(dr.Item("AmountFor"), 1))
                g_DataV.mDebit = CDbl(VIsDBNulls(dr.Item("DebitTotal"), 1))
                g_DataV.mCredit = CDbl(VIsDBNulls(dr.Item("CreditTotal"), 1))
                g_DataV.mExchangeRate = CDbl(VIsDBNulls(dr.Item("ExchangeRate"), 1))
                g_DataV.mExp = CStr(VIsDBNulls(dr.Item("Explanation"), 0))
                g_DataV.mYear = g_DataV.mdtDate.Year

                AcctName2 = CStr(VIsDBNulls(dr.Item("FAcctidside")))
                gBegDeBal = CDbl(VIsDBNulls(dr.Item("FBegDebit"), 1))           '期初余额
                gBegCrBal = CDbl(VIsDBNulls(dr.Item("FBegCredit"), 1))
                gBegDeBalFor = CDbl(VIsDBNulls(dr.Item("FBegDebitfor"), 1))           '期初余额
                gBegCrBalFor = CDbl(VIsDBNulls(dr.Item("FBegCreditfor"), 1))

                dr = Nothing

                ' These are the same summary-row rules as in GetAllDataRecordValue; Debitfor and
                ' Creditfor are read from dtCash.Rows(j) because dr was cleared above.
                Select Case g_DataV.mExp
                    Case "   期 初 余 额"
                        cn_BegBal = g_DataV.mDebit
                        cn_BegBalFor = g_DataV.mCredit
                    Case "   本 期 合 计"
                        cn_DeBal = g_DataV.mDebit
                        cn_CrBal = g_DataV.mCredit
                        cn_DeBalFor = CDbl(VIsDBNulls(dtCash.Rows(j).Item("Debitfor"), 1))
                        cn_CrBalFor = CDbl(VIsDBNulls(dtCash.Rows(j).Item("Creditfor"), 1))
                    Case "   本 年 累 计"
                        cn_YtdDeBal = g_DataV.mDebit
                        cn_YtdCrBal = g_DataV.mCredit
                        cn_YtdDeBalFor = CDbl(VIsDBNulls(dtCash.Rows(j).Item("Debitfor"), 1))
                        cn_YtdCrBalFor = CDbl(VIsDBNulls(dtCash.Rows(j).Item("Creditfor"), 1))
                End Select

                FEndBal_B = CDbl(VIsDBNulls(dtCash.Rows(j).Item("FEndBal"), 1))
                FEndBal = CDbl(VIsDBNulls(dtCash.Rows(j).Item("FEndBalFor"), 1))
            End If
            GetDataRecordValue = True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try

    End Function

End Class
