' Finishes a data conversion by tidying the converted Access (Jet SQL) database: it removes
' duplicate balance rows, rebuilds class IDs from detail numbers, writes placeholder rows, turns
' null amounts into zero and fills the accounting-period table. Every statement is SQL text sent
' through ModDTSCall.SelectRecord or ModDTSCall.ExecuteAccess. Failures are written with
' WriteErrorLogs rather than rethrown, except in UPDATETempDB, which has no handler of its own.
' UPDATETempDB calls SetNothingBal and then InsAcctPeriod last. DeleteBalanceRecord has to clear
' duplicates before it adds the primary keys, because a key cannot be added while two rows share
' its columns.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Security.Cryptography

Partial Module ModDTS
#Region "退出数据转换"
    ''' <summary>
    ''' Removes surplus rows that share a key in Balance, then in QtyBal, keeping the last matching
    ''' row of each group, and after each table is cleaned adds that table's primary key.
    ''' </summary>
    Private Sub DeleteBalanceRecord()
        Dim tbReBal, tbReQtyBal As DataTable
        Dim drRes() As DataRow
        Dim strAcID, strCurrencyID, strClsID, strDetail As String
        Dim BeginBalance, EndBalance, Debit, Credit, YTDDebit, YTDCredit As Double
        Dim intFyear, intPeriod, intMin As Integer
        Dim strErr As String
        Dim dtBalRs2 As DataTable
        Try
            ' V_ReBal rows with rs above 1 name the key groups to clean. V_BalRs2 supplies the
            ' individual rows and is read once, so later comparisons use the values as they stood
            ' before any delete in this pass.
            tbReBal = ModDTSCall.SelectRecord("select * from V_ReBal where rs>1").Tables(0)
            If tbReBal Is Nothing Then Exit Sub
            If tbReBal.Rows.Count > 0 Then
                dtBalRs2 = ModDTSCall.SelectRecord("select * from V_BalRs2").Tables(0)
                If dtBalRs2 Is Nothing Then Exit Sub
                For k As Integer = 0 To tbReBal.Rows.Count - 1
                    strAcID = GLApp.VIsDBNulls(tbReBal.Rows(k)("AccountID"), 0)
                    strClsID = GLApp.VIsDBNulls(tbReBal.Rows(k)("ClsID"), 0)
                    strDetail = GLApp.VIsDBNulls(tbReBal.Rows(k)("Detailnumber"), 0)
                    strCurrencyID = GLApp.VIsDBNulls(tbReBal.Rows(k)("CurrencyID"), 0)
                    intFyear = CInt(tbReBal.Rows(k)("Fyear"))
                    intPeriod = CInt(tbReBal.Rows(k)("Period"))
                    intMin = CInt(tbReBal.Rows(k)("Base"))

                    ' Filters on all seven key columns, so drRes holds exactly the rows of one
                    ' group.
                    drRes = dtBalRs2.Select("AccountID='" & strAcID & "' And ClsID='" & strClsID & "' and Detailnumber='" & strDetail & "' and" _
& " Base=" & intMin & " and CurrencyID='" & strCurrencyID & "' and Fyear=" & intFyear & " and Period=" & intPeriod)
                    If drRes Is Nothing Then Exit For
                    If drRes.Length > 0 Then
                        ' The loop stops one short of the end, so the last row is the one kept.
                        ' For rows A, B and C, where C is last and all three are equal, the first
                        ' pass deletes all three and re-inserts one copy. The second pass deletes
                        ' that copy and re-inserts one, so one row remains. If A differs from C,
                        ' only the rows equal to A are removed.
                        For iLen As Integer = 0 To drRes.Length - 2
                            strAcID = GLApp.VIsDBNulls(drRes(iLen)("AccountID"), 0)
                            strClsID = GLApp.VIsDBNulls(drRes(iLen)("ClsID"), 0)
                            strDetail = GLApp.VIsDBNulls(drRes(iLen)("Detailnumber"), 0)
                            strCurrencyID = GLApp.VIsDBNulls(drRes(iLen)("CurrencyID"), 0)
                            intFyear = CInt(drRes(iLen)("Fyear"))
                            intPeriod = CInt(drRes(iLen)("Period"))
                            intMin = CInt(drRes(iLen)("Base"))
                            BeginBalance = CDbl(drRes(iLen)("BeginBalance"))
                            Credit = CDbl(drRes(iLen)("Credit"))
                            Debit = CDbl(drRes(iLen)("Debit"))
                            YTDCredit = CDbl(drRes(iLen)("YTDCredit"))
                            YTDDebit = CDbl(drRes(iLen)("YTDDebit"))
                            EndBalance = CDbl(drRes(iLen)("Endbalance"))
                            ' The delete matches the key plus every amount, so it removes all rows
                            ' that carry those values, not just a single row.
                            strErr = "Delete From Balance Where AccountID='" & Replace(strAcID, "'", "''") & "' And ClsID='" & Replace(strClsID, "'", "''") & "' and Detailnumber='" & Replace(strDetail, "'", "''") & "' and" _
