' Fills shared ledger globals (g_DataV, the balance totals and the FEndBal pair) from sub-ledger
' rows and handles this form's setup and grid events. GetDataRecordValue reads a row of tSub by
' index. GetAllDataRecordValue takes the ItemID from a dtItemSub row and reads one of the matching
' tAllSub rows. Both readers overwrite the same globals, so a caller must use the values before
' its next call. Double-clicking a grid row opens the voucher ledger form filtered to that row's
' voucher.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System

Partial Public Class frmItemSubLdg
    Inherits frmCommon

    ''' <summary>
    ''' RecordNo selects the dtItemSub row whose ItemID picks the tAllSub entries, and EntryNo
    ''' selects one of those entries. Both must be below SubAllCount. Each rejected case returns
    ''' False, and so does a caught exception, because the Boolean result is never set.
    ''' </summary>
    Private Function GetAllDataRecordValue(ByRef EntryNo As Integer, ByRef RecordNo As Integer) As Boolean
        Try
            Dim mAllSubDataRecord As DataRow()

            If EntryNo < 0 Then Return False
            If tAllSub Is Nothing Then Return False
            If dtItemSub Is Nothing Then Return False

            If EntryNo >= SubAllCount Or RecordNo >= SubAllCount Then Return False
            If SubAllCount = 0 Then Exit Function
            If RecordNo < 0 Then Return False

            mItemID = Trim(GLApp.VIsDBNulls(dtItemSub.Rows(RecordNo).Item("ItemID"), 0))

            ' Single quotes are doubled to keep the Select filter literal valid, so an ItemID of
            ' A'B becomes 'A''B'.
            mAllSubDataRecord = tAllSub.Select("ItemID='" & mItemID.Replace("'", "''") & "'")
            If mAllSubDataRecord Is Nothing Then Exit Function

            ' AllSubEntryCount is left holding the number of matching entries, which the caller
            ' can read.
            AllSubEntryCount = mAllSubDataRecord.Length


            If AllSubEntryCount = 0 Then Return False

            With mAllSubDataRecord(EntryNo)
                ' Each value goes into the shared g_DataV record, replacing whatever an earlier
                ' call put there.
                g_DataV.mPeriod = GLApp.VIsDBNulls(.Item("Period"), 1)

                g_DataV.mAcctID = Trim(GLApp.VIsDBNulls(.Item("AccountID"), 0))
                g_DataV.mAcctID2 = Trim(GLApp.VIsDBNulls(.Item("AccountID2"), 0))

                g_DataV.mCyID = GLApp.VIsDBNulls(.Item("CurrencyID"), 0)
                g_DataV.mAcctName = GLApp.getAcctIDName(g_DataV.mAcctID, "")
                g_DataV.mFullName = GLApp.GetAccountFullName(g_DataV.mAcctID)

                g_DataV.mdtDate = GLApp.VIsDBNulls(.Item("dtdate"), 0)
                g_DataV.mGroupName = GLApp.VIsDBNulls(.Item("groupname"), 0)
                g_DataV.mGroupNum = GLApp.VIsDBNulls(.Item("groupnumber"), 0)

                g_DataV.mAmountFor = GLApp.Nes(GLApp.VIsDBNulls(.Item("AmountFor"), 1))

                g_DataV.mDebit = GLApp.VIsDBNulls(.Item("DebitTotal"), 1)
                g_DataV.mCredit = GLApp.VIsDBNulls(.Item("CreditTotal"), 1)
                g_DataV.mExchangeRate = GLApp.VIsDBNulls(.Item("ExchangeRate"), 1)

                g_DataV.mExp = GLApp.VIsDBNulls(.Item("Explanation"), 0)
                g_DataV.mDetailID = GLApp.VIsDBNulls(.Item("DetailNumber"), 0)

                ' mYear comes from the row's date, not from Period.
                g_DataV.mYear = g_DataV.mdtDate.Year

                AcctName2 = GLApp.GetAccountFullName(g_DataV.mAcctID2)


                ' Rows are matched on the exact Explanation text, three leading spaces included.
                ' The opening-balance row fills g_BegBal/g_BegBalB, while the period-total and
                ' year-to-date rows fill the debit and credit totals and also read
                ' Debitfor/Creditfor. Any other text leaves these globals as they were.
                Select Case g_DataV.mExp
                    Case "   期 初 余 额"
                        g_BegBal = g_DataV.mDebit
                        g_BegBalB = g_DataV.mCredit
                    Case "   本 期 合 计"
                        g_DeBal = g_DataV.mDebit
                        g_CrBal = g_DataV.mCredit

                        g_DeBalB = GLApp.VIsDBNulls(.Item("Debitfor"), 1)
                        g_CrBalB = GLApp.VIsDBNulls(.Item("Creditfor"), 1)

                    Case "   本 年 累 计"
                        g_YtdDeBal = g_DataV.mDebit
                        g_YtdCrBal = g_DataV.mCredit

                        g_YtdDeBalB = GLApp.VIsDBNulls(.Item("Debitfor"), 1)
                        g_YtdCrBalB = GLApp.VIsDBNulls(.Item("Creditfor"), 1)

                End Select

                ' These are set for every row, so after a pass over the rows they hold the last
                ' row's values.
                FEndBal = GLApp.VIsDBNulls(.Item("FEndBal"), 1)
                FEndBal_B = GLApp.VIsDBNulls(.Item("FEndBalFor"), 1)

            End With
            Return True

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try


    End Function


    ''' <summary>
    ''' Sets the tree and toolbar flags and the print control's note type, name and navigation
    ''' tooltips. It also routes the main form's menu clicks to MenuItem_Click.
    ''' </summary>
    Private Sub frmItemSubLdg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sType As String
        Try
            CheckedShowTree = True
            CheckedToolBar = False
            TreeView.Sorted = False
            ISubNotePrint.NoteType = eNoteType.ItemSubLdg
            sType = "项目"

            With ISubNotePrint
                .NoteType = eNoteType.ItemSubLdg
                .NoteName = "核算项目明细账"
                .TreeBtnTip = "项目树"
                .FirstBtnTip = sType
                .PreBtnTip = sType
                .NextBtnTip = sType
                .LastBtnTip = sType
            End With

            AddHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "31003", "读取数据失败。", "")
        End Try

    End Sub

    ''' <summary>
    ''' The grid shows a voucher reference in column 2 as group-number and the date in column 1. Any
    ''' error in this handler is skipped silently under On Error Resume Next.
    ''' </summary>
    Private Sub ItemSLdg_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ItemSLdg.DblClick
        On Error Resume Next
        Dim frmLdgVoucher As frmldgVoucher
        If ItemSubCount = 0 Then Exit Sub

        Dim vNum As String
        Dim vDtDate As String
        Dim vArray() As String
        vNum = Trim(ItemSLdg.Cell(ItemSLdg.Sel.Row, 2).Text)
        If vNum = "" Then Exit Sub
        ' The reference needs at least one hyphen, which guarantees that vArray(1) exists below.
        If vNum.Split("-").Length < 2 Then Exit Sub



        frmLdgVoucher = getLdgForm(eNoteType.Voucher, "")

        If frmLdgVoucher.Visible Then
            frmLdgVoucher.Activate()
        Else
            frmLdgVoucher.Show()
        End If

        vDtDate = Trim(ItemSLdg.Cell(ItemSLdg.Sel.Row, 1).Text)

        vArray = vNum.Split("-")
        If vArray.Length > 0 Then
            ' For date text 2020-03-05 and reference A-12, the filter compares the formatted
            ' voucher date to '2020-03-05', groupname to 'A' and groupnumber to Val("12") = 12. It
            ' is stored in the strSqlWhere field before LoadVoucherLedger is called.
            strSqlWhere = " where Format(Voucher.dtDate,'YYYY-mm-dd')='" & vDtDate.Replace("'", "''") & "' and Voucher.groupname='" & vArray(0).ToString.Replace("'", "''") & "' and Voucher.groupnumber=" & Val(vArray(1).ToString)
        End If

        frmLdgVoucher.LoadVoucherLedger(idsFilter)


    End Sub


    ''' <summary>
    ''' Formats each grid value with VB's Format$, using the format string the control supplies.
    ''' </summary>
    Private Sub subldg_FormatValue(ByVal sender As Object, ByVal e As AxLEDGER50Lib._DLedger50Events_FormatValueEvent) Handles ItemSLdg.FormatValue
        e.strResult = Format$(e.varValue, e.strFormat)
    End Sub

    ''' <summary>
    ''' Reads row j of tSub into the same globals as GetAllDataRecordValue, with the same
    ''' Explanation-based totals. When tSub is Nothing, the count checks still run, nothing is
    ''' assigned, and the function returns True.
    ''' </summary>
    Private Function GetDataRecordValue(ByRef j As Integer) As Boolean
        Try
            If j < 0 Then Return False
            ' Exit Function returns False here, because the result was never set.
            If ItemSubCount = 0 Then Exit Function
            If j >= ItemSubCount Then Return False
            If Not tSub Is Nothing Then

                With tSub.Rows(j)

                    g_DataV.mPeriod = GLApp.VIsDBNulls(.Item("Period"), 1)

                    g_DataV.mAcctID = Trim(GLApp.VIsDBNulls(.Item("AccountID"), 0))
                    g_DataV.mAcctID2 = Trim(GLApp.VIsDBNulls(.Item("AccountID2"), 0))

                    g_DataV.mCyID = GLApp.VIsDBNulls(.Item("CurrencyID"), 0)
                    g_DataV.mAcctName = GLApp.getAcctIDName(g_DataV.mAcctID, "")
                    g_DataV.mFullName = GLApp.GetAccountFullName(g_DataV.mAcctID)

                    g_DataV.mdtDate = GLApp.VIsDBNulls(.Item("dtdate"), 0)
                    g_DataV.mGroupName = GLApp.VIsDBNulls(.Item("groupname"), 0)
                    g_DataV.mGroupNum = GLApp.VIsDBNulls(.Item("groupnumber"), 0)

                    g_DataV.mAmountFor = GLApp.Nes(GLApp.VIsDBNulls(.Item("AmountFor"), 1))

                    g_DataV.mDebit = GLApp.VIsDBNulls(.Item("DebitTotal"), 1)
                    g_DataV.mCredit = GLApp.VIsDBNulls(.Item("CreditTotal"), 1)
                    g_DataV.mExchangeRate = GLApp.VIsDBNulls(.Item("ExchangeRate"), 1)

                    g_DataV.mExp = GLApp.VIsDBNulls(.Item("Explanation"), 0)
                    g_DataV.mDetailID = GLApp.VIsDBNulls(.Item("DetailNumber"), 0)

                    g_DataV.mYear = g_DataV.mdtDate.Year

                End With

                ' AcctName2 holds the full name of the row's second account.
                AcctName2 = GLApp.GetAccountFullName(g_DataV.mAcctID2)


                Select Case g_DataV.mExp
                    Case "   期 初 余 额"
                        g_BegBal = g_DataV.mDebit
                        g_BegBalB = g_DataV.mCredit
                    Case "   本 期 合 计"
                        g_DeBal = g_DataV.mDebit
                        g_CrBal = g_DataV.mCredit

                        g_DeBalB = GLApp.VIsDBNulls(tSub.Rows(j).Item("Debitfor"), 1)
                        g_CrBalB = GLApp.VIsDBNulls(tSub.Rows(j).Item("Creditfor"), 1)

                    Case "   本 年 累 计"
                        g_YtdDeBal = g_DataV.mDebit
                        g_YtdCrBal = g_DataV.mCredit

                        g_YtdDeBalB = GLApp.VIsDBNulls(tSub.Rows(j).Item("Debitfor"), 1)
                        g_YtdCrBalB = GLApp.VIsDBNulls(tSub.Rows(j).Item("Creditfor"), 1)
                End Select

                ' These are taken from every row, whatever its Explanation text.
                FEndBal = GLApp.VIsDBNulls(tSub.Rows(j).Item("FEndBal"), 1)
                FEndBal_B = GLApp.VIsDBNulls(tSub.Rows(j).Item("FEndBalFor"), 1)

            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Function
End Class
