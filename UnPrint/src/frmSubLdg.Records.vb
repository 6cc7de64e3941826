' Part of the subsidiary ledger form: it loads ledger rows into the shared g_DataV record and the
' balance globals, and links grid double-clicks to the voucher form. getAllSubAcctRecord runs once
' over every sub-account in dtSubAcct and rebuilds tAllSub from the AllSubAcctTemp table.
' GetAllDataRecordValue then reads one entry of one account from tAllSub, and GetDataRecordValue
' reads row j of the single-account table tSub. Both readers fill the same g_DataV fields and
' balance globals, so whichever ran last decides what those globals hold.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Globalization.CultureInfo
Partial Public Class frmSubLdg
    Inherits frmCommon


    ''' <summary>
    ''' Returns one value per sub-account, taken from getPrevNextEntrys. It resets SubAllCount and,
    ''' at the end, replaces tAllSub with the AllSubAcctTemp rows ordered by UID. On any exception
    ''' it logs the error and returns Nothing, not an array.
    ''' </summary>
    Private Function getAllSubAcctRecord() As Long()
        Dim AllSubEntry As Long()
        Dim Degree As String = String.Empty
        Dim mDetailNumber As String = String.Empty
        Try
            ' With no table or no accounts, the caller still gets a one-element array holding 0
            ' rather than an empty array.
            ReDim AllSubEntry(0)
            AllSubEntry(0) = 0
            Dim Count As Integer = 0
            SubAllCount = 0
            If dtSubAcct Is Nothing Then Return AllSubEntry
            If SubAcctCount = 0 Then Return AllSubEntry
            ' ReDim without Preserve gives SubAcctCount zeroed slots, so on any early return the
            ' unfilled entries stay 0.
            ReDim AllSubEntry(SubAcctCount - 1)
            ' The temp table is emptied before the loop. If the delete fails, the zero-filled
            ' array is returned and tAllSub is not reloaded.
            If ExecuteAccess("delete from AllSubAcctTemp", True) = False Then
                Return AllSubEntry
            End If
            For i As Integer = 0 To SubAcctCount - 1
                ' Count grows by SubAllCount plus one for each account and is passed to
                ' SaveAllSubAcct together with the account and detail number.
                Count = Count + SubAllCount + 1
                g_DataV.mAcctID = Trim(VIsDBNulls(dtSubAcct.Rows(i).Item("AccountID"), 0))
                Degree = Trim(VIsDBNulls(dtSubAcct.Rows(i).Item("DetailNumber"), 0))
                SaveAllSubAcct(g_DataV.mAcctID, Degree, Count)
                ' A detail number equal to idsDummy is matched as an empty DetailNumber. For
                ' example, Degree "3" gives the filter " and DetailNumber='3'".
                If Degree <> idsDummy Then
                    mDetailNumber = " and DetailNumber='" & Degree & "'"
                Else
                    mDetailNumber = " and DetailNumber=''"
                End If
                ' This filter runs against the tAllSub held before the reload below, not against
                ' the rows written to the temp table in this pass.
                Dim drate() As DataRow = _
                    tAllSub.Select("AccountID='" & g_DataV.mAcctID & "'" & mDetailNumber)
                If drate Is Nothing Then Return AllSubEntry
                AllSubEntryCount = drate.Length
                AllSubEntry(i) = getPrevNextEntrys(AllSubEntryCount, mPerEntrys)

                SetMsgString("正在生成，请稍候...")
            Next
            ' SubAllCount becomes the total row count across all accounts, and the readers below
            ' use it as their bound.
            tAllSub = SelectRecord("select * from AllSubAcctTemp order by UID").Tables(0)
            SubAllCount = tAllSub.Rows.Count
            SetMsgString("")
            Return AllSubEntry

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' RecordNo selects the account row in dtSubAcct. EntryNo selects a position among that
    ''' account's rows in tAllSub. Every early Exit Function, and the Catch, return False. Both
    ''' indexes are bounded only by SubAllCount, the total row count over all accounts.
    ''' </summary>
    Private Function GetAllDataRecordValue(ByRef EntryNo As Integer, ByRef RecordNo As Integer) As Boolean
        Try
            If EntryNo < 0 Then Exit Function
            If tAllSub Is Nothing Then Exit Function
            If dtSubAcct Is Nothing Then Exit Function
            If EntryNo >= SubAllCount Or RecordNo >= SubAllCount Then
                Return False
            End If
            If SubAllCount = 0 Then Exit Function
            If RecordNo < 0 Then Exit Function
            Dim mDetailNumber As String = String.Empty
            g_DataV.mAcctID = VIsDBNulls(dtSubAcct.Rows(RecordNo).Item("AccountID"), 0)
            Dim Degree As String = Trim(VIsDBNulls(dtSubAcct.Rows(RecordNo).Item("DetailNumber"), 0))
            ' Builds the same account/detail filter as getAllSubAcctRecord, so entries are
            ' numbered in the same order that produced the per-account counts.
            If Degree <> idsDummy Then
                mDetailNumber = " and DetailNumber='" & Degree & "'"
            Else
                mDetailNumber = " and DetailNumber=''"
            End If
            Dim drate() As DataRow = _
                tAllSub.Select("AccountID='" & g_DataV.mAcctID & "'" & mDetailNumber)
            If drate Is Nothing Then Exit Function
            AllSubEntryCount = drate.Length
            If AllSubEntryCount = 0 Then Return False
            Dim dr As DataRow = drate(EntryNo)

            g_DataV.mPeriod = VIsDBNulls(dr.Item("Period"), 1)
            g_DataV.mAcctID = Trim(VIsDBNulls(dr.Item("AccountID"), 0))
            g_DataV.mAcctID2 = Trim(VIsDBNulls(dr.Item("AccountID2"), 0))
            g_DataV.mCyID = VIsDBNulls(dr.Item("CurrencyID"), 0)
            g_DataV.mAcctName = getAcctIDName(g_DataV.mAcctID, "")
            g_DataV.mFullName = GetAccountFullName(g_DataV.mAcctID)
            g_DataV.mdtDate = VIsDBNulls(dr.Item("dtdate"), 0)
            g_DataV.mGroupName = VIsDBNulls(dr.Item("groupname"), 0)
            g_DataV.mGroupNum = VIsDBNulls(dr.Item("groupnumber"), 0)
            g_DataV.mAmountFor = Nes(VIsDBNulls(dr.Item("AmountFor"), 1))
            g_DataV.mDebit = VIsDBNulls(dr.Item("DebitTotal"), 1)
            g_DataV.mCredit = VIsDBNulls(dr.Item("CreditTotal"), 1)
            g_DataV.mExchangeRate = VIsDBNulls(dr.Item("ExchangeRate"), 1)
            g_DataV.mExp = VIsDBNulls(dr.Item("Explanation"), 0)

            g_DataV.mDetailID = VIsDBNulls(dr.Item("DetailNumber"), 0)
            g_DataV.mYear = g_DataV.mdtDate.Year
            AcctName2 = GetAccountFullName(g_DataV.mAcctID2)

            ' The Explanation text must match exactly, leading spaces included. The
            ' opening-balance row puts its debit and credit into g_BegBal and g_BegBalB. The
            ' period-total and year-to-date rows also take their Debitfor and Creditfor columns.
            ' Any other row leaves these globals unchanged.
            Select Case g_DataV.mExp
                Case "   期 初 余 额"
                    g_BegBal = g_DataV.mDebit
                    g_BegBalB = g_DataV.mCredit
                Case "   本 期 合 计"
                    g_DeBal = g_DataV.mDebit
                    g_CrBal = g_DataV.mCredit
                    g_DeBalB = VIsDBNulls(dr.Item("Debitfor"), 1)
                    g_CrBalB = VIsDBNulls(dr.Item("Creditfor"), 1)
                Case "   本 年 累 计"
                    g_YtdDeBal = g_DataV.mDebit
                    g_YtdCrBal = g_DataV.mCredit
                    g_YtdDeBalB = VIsDBNulls(dr.Item("Debitfor"), 1)
                    g_YtdCrBalB = VIsDBNulls(dr.Item("Creditfor"), 1)
            End Select

            ' The closing balances are copied from every row, whatever its Explanation, so they
            ' always reflect the last row read.
            FEndBal = VIsDBNulls(dr.Item("FEndBal"), 1)
            FEndBal_B = VIsDBNulls(dr.Item("FEndBalFor"), 1)

            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Function
    Private Sub frmSubLdg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            CheckedShowTree = True
            CheckedToolBar = False
            TreeView.Sorted = False
            SubNotePrint.NoteType = NoteType
            ' The print component treats a bank journal as a cash journal. Every other note type
            ' is passed through unchanged.
            If NoteType = eNoteType.BankJournal Then SubNotePrint.NoteType = eNoteType.CashJournal
            SubNotePrint.NoteName = MyBaseName
            SubNotePrint.TreeBtnTip = "科目树"
            ' The handler is attached each time the form loads.
            AddHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "25003", "读取数据失败。", "")
        End Try
    End Sub

    Private Sub Subldg_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Subldg.DblClick
        ' Any failure below is skipped silently, so a bad cell or a missing form just continues
        ' with the next statement.
        On Error Resume Next
        If SubCounts = 0 Then Exit Sub
        Dim mfrm As frmldgVoucher
        Dim Period As String
        Dim text() As String
        ' Column 2 holds a voucher reference such as "A-12". Without a dash there is nothing to
        ' look up, so the voucher form is not opened.
        Dim txt As String = Trim(Subldg.Cell(Subldg.Sel.Row, 2).Text)
        If txt = "" Then Exit Sub
        If txt.Split("-"c).Length < 2 Then Exit Sub

        mfrm = getLdgForm(eNoteType.Voucher, "")
        If mfrm.Visible Then
            mfrm.Activate()
        Else
            mfrm.Show()
        End If
        Period = Trim(Subldg.Cell(Subldg.Sel.Row, 1).Text)
        text = txt.Split("-")
        If text.Length > 0 Then
            ' For a date of "2020-01-05" and text "A-12", the clause matches the formatted date
            ' "2020-01-05", groupname 'A' and groupnumber 12. Quotes are doubled in both strings,
            ' and Val turns a non-numeric number part into 0.
            strSqlWhere = " where Format(Voucher.dtDate,'YYYY-mm-dd')='" & Replace(Period, "'", "''") & "' and Voucher.groupname='" & Replace(text(0).ToString, "'", "''") & "' and Voucher.groupnumber=" & Val(text(1).ToString)
        End If
        ' strSqlWhere is set before this call, and the voucher form has already been shown or
        ' activated.
        mfrm.LoadVoucherLedger(idsFilter)
    End Sub

    Private Sub subldg_FormatValue(ByVal eventSender As System.Object, ByVal eventArgs As AxLEDGER50Lib._DLedger50Events_FormatValueEvent) Handles Subldg.FormatValue
        ' The ledger control's value is rendered with VB's Format using the format string the
        ' control supplies.
        eventArgs.strResult = Format(eventArgs.varValue, eventArgs.strFormat)
    End Sub

    ''' <summary>
    ''' Single-account counterpart of GetAllDataRecordValue, reading row j of tSub directly. It
    ''' returns False when j is negative, when j is out of range or on an exception. When tSub is
    ''' Nothing it still returns True without changing any global.
    ''' </summary>
    Private Function GetDataRecordValue(ByRef j As Integer) As Boolean
        Try
            If j < 0 Then Exit Function
            If SubCounts = 0 Then Exit Function
            If j >= SubCounts Then
                Return False
            End If
            If Not tSub Is Nothing Then
                With tSub.Rows(j)
                    g_DataV.mPeriod = VIsDBNulls(.Item("Period"), 1)
                    g_DataV.mAcctID = Trim(VIsDBNulls(.Item("AccountID"), 0))
                    g_DataV.mAcctID2 = Trim(VIsDBNulls(.Item("AccountID2"), 0))
                    g_DataV.mCyID = VIsDBNulls(.Item("CurrencyID"), 0)
                    g_DataV.mAcctName = getAcctIDName(g_DataV.mAcctID, "")
                    g_DataV.mFullName = GetAccountFullName(g_DataV.mAcctID)
                    g_DataV.mdtDate = VIsDBNulls(.Item("dtdate"), 0)
                    g_DataV.mGroupName = VIsDBNulls(.Item("groupname"), 0)
                    g_DataV.mGroupNum = VIsDBNulls(.Item("groupnumber"), 0)
                    g_DataV.mAmountFor = Nes(VIsDBNulls(.Item("AmountFor"), 1))
                    g_DataV.mDebit = VIsDBNulls(.Item("DebitTotal"), 1)
                    g_DataV.mCredit = VIsDBNulls(.Item("CreditTotal"), 1)
                    g_DataV.mExchangeRate = VIsDBNulls(.Item("ExchangeRate"), 1)
                    g_DataV.mExp = VIsDBNulls(.Item("Explanation"), 0)

                    g_DataV.mDetailID = VIsDBNulls(.Item("DetailNumber"), 0)
                    g_DataV.mYear = g_DataV.mdtDate.Year
                End With
                AcctName2 = GetAccountFullName(g_DataV.mAcctID2)

                ' Uses the same Explanation matching as GetAllDataRecordValue, but reads the extra
                ' columns through tSub.Rows(j).
                Select Case g_DataV.mExp
                    Case "   期 初 余 额"
                        g_BegBal = g_DataV.mDebit
                        g_BegBalB = g_DataV.mCredit
                    Case "   本 期 合 计"
                        g_DeBal = g_DataV.mDebit
                        g_CrBal = g_DataV.mCredit
                        g_DeBalB = VIsDBNulls(tSub.Rows(j).Item("Debitfor"), 1)
                        g_CrBalB = VIsDBNulls(tSub.Rows(j).Item("Creditfor"), 1)
                    Case "   本 年 累 计"
                        g_YtdDeBal = g_DataV.mDebit
                        g_YtdCrBal = g_DataV.mCredit
                        g_YtdDeBalB = VIsDBNulls(tSub.Rows(j).Item("Debitfor"), 1)
                        g_YtdCrBalB = VIsDBNulls(tSub.Rows(j).Item("Creditfor"), 1)
                End Select

                ' Like the all-accounts reader, it sets the closing balances for every row,
                ' regardless of Explanation.
                FEndBal = VIsDBNulls(tSub.Rows(j).Item("FEndBal"), 1)
                FEndBal_B = VIsDBNulls(tSub.Rows(j).Item("FEndBalFor"), 1)
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Function

End Class