& " Base=" & intMin & " and CurrencyID='" & Replace(strCurrencyID, "'", "''") & "' and Fyear=" & intFyear & " and Period=" & intPeriod & "  and BeginBalance=" & BeginBalance & " and Credit=" & Credit _
& " and Debit=" & Debit & " and ytdcredit=" & YTDCredit & " and ytddebit=" & YTDDebit & " and endbalance=" & EndBalance & ""
                            ModDTSCall.ExecuteAccess(strErr, True)
                            ' When the kept row holds the same values, the delete removed it too, so one copy is written back.
                            If BeginBalance = CDbl(drRes(drRes.Length - 1)("BeginBalance")) AndAlso Credit = CDbl(drRes(drRes.Length - 1)("Credit")) AndAlso Debit = CDbl(drRes(drRes.Length - 1)("Debit")) _
AndAlso YTDCredit = CDbl(drRes(drRes.Length - 1)("YTDCredit")) AndAlso YTDDebit = CDbl(drRes(drRes.Length - 1)("YTDDebit")) AndAlso EndBalance = CDbl(drRes(drRes.Length - 1)("Endbalance")) Then
                                ModDTSCall.ExecuteAccess("Insert Into Balance (AccountID,ClsID,DetailNumber,CurrencyID,Base,Fyear,Period,BeginBalance,Credit,Debit,YTDCredit,YTDDebit,EndBalance) Values ('" & Replace(strAcID, "'", "''") & "','" & Replace(strClsID, "'", "''") & "','" & Replace(strDetail, "'", "''") _
& "','" & Replace(strCurrencyID, "'", "''") & "'," & intMin & "," & intFyear & "," & intPeriod & "," & BeginBalance & "," & Credit & "," & Debit & "," & YTDCredit & "," & YTDDebit & "," & EndBalance & ")", True)
                            End If
                        Next
                    End If
                Next
            End If
            ' Adding the key after the clean-up means any duplicate still present makes this
            ' statement fail.
            ModDTSCall.ExecuteAccess("ALTER TABLE balance ADD CONSTRAINT PrimaryKey PRIMARY KEY(AccountID,ClsID,DetailNumber,CurrencyID,Base,Fyear,Period)", True)

            ' Same procedure for quantity balances. Here the key has no Base column, so neither
            ' the filter nor the key uses it.
            tbReQtyBal = ModDTSCall.SelectRecord("select * from V_ReQtyBal where rs>1").Tables(0)
            If tbReQtyBal Is Nothing Then Exit Sub
            If tbReQtyBal.Rows.Count > 0 Then
                dtBalRs2 = ModDTSCall.SelectRecord("select * from V_QtyBalRs2").Tables(0)
                If dtBalRs2 Is Nothing Then Exit Sub
                For k As Integer = 0 To tbReQtyBal.Rows.Count - 1
                    strAcID = GLApp.VIsDBNulls(tbReQtyBal.Rows(k)("AccountID"), 0)
                    strClsID = GLApp.VIsDBNulls(tbReQtyBal.Rows(k)("ClsID"), 0)
                    strDetail = GLApp.VIsDBNulls(tbReQtyBal.Rows(k)("Detailnumber"), 0)
                    strCurrencyID = GLApp.VIsDBNulls(tbReQtyBal.Rows(k)("CurrencyID"), 0)
                    intFyear = CInt(tbReQtyBal.Rows(k)("Fyear"))
                    intPeriod = CInt(tbReQtyBal.Rows(k)("Period"))

                    drRes = dtBalRs2.Select("AccountID='" & strAcID & "' And ClsID='" & strClsID & "' and Detailnumber='" & strDetail & "' and" _
& " CurrencyID='" & strCurrencyID & "' and Fyear=" & intFyear & " and Period=" & intPeriod)
                    If drRes Is Nothing Then Exit For
                    If drRes.Length > 0 Then
                        ' The key fields come from the outer V_ReQtyBal row, which match these
                        ' rows because the filter required them to.
                        For iLen As Integer = 0 To drRes.Length - 2
                            BeginBalance = CDbl(drRes(iLen)("Beginqty"))
                            Credit = CDbl(drRes(iLen)("Creditqty"))
                            Debit = CDbl(drRes(iLen)("Debitqty"))
                            YTDCredit = CDbl(drRes(iLen)("YTDCreditqty"))
                            YTDDebit = CDbl(drRes(iLen)("YTDDebitqty"))
                            EndBalance = CDbl(drRes(iLen)("Endqty"))
                            strErr = "Delete From QtyBal Where AccountID='" & Replace(strAcID, "'", "''") & "' And ClsID='" & Replace(strClsID, "'", "''") & "' and Detailnumber='" & Replace(strDetail, "'", "''") & "' and" _
