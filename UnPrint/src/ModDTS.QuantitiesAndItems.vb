' These routines rebuild derived ledger data in the working database: quantity balances from
' vouchers, class IDs on balance rows, parent-account balances, bank fields and item lists. Each
' one reads rows into a DataTable through SelectRecord or GetSelectRecord and loops over them. It
' then writes results back through ExecuteAccess, with SQL text assembled by hand; QuoteSqlText
' and QuoteSqlName escape the embedded values. The item importers set the shared DBSysAcc or
' SysAccPath before calling GetSelectRecord, since those globals are set just before each read.
' Every routine catches its own exceptions and logs them; five of the six also show a message.
Option Strict Off
Option Explicit On

Partial Module ModDTS
    ''' <summary>
    ''' Builds one QtyBal row per account, year, period, detail number and currency from grouped
    ''' voucher quantities, plus a second row under idsDummy. It then recomputes the end quantity
    ''' across the table.
    ''' </summary>
    Private Sub InsertDetailToQtyBal()
        Dim sBeginQty As Double
        Dim sCreditQty As Double
        Dim sDebitQty As Double
        Dim sEndQty As Double
        Dim sAccountID As String
        Dim sCurrencyID As String
        Dim sDetailNumber As String
        Dim rsKey As DataTable
        Dim rsTmp As DataTable
        Dim X As Integer

        Try


            ' On each row where neither column is '*', this trims the final character from both
            ' ClsID and DetailNumber, so 'A01,' becomes 'A01'. It runs once per call, before the
            ' new rows are inserted.
            ExecuteAccess("update qtybal set clsid=left(clsid,len(clsid)-1),detailnumber=left(detailnumber,len(detailnumber)-1) where clsid<>'*' and detailnumber<>'*'", True)

            ' Quantity counts toward the debit sum when DebitTotal is non-zero, and toward the
            ' credit sum when CreditTotal is non-zero. A line with both totals non-zero adds its
            ' quantity to both sums.
            rsKey = SelectRecord("SELECT sum(iif(DebitTotal<>0,Quantity,0)) as sDebitQty,sum(iif(CreditTotal<>0,Quantity,0))as sCreditQty," & _
                                 "Currencyid,DetailNumber,AccountID,Fyear,Period from v_voucher where detailnumber<>''  " & _
                                 " group by AccountID,Fyear,Period,DetailNumber,Currencyid").Tables(0)

            ' Returning here also skips the end-quantity update at the bottom.
            If rsKey Is Nothing Then Exit Sub

            If rsKey.Rows.Count > 0 Then
                For X = 0 To rsKey.Rows.Count - 1
                    sAccountID = CStr(VIsDBNulls(rsKey.Rows(X)("AccountID"), 0))
                    sCurrencyID = CStr(VIsDBNulls(rsKey.Rows(X)("CurrencyID"), 0))
                    sDetailNumber = CStr(VIsDBNulls(rsKey.Rows(X)("DetailNumber"), 0))

                    ' A trailing comma is dropped, so 'A01,' is matched and stored as 'A01'.
                    If Trim(sDetailNumber) <> "" Then
                        If Right(sDetailNumber, 1) = "," Then
                            sDetailNumber = Left(sDetailNumber, Len(sDetailNumber) - 1)
                        End If

                    End If

                    ' Looks for an existing QtyBal row with the same key, to carry its BeginQty
                    ' into the new rows.
                    rsTmp = SelectRecord("SELECT accountid,clsid,detailnumber,fyear,period,BeginQty from QtyBal where Currencyid='" & QuoteSqlText(sCurrencyID) & "' and accountid='" & QuoteSqlText(sAccountID) & "' and DetailNumber='" & QuoteSqlText(sDetailNumber) & "' and fyear=" & VIsDBNulls(rsKey.Rows(X)("fyear"), 1) & " and period=" & VIsDBNulls(rsKey.Rows(X)("period"), 1)).Tables(0)

                    If rsTmp Is Nothing Then Exit Sub

                    ' BeginQty is taken only when exactly one row matches; no match, or several
                    ' matches, gives an opening quantity of 0.
                    If rsTmp.Rows.Count = 1 Then
                        sBeginQty = CDbl(VIsDBNulls(rsTmp.Rows(0)("BeginQty"), 0))
                    Else
                        sBeginQty = 0
                    End If

                    sDebitQty = CDbl(VIsDBNulls(rsKey.Rows(X)("sDebitQty"), 1))
                    sCreditQty = CDbl(VIsDBNulls(rsKey.Rows(X)("sCreditQty"), 1))
                    ' With BeginQty 10, debit 5 and credit 3, the end quantity is 12.
                    sEndQty = sBeginQty + sDebitQty - sCreditQty

                    ' The currency-specific row is skipped when the currency already is idsDummy.
                    ' In that case only the idsDummy insert below runs, so no duplicate row is
                    ' created.
                    If sCurrencyID <> idsDummy Then

                        ' ClsID is built from the first character of the detail number plus a
                        ' comma, so 'A01' gives 'A,'. The debit and credit quantities are each
                        ' supplied twice in the value list.
                        If Not ExecuteAccess("insert into QtyBal values('" & QuoteSqlText(sAccountID) & "','" & QuoteSqlText(Left(sDetailNumber, 1)) & "," & _
                                             "','" & QuoteSqlText(sDetailNumber) & "','" & QuoteSqlText(sCurrencyID) & "'," & _
                                             VIsDBNulls(rsKey.Rows(X)("fyear"), 1) & "," & VIsDBNulls(rsKey.Rows(X)("period"), 1) & "," & _
                                             CStr(sBeginQty) & "," & CStr(sDebitQty) & "," & CStr(sCreditQty) & "," & CStr(sDebitQty) & "," & CStr(sCreditQty) & "," & CStr(sEndQty) & ")", True) Then
                            ' A failed insert stops all remaining keys. The end-quantity update
                            ' below still runs.
                            Exit For
                        End If
                    End If

                    '部分凭证科目币别相同

                    If Not ExecuteAccess("insert into QtyBal values('" & QuoteSqlText(sAccountID) & "','" & QuoteSqlText(Left(sDetailNumber, 1)) & "," & _
                                         "','" & QuoteSqlText(sDetailNumber) & "','" & idsDummy & "'," & _
                                         VIsDBNulls(rsKey.Rows(X)("fyear"), 1) & "," & VIsDBNulls(rsKey.Rows(X)("period"), 1) & "," & _
                                         CStr(sBeginQty) & "," & CStr(sDebitQty) & "," & CStr(sCreditQty) & "," & CStr(sDebitQty) & "," & CStr(sCreditQty) & "," & CStr(sEndQty) & ")", True) Then
                        ' As above, a failure here ends the loop over voucher keys.
                        Exit For
                    End If
                Next X
            End If

            ' This applies only to rows with both period and year-to-date movement. For example,
            ' beginQty 10, DebitQty 5 and CreditQty 3 give endQty 12.
            ExecuteAccess("update QtyBal set endQty=beginQty+DebitQty-CreditQty where DebitQty+CreditQty<>0 and YtdDebitQty+YtdCreditQty<>0", True)

        Catch ex As Exception
            ' Failures are logged in full and then reported to the user under code 04025.
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "04025", "更新管家婆数量余额表失败。", "")
        End Try


    End Sub
    ''' <summary>
    ''' For each item number, the class IDs are joined in ItemClassID order, each followed by a
    ''' comma. For example, classes 2 and 5 give '2,5,'. The result is written to balance and QtyBal
    ''' rows with that detail number. Voucher detail numbers '0' and '-1' are then cleared.
    ''' </summary>
    Private Sub UpDateKDSClsID()
        Dim sClsID As String
        Dim rsKey As DataTable
        Dim rsTmp As DataTable
        Dim strNumberID As String
        Dim X As Integer
        Dim Y As Integer

        Try
            strNumberID = String.Empty
            rsKey = SelectRecord("select distinct numberid from item where numberid<>'*'").Tables(0)
            If rsKey Is Nothing Then Exit Sub
            If rsKey.Rows.Count = 0 Then Exit Sub

            For X = 0 To rsKey.Rows.Count - 1
                sClsID = String.Empty
                strNumberID = CStr(VIsDBNulls(rsKey.Rows(X)("NumberID"), 0))
                rsTmp = SelectRecord("select * from item where numberid='" & QuoteSqlText(strNumberID) & "' Order By ItemClassID").Tables(0)
                ' A Nothing result leaves the routine, so the voucherentry cleanup is skipped.
                If rsTmp Is Nothing Then Exit Sub
                ' An empty item list ends the loop over all numbers, but the voucherentry cleanup
                ' still runs.
                If rsTmp.Rows.Count = 0 Then Exit For

                For Y = 0 To rsTmp.Rows.Count - 1
                    ' Both branches end with a comma, so a single class 7 gives '7,', the same
                    ' form as the multi-class case.
                    If rsTmp.Rows.Count > 1 Then
                        sClsID = sClsID & CStr(VIsDBNulls(rsTmp.Rows(Y)("ItemClassID"), 0)) & ","
                    Else
                        sClsID = CStr(VIsDBNulls(rsTmp.Rows(0)("ItemClassID"), 0)) & ","
                    End If
                Next Y

                '更新余额表
                ExecuteAccess("update balance set ClsID='" & QuoteSqlText(sClsID) & "' where DetailNumber='" & QuoteSqlText(strNumberID) & "' And DetailNumber<>'*'", True)
                '更新期初数量余额表
                ExecuteAccess("update QtyBal set  ClsID='" & QuoteSqlText(sClsID) & "'  where DetailNumber='" & QuoteSqlText(strNumberID) & "' And DetailNumber<>'*'", True)
            Next X
            '删除不在项目大类下的核算项目
            ExecuteAccess("Update voucherentry set DetailNumber='' where (DetailNumber='0' or DetailNumber='-1')", True)
        Catch ex As Exception
            ' Errors are logged and then shown with code 04021.
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "04021", "更新项目大类ID/核算项目ID失败。", "")
        End Try


    End Sub
    ''' <summary>
    ''' Recomputes opening and closing balances of level-one accounts for the voucher date range.
    ''' The opening balance sums the period-0 balances of every account whose ID starts with the
    ''' level-one ID. Period-0 rows are deleted only after the loop, because the sums read them.
    ''' </summary>
    Private Sub UpdatePCBalance()
        Dim AccountID As String
        Dim CurrencyID As String
        Dim sBeginbal As Double
        Dim sEndbal As Double
        Dim rs As DataTable
        Dim sDebit As Double
        Dim sCredit As Double
        Dim rsTmp As DataTable
        Dim X As Integer

        Try


            AccountID = String.Empty
            CurrencyID = String.Empty
            ' Rows with an empty currency are removed first, so they take no part in the sums.
            ExecuteAccess("delete from balance where currencyID=''", True)

            '先处理一级科目
            rs = SelectRecord("select a.* from v_balance a,V_VchDate b where a.Fstartdate=b.startdate and a.Fenddate=b.enddate and levenl=1").Tables(0)
            ' Returning here, or at the checks that follow, leaves the period-0 rows in place.
            If rs Is Nothing Then Exit Sub
            If rs.Rows.Count = 0 Then Exit Sub
            For X = 0 To rs.Rows.Count - 1
                '数据库需要字符串比较时，不能像didix那样，需要添加引号
                AccountID = CStr(VIsDBNulls(rs.Rows(X)("AccountID"), 0))
                CurrencyID = CStr(VIsDBNulls(rs.Rows(X)("CurrencyID"), 0))
                sDebit = CDbl(VIsDBNulls(rs.Rows(X)("Debit"), 1))
                sCredit = CDbl(VIsDBNulls(rs.Rows(X)("Credit"), 1))
                AccountID = Trim(AccountID)

                ' The prefix test matches the account and its children, so '1001' also matches
                ' '100101'. The sum is limited to the same currency.
                rsTmp = SelectRecord("select sum(beginbalance)as SumBegbal from v_balance where left(accountid,len('" & QuoteSqlText(AccountID) & "'))='" & QuoteSqlText(AccountID) & "' and period=0 and currencyID='" & QuoteSqlText(CurrencyID) & "'").Tables(0)
                If rsTmp Is Nothing Then Exit Sub
                If rsTmp.Rows.Count = 0 Then Exit Sub
                sBeginbal = CDbl(VIsDBNulls(rsTmp.Rows(0)("sumbegbal"), 1))
                ' For example, a summed opening of 100 with debit 50 and credit 20 gives a closing
                ' balance of 130.
                sEndbal = sBeginbal + sDebit - sCredit
                '更新期初余额
                If Not ExecuteAccess("update balance set " & "beginbalance=" & CStr(sBeginbal) & _
                                                       ",endbalance=" & CStr(sEndbal) & _
                                                       "  where  AccountID='" & QuoteSqlText(AccountID) & "'" & _
                                                       " and CurrencyID='" & QuoteSqlText(VIsDBNulls(rs.Rows(X)("CurrencyID"), 0)) & "'" & _
                                                       " and Base=" & VIsDBNulls(rs.Rows(X)("Base"), 1) & _
                                                       "  and ClsID='" & QuoteSqlText(VIsDBNulls(rs.Rows(X)("ClsID"), 0)) & "'" & _
                                                       " and DetailNumber='" & QuoteSqlText(VIsDBNulls(rs.Rows(X)("DetailNumber"), 0)) & "'" & _
                                                       " and FYear=" & VIsDBNulls(rs.Rows(X)("FYear"), 1) & _
                                                       " and Period=" & VIsDBNulls(rs.Rows(X)("Period"), 1) & _
                                                       "", True) Then Exit For
            Next X

            ' Opening rows are dropped once every level-one balance has read them.
            ExecuteAccess("delete from balance where Period=0", True)
        Catch ex As Exception
            ' Errors are logged and shown with code 04014.
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "04014", "更新余额表失败。", "")
        End Try


    End Sub
    ''' <summary>
    ''' Copies the Quantities and DetailNumber values of each Account row into fyhmc and fyhzh of
    ''' cn_Account, matched on NumberID. It does nothing when g_GetDataSQL.cn_Account is empty.
    ''' </summary>
    Private Sub updatePCcn_Account()
        Dim rs As DataTable
        Dim X As Integer

        Try
            If g_GetDataSQL.cn_Account = "" Then Exit Sub

            rs = SelectRecord("Select * from Account").Tables(0)
            If rs Is Nothing Then Exit Sub
            If rs.Rows.Count = 0 Then Exit Sub
            For X = 0 To rs.Rows.Count - 1
                ' Each value is trimmed before quoting. A row with no cn_Account match updates
                ' nothing and raises no error.
                ExecuteAccess("update cn_Account set fyhmc='" & QuoteSqlText(Trim(CStr(VIsDBNulls(rs.Rows(X)("Quantities"), 0)))) _
                            & "',fyhzh='" & QuoteSqlText(Trim(CStr(VIsDBNulls(rs.Rows(X)("DetailNumber"), 0)))) _
                            & "' where AccountID='" & QuoteSqlText(Trim(CStr(VIsDBNulls(rs.Rows(X)("NumberID"), 0)))) & "'", True)
            Next
        Catch ex As Exception
            ' Errors are only logged here, and no message is shown.
            WriteErrorLogs(ex.ToString)
        End Try


    End Sub
    ''' <summary>
    ''' For level-one, base-0 rows in the system currency, this replaces Debit and Credit with the
    ''' sums of deeper-level rows under the same ID prefix for the same year and period.
    ''' </summary>
    Private Sub UpdateUFR9Balance()
        Dim AccountID As String
        Dim CurrencyID As String
        Dim rs As DataTable
        Dim sDebit As Double
        Dim sCredit As Double
        Dim rsTmp As DataTable
        Dim Year As Integer
        Dim Period As Integer
        Dim X As Integer

        Try


            AccountID = String.Empty
            CurrencyID = String.Empty
            ' The currency comes from the glCy system parameter, so rows in other currencies are
            ' never touched.
            CurrencyID = glGetSysParam(SysParam.glCy)


            rs = SelectRecord("select a.* from v_balance a,V_VchDate b where a.Fstartdate=b.startdate and a.Fenddate=b.enddate and " & _
                              " levenl=1 and currencyID='" & QuoteSqlText(CurrencyID) & "' and base=0").Tables(0)
            If rs Is Nothing Then Exit Sub
            If rs.Rows.Count = 0 Then Exit Sub

            For X = 0 To rs.Rows.Count - 1
                '数据库需要字符串比较时，不能像didix那样，需要添加引号
                AccountID = CStr(VIsDBNulls(rs.Rows(X)("AccountID"), 0))
                Year = CInt(VIsDBNulls(rs.Rows(X)("FYear"), 1))
                Period = CInt(VIsDBNulls(rs.Rows(X)("Period"), 1))
                AccountID = Trim(AccountID)

                ' Only rows with levenl above 1 are summed, so the level-one row's own figures are
                ' excluded.
                rsTmp = SelectRecord("SELECT sum(Debit) as SumDebit,sum(Credit)as SumCredit from v_balance where " & "currencyid='" & QuoteSqlText(CurrencyID) & "'" & _
                                     " and left(accountid,len('" & QuoteSqlText(AccountID) & "'))='" & QuoteSqlText(AccountID) & _
                                     "' and Fyear=" & CStr(Year) & " and period=" & CStr(Period) & _
                                     " and levenl>1 and base=0").Tables(0)
                If rsTmp Is Nothing Then Exit Sub
                If rsTmp.Rows.Count = 0 Then Exit Sub
                sDebit = CDbl(VIsDBNulls(rsTmp.Rows(0)("SumDebit"), 1))
                sCredit = CDbl(VIsDBNulls(rsTmp.Rows(0)("SumCredit"), 1))
                ' And evaluates both sides, and the update happens only when both sums are
                ' non-zero. A period with debit movement only keeps its existing figures.
                If sDebit <> 0 And sCredit <> 0 Then
                    '更新期初余额
                    If Not ExecuteAccess("update balance set " & "Debit=" & CStr(sDebit) & _
                                                           ",Credit=" & CStr(sCredit) & _
                                                           "  where  AccountID='" & QuoteSqlText(AccountID) & "'" & _
                                                           " and CurrencyID='" & QuoteSqlText(CurrencyID) & "' and Base=0 " & _
                                                           " and ClsID='" & QuoteSqlText(VIsDBNulls(rs.Rows(X)("ClsID"), 0)) & "'" & _
                                                           " and DetailNumber='" & QuoteSqlText(VIsDBNulls(rs.Rows(X)("DetailNumber"), 0)) & "'" & _
                                                           " and FYear=" & CStr(Year) & _
                                                           " and Period=" & CStr(Period) & _
                                                           "", True) Then
                        ' A failed update ends the loop over the remaining level-one rows.
                        Exit For
                    End If
                End If
            Next X

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            ' Errors are logged and shown with code 04015.
            MsgShow(ex, "04015", "更新余额表失败。", "")
        End Try


    End Sub

    ''' <summary>
    ''' Imports items from the SQL Server database. The table for each type is named after the
    ''' type's 名称 followed by '核算'.
    ''' </summary>
    Private Sub InsertLCItems()

        Dim rs As DataTable
        Dim rsTmp As DataTable
        Dim cSourceTable As String
        Dim X As Integer
        Dim Y As Integer

        Try
            cSourceTable = String.Empty
            ' GetSelectRecord reads from DBSysAcc, so this must be set before the first query.
            DBSysAcc = ConnSQL.StrDB
            '核算类型
            rsTmp = GetSelectRecord(DataBaseType.SQL, "select * from [核算类型]").Tables(0)
            If rsTmp Is Nothing Then Exit Sub
            If rsTmp.Rows.Count = 0 Then Exit Sub

            For X = 0 To rsTmp.Rows.Count - 1
                ' Because the suffix is always appended, the name is never empty.
                cSourceTable = CStr(VIsDBNulls(rsTmp.Rows(X)("名称"), 0)) & "核算"
                If cSourceTable <> "" Then
                    '先判断是否有表
                    rs = GetSelectRecord(DataBaseType.SQL, "select * from sysobjects  where  Upper(name)='" & QuoteSqlText(cSourceTable) & "'").Tables(0)
                    If rs Is Nothing Then Exit Sub
                    If rs.Rows.Count = 0 Then Continue For

                    rs = GetSelectRecord(DataBaseType.SQL, "select * from " & QuoteSqlName(cSourceTable)).Tables(0)
                    If rs Is Nothing Then Exit Sub
                    If rs.Rows.Count = 0 Then Continue For

                    For Y = 0 To rs.Rows.Count - 1
                        ' The third value is built in the target database by concatenation. For
                        ' example, row code '01' under type code '5' gives 'I015'.
                        If Not ExecuteAccess("insert into item values('" & QuoteSqlText(rs.Rows(Y)("科目代码")) & "'" & ",'I','I'+'" & QuoteSqlText(rs.Rows(Y)("科目代码")) _
                                             & "'+'" & QuoteSqlText(rsTmp.Rows(X)("科目代码")) & "','" & QuoteSqlText(rs.Rows(Y)("科目名称")) & "','',0)", True) Then
                            ' Exit For leaves only the row loop, and the next type is still
                            ' imported.
                            Exit For
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            ' Errors are only logged.
            WriteErrorLogs(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Imports items listed in fitem. Tags 3 and 35 read from SQL Server through DBSysAcc; any
    ''' other tag reads the Access file at FilePath.dbFilePath through SysAccPath.
    ''' </summary>
    Private Sub InsertUFItems(ByVal mSofttag As Integer)


        Dim rs As DataTable
        Dim rsTmp As DataTable
        Dim cSourceTable As String
        Dim X As Integer
        Dim Y As Integer

        Try
            cSourceTable = String.Empty
            If mSofttag = 3 Or mSofttag = 35 Then
                DBSysAcc = ConnSQL.StrDB
                '核算类型
                rsTmp = GetSelectRecord(DataBaseType.SQL, "select * from fitem").Tables(0)
            Else
                SysAccPath = FilePath.dbFilePath
                rsTmp = GetSelectRecord(DataBaseType.Access, "select * from fitem").Tables(0)
            End If
            If rsTmp Is Nothing Then Exit Sub
            If rsTmp.Rows.Count = 0 Then Exit Sub

            For X = 0 To rsTmp.Rows.Count - 1
                ' An empty ctable skips that class entirely.
                cSourceTable = CStr(VIsDBNulls(rsTmp.Rows(X)("ctable"), 0))
                If cSourceTable <> "" Then
                    If mSofttag = 3 Or mSofttag = 35 Then
                        '先判断是否有表
                        rs = GetSelectRecord(DataBaseType.SQL, "select * from sysobjects  where  Upper(name)='" & QuoteSqlText(cSourceTable) & "'").Tables(0)
                        If rs Is Nothing Then Exit Sub
                        If rs.Rows.Count = 0 Then Continue For
                        rs = GetSelectRecord(DataBaseType.SQL, "select * from " & QuoteSqlName(cSourceTable)).Tables(0)

                    Else
                        ' On the Access path, a table rejected by JudgeVerTable is skipped and
                        ' the next class is imported.
                        If Not JudgeVerTable(SysAccPath, cSourceTable) Then Continue For
                        rs = GetSelectRecord(DataBaseType.Access, "select * from " & QuoteSqlName(cSourceTable)).Tables(0)

                    End If
                    ' A Nothing result from either source ends the whole import, not just this
                    ' class.
                    If rs Is Nothing Then Exit Sub
                    If rs.Rows.Count = 0 Then Continue For

                    For Y = 0 To rs.Rows.Count - 1
                        ' For example, citemcode 'P1' in class '02' gives the code 'IP102', stored
                        ' beside i_id and citemname.
                        If Not ExecuteAccess("insert into item values('" & QuoteSqlText(rs.Rows(Y)("i_id")) & "'" & ",'I','I'+'" & QuoteSqlText(rs.Rows(Y)("citemcode")) _
                                             & "'+'" & QuoteSqlText(rsTmp.Rows(X)("citem_class")) & "','" & QuoteSqlText(rs.Rows(Y)("citemname")) & "','',0)", True) Then
                            ' Only the current class stops; later classes are still imported.
                            Exit For
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            ' Errors are logged and shown with code 04019.
            MsgShow(ex, "04019", "更新用友U8项目失败。", "")
        End Try

    End Sub

    ''' <summary>
    ''' Doubles each single quote, so "a'b" becomes "a''b". Nothing and DBNull.Value both convert to
    ''' an empty string.
    ''' </summary>
    Private Function QuoteSqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Wraps the name in brackets and doubles any closing bracket, so "a]b" becomes "[a]]b]". A
    ''' Nothing name throws.
    ''' </summary>
    Private Function QuoteSqlName(ByVal name As String) As String
        Return "[" & name.Replace("]", "]]") & "]"
    End Function


End Module