& " CurrencyID='" & Replace(strCurrencyID, "'", "''") & "' and Fyear=" & intFyear & " and Period=" & intPeriod & "  and Beginqty=" & BeginBalance & " and Creditqty=" & Credit _
& " and Debitqty=" & Debit & " and ytdcreditqty=" & YTDCredit & " and ytddebitqty=" & YTDDebit & " and endqty=" & EndBalance & ""
                            ModDTSCall.ExecuteAccess(strErr, True)
                            ' When the kept row holds the same values, the delete removed it too, so one copy is written back.
                            If BeginBalance = CDbl(drRes(drRes.Length - 1)("Beginqty")) AndAlso Credit = CDbl(drRes(drRes.Length - 1)("Creditqty")) AndAlso Debit = CDbl(drRes(drRes.Length - 1)("Debitqty")) _
AndAlso YTDCredit = CDbl(drRes(drRes.Length - 1)("YTDCreditqty")) AndAlso YTDDebit = CDbl(drRes(drRes.Length - 1)("YTDDebitqty")) AndAlso EndBalance = CDbl(drRes(drRes.Length - 1)("Endqty")) Then
                                ModDTSCall.ExecuteAccess("Insert Into QtyBal (AccountID,ClsID,DetailNumber,CurrencyID,Fyear,Period,Beginqty,Creditqty,Debitqty,YTDCreditqty,YTDDebitqty,Endqty) Values ('" & Replace(strAcID, "'", "''") & "','" & Replace(strClsID, "'", "''") & "','" & Replace(strDetail, "'", "''") _
& "','" & Replace(strCurrencyID, "'", "''") & "'," & intFyear & "," & intPeriod & "," & BeginBalance & "," & Credit & "," & Debit & "," & YTDCredit & "," & YTDDebit & "," & EndBalance & ")", True)
                            End If
                        Next
                    End If
                Next
            End If
            ModDTSCall.ExecuteAccess("ALTER TABLE QtyBal ADD CONSTRAINT PrimaryKey PRIMARY KEY(AccountID,ClsID,DetailNumber,CurrencyID,Fyear,Period)", True)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites ClsID in Balance from the leading character of each comma-separated part of
    ''' DetailNumber, for rows whose detail number has at least three parts.
    ''' </summary>
    Private Sub UPDATEBalClsID()
        Dim strclsid, strDetail As String
        Dim aryDetail, aryClsID As String()
        Dim DT As DataTable
        Dim iDetail As Integer
        Dim ClsID As String
        Try
            strDetail = String.Empty
            strclsid = String.Empty
            ' In Jet SQL, the '*' wildcard makes '*,*,*' match any detail number that contains at
            ' least two commas. The join keeps only balances whose start and end dates match a
            ' V_VchDate row.
            DT = ModDTSCall.SelectRecord("SELECT distinct a.clsid,a.detailnumber from v_balance a,V_VchDate b where a.Fstartdate=b.startdate and a.Fenddate=b.enddate and detailnumber like '*,*,*' and len(clsid)=2").Tables(0)
            If DT Is Nothing Then Exit Sub
            If DT.Rows.Count = 0 Then Exit Sub
            For iDetail = 0 To DT.Rows.Count - 1
                strDetail = GLApp.VIsDBNulls(DT.Rows(iDetail)("DetailNumber"), 0)
                strclsid = GLApp.VIsDBNulls(DT.Rows(iDetail)("ClsID"), 0)
                aryDetail = strDetail.Split(","c)
                aryClsID = strclsid.Split(","c)
                ClsID = String.Empty
                If aryDetail.Length >= 3 And aryClsID.Length = 2 Then
                    For j As Integer = 0 To aryDetail.Length - 1
                        ' Builds the new ID. For the detail number "A01,B02,C03", this gives
                        ' ",A,B,C". The next two lines blank the leading comma and trim it,
                        ' leaving "A,B,C".
                        ClsID = ClsID & "," & Microsoft.VisualBasic.Left(aryDetail(j), 1)
                    Next
                    If ClsID = "" Then Exit Sub
                    Mid(ClsID, 1, 1) = " "
                    ClsID = Trim(ClsID)
                    ' The update is keyed on DetailNumber alone, so it changes every Balance row
                    ' with that detail number, whatever its period or previous ClsID.
                    ModDTSCall.ExecuteAccess("update Balance set ClsID='" & Replace(ClsID, "'", "''") & "' where DetailNumber='" & Replace(strDetail, "'", "''") & "' ", True)
                End If
            Next
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the fixed placeholder rows and default values that the converted data expects, then
    ''' zeroes null amounts and creates the accounting periods.
    ''' </summary>
    Private Sub UPDATETempDB()
        ModDTSCall.ExecuteAccess("update Voucher set Attachments=0 where Attachments<0", True)
        ' Each placeholder is deleted before it is inserted, so running this again still leaves a
        ' single '*' row in glcy, item and itemClass.
        ModDTSCall.ExecuteAccess("delete from glcy where CurrencyName like '%综合本位币%'", True)
        ModDTSCall.ExecuteAccess("insert into glcy values('*','综合本位币',0)", True)
        ModDTSCall.ExecuteAccess("delete from item where Trim(Name)='*' Or Trim(NumberID)= '*'", True)
        ModDTSCall.ExecuteAccess("insert into item values('0','*','*','*','','0')", True)
        ModDTSCall.ExecuteAccess("delete from itemClass where Trim(Name)='*' Or Trim(NumberID)= '*'", True)
        ModDTSCall.ExecuteAccess("insert into itemClass values('*','*','所有类别多核算')", True)
        ' Accounts with an empty currency take the currency held in the system parameter glCy.
        ModDTSCall.ExecuteAccess("Update Account Set CurrencyID='" & Replace(GLApp.glGetSysParam(SysParam.glCy), "'", "''") & "' Where CurrencyID=''", True)
        SetNothingBal()
        InsAcctPeriod()
    End Sub

    Private Sub SetNothingBal()
        Try
            ' In Jet SQL, iif treats Null and 0 as false, so a null amount becomes 0 and any other
            ' value is kept. The end columns, endbalance and Endqty, are not touched.
            ModDTSCall.ExecuteAccess("update balance set beginbalance=iif(beginbalance,beginbalance,0),Debit=iif(Debit,Debit,0),Credit=iif(Credit,Credit,0),YtdDebit=iif(YtdDebit,YtdDebit,0),YtdCredit=iif(YtdCredit,YtdCredit,0)", True)
            ModDTSCall.ExecuteAccess("update QtyBal set beginQty=iif(beginQty,beginQty,0),DebitQty=iif(DebitQty,DebitQty,0),CreditQty=iif(CreditQty,CreditQty,0),YtdDebitQty=iif(YtdDebitQty,YtdDebitQty,0),YtdCreditQty=iif(YtdCreditQty,YtdCreditQty,0)", True)
            ModDTSCall.ExecuteAccess("update cn_balance set beginbal=iif(beginbal,beginbal,0),BeginBalFor=iif(BeginBalFor,BeginBalFor,0)", True)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts twelve monthly periods for each year from the year in glFDate through the year in
    ''' glYear.
    ''' </summary>
    Private Sub InsAcctPeriod()
        Dim iMinNum, iMaxYear As Integer
        Dim strStartTime, strEndTime As String
        Dim strMonth As String
        Try
            iMaxYear = CInt(GLApp.glGetSysParam(SysParam.glYear))
            ' Reads the first four characters of the glFDate parameter as the start year. A value
            ' that is not numeric throws, and the exception is logged.
            iMinNum = CInt(Microsoft.VisualBasic.Left(GLApp.glGetSysParam(SysParam.glFDate), 4))
            ' When the start year is later than glYear, the range shrinks to glYear alone rather
            ' than inserting nothing.
            If iMinNum > iMaxYear Then
                iMinNum = iMaxYear
            End If
            For j As Integer = iMinNum To iMaxYear
                For i As Integer = 1 To 12
                    strMonth = i.ToString
                    If strMonth.Length < 2 Then
                        strMonth = "0" & i.ToString
                    End If
                    strStartTime = CStr(j) & "-" & strMonth & "-01"
                    ' The end day comes from DaysInMonth, so February ends on the 28th, or the
                    ' 29th in a leap year. The month is padded to two digits, which gives strings
                    ' such as j-02-01 through j-02-29.
                    strEndTime = CStr(j) & "-" & strMonth & "-" & System.DateTime.DaysInMonth(j, i)
                    ModDTSCall.ExecuteAccess("Insert Into AcctPeriod (FYear,Period,StartDate,EndDate) Values (" & j & "," & i & ",'" & strStartTime & "','" & strEndTime & "')", True)
                Next
            Next
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub
#End Region
End Module
