' Moves auxiliary-accounting data into the Access target and rebuilds its balances from vouchers.
' InsertItemsToA9CW copies each category and its items into ItemClass and item, then appends a
' trailing comma to every real detailnumber in balance, qtybal and voucherentry.
' UpDateFoundercyQtyBal matches voucher detail numbers with the pattern "detail,".
' InsertDetailToBalance strips that last character from balance and from grouped voucher detail
' numbers before matching. Every statement is built as a string, with text values passed through
' EscapeSqlLiteral.
Imports System.Data.OleDb
Imports dtsXML
Imports Microsoft.Win32
Imports ADODB

Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Imports CalteTix
Imports CalteTix.db
Imports CalteTix.RenriVo


Partial Module ModDTS

#Region "插入收发项目到辅助核算（注意插入的顺序）"
    ''' <summary>
    ''' mSofttag 27 reads the source tables through the Access connection; any other value reads
    ''' them through SQL Server. The category table gives one row per category, and each category's
    ''' items come from a table named after its LBBH code. Errors are only logged, so a failed run
    ''' can leave some categories inserted.
    ''' </summary>
    Private Sub InsertItemsToA9CW(ByVal mSofttag As Integer)
        Try
            Dim dttLB As DataTable
            Dim dttMX As DataTable
            Dim sLBBH As String = String.Empty 'lb
            Dim i As Integer
            Dim j As Integer
            Dim m As Integer

            If mSofttag = 27 Then
                dttLB = GetSelectRecord(DataBaseType.Access, "SELECT * FROM " & gChangeZT.ChangeZTdb & "_HSXMLB").Tables(0)
            Else
                dttLB = GetSelectRecord(DataBaseType.SQL, "SELECT * FROM " & gChangeZT.ChangeZTdb & "_HSXMLB").Tables(0)
            End If
            If dttLB Is Nothing Then Exit Sub
            If dttLB.Rows.Count > 0 Then
                ' The loop index j becomes the ItemClass ID, and the same j is written into each
                ' item row to link it to its category.
                For j = 0 To dttLB.Rows.Count - 1
                    sLBBH = VIsDBNulls(dttLB.Rows(j).Item("LBBH"), 0)
                    ExecuteAccess("insert into ItemClass values(" & j & ",'" & EscapeSqlLiteral(sLBBH) & "','" & EscapeSqlLiteral(VIsDBNulls(dttLB.Rows(j).Item("LBMC"), 0)) & "')", True)
                    If mSofttag = 27 Then
                        dttMX = GetSelectRecord(DataBaseType.Access, "SELECT * FROM " & gChangeZT.ChangeZTdb & "_HSXMMX" & sLBBH).Tables(0)
                    Else
                        dttMX = GetSelectRecord(DataBaseType.SQL, "SELECT * FROM " & gChangeZT.ChangeZTdb & "_HSXMMX" & sLBBH).Tables(0)

                    End If
                    ' A missing item table ends the category loop, but the comma-appending updates
                    ' after the loop still run.
                    If dttMX Is Nothing Then Exit For
                    If dttMX.Rows.Count > 0 Then
                        For m = 0 To dttMX.Rows.Count - 1
                            ' The third value is joined by Access itself, so category "01" and
                            ' item "005" are stored as "01:005".
                            ExecuteAccess("insert into item values('" & EscapeSqlLiteral(dttMX.Rows(m).Item("MXBH")) & "'," & j & ",'" & EscapeSqlLiteral(sLBBH) & "'+':'+'" & EscapeSqlLiteral(dttMX.Rows(m).Item("MXBH")) & "','" & EscapeSqlLiteral(dttMX.Rows(m).Item("MXMC")) & "','',0)", True)
                        Next
                    End If
                Next
            End If
            ' Each real detail number gets a trailing comma, while "*" rows are left alone.
            ' Running this twice would add a second comma.
            ExecuteAccess("update balance set detailnumber=detailnumber+',' where detailnumber<>'*'", True)
            ExecuteAccess("update qtybal set detailnumber=detailnumber+',' where detailnumber<>'*'", True)
            ' Voucher entries that are null or empty are skipped through iif(isnull(...)), so only
            ' entries with a detail number get the comma.
            ExecuteAccess("update voucherentry set detailnumber=detailnumber+',' where iif(isnull(detailnumber),'',detailnumber)<>''", True)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Doubles single quotes so text can sit inside a quoted literal; for example, O'Neil becomes
    ''' O''Neil. Convert.ToString turns Nothing or DBNull into an empty string.
    ''' </summary>
    Private Function EscapeSqlLiteral(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Recomputes quantity movements of the system-parameter year from v_Voucher for periods 1 to
    ''' 12, row by row. Only period 1 also writes year-to-date and ending quantities.
    ''' </summary>
    Private Sub UpDateFoundercyQtyBal()
        Try
            Dim dttQtyBal As DataTable  '数量表
            Dim dttQtyBal1 As DataTable
            Dim i As Integer
            Dim j As Integer
            Dim sAccountID As String
            Dim dBeginQty As Double
            Dim dEndQty As Double
            Dim dYtdDebitQty As Double
            Dim dYtdCreditQty As Double
            Dim dDebitQty As Double
            Dim dCreditQty As Double
            Dim sCurrencyID As String
            Dim sDetailNumber As String
            Dim iYear As Integer
            iYear = CInt(glGetSysParam(SysParam.glYear))
            ' Flips the sign of the opening quantity for accounts whose dc is '-1'. This runs once
            ' before the loop, so calling the method again flips the values back.
            ExecuteAccess("update qtybal set Beginqty=-Beginqty where AccountID in(select numberid from account where dc='-1')", True)
            For i = 1 To 12
                ' If a period has no qtybal rows, the whole method exits, so later periods are not
                ' processed either.
                dttQtyBal = SelectRecord("select * from qtybal where fyear=" & iYear & " and period=" & i & "").Tables(0)
                If dttQtyBal Is Nothing Then Exit Sub
                If dttQtyBal.Rows.Count = 0 Then Exit Sub
                For j = 0 To dttQtyBal.Rows.Count - 1
                    dBeginQty = VIsDBNulls(dttQtyBal.Rows(j).Item("Beginqty"), 1)
                    sAccountID = VIsDBNulls(dttQtyBal.Rows(j).Item("AccountID"), 0)
                    sCurrencyID = VIsDBNulls(dttQtyBal.Rows(j).Item("CurrencyID"), 0)
                    sDetailNumber = VIsDBNulls(dttQtyBal.Rows(j).Item("DetailNumber"), 0)
                    ' Summary rows, marked by Utility.idsDummy, total every voucher of the
                    ' account. Detail rows only total vouchers whose DetailNumber contains the
                    ' detail code followed by a comma.
                    If sDetailNumber = Utility.idsDummy Then '过滤汇总行
                        ' Quantity counts as debit when DebitTotal is nonzero and as credit when
                        ' CreditTotal is nonzero.
                        dttQtyBal1 = SelectRecord("select sum(iif(DebitTotal<>0,Quantity,0)) as sDebitQty,sum(iif(CreditTotal<>0,Quantity,0))as sCreditQty from v_Voucher where Fyear=" & iYear & " and period=" & i & "   and AccountID='" & EscapeSqlLiteral(sAccountID) & "'").Tables(0)
                    Else
                        dttQtyBal1 = SelectRecord("select sum(iif(DebitTotal<>0,Quantity,0)) as sDebitQty,sum(iif(CreditTotal<>0,Quantity,0))as sCreditQty from v_Voucher where Fyear=" & iYear & " and period=" & i & "   and AccountID='" & EscapeSqlLiteral(sAccountID) & "' and DetailNumber like '%" & EscapeSqlLiteral(sDetailNumber) & ",%'").Tables(0)
                    End If
                    If dttQtyBal1 Is Nothing Then Exit Sub
                    If dttQtyBal1.Rows.Count = 0 Then Exit Sub
                    dDebitQty = VIsDBNulls(dttQtyBal1.Rows(0).Item("sDebitQty"), 1)
                    dCreditQty = VIsDBNulls(dttQtyBal1.Rows(0).Item("sCreditQty"), 1)
                    ' For example, an opening quantity of 10 with debit 5 and credit 3 gives 12.
                    dEndQty = dBeginQty + dDebitQty - dCreditQty
                    If i = 1 Then '一月
                        ' The update key repeats the source row's AccountID, CurrencyID, ClsID,
                        ' DetailNumber, year and period, so only that row changes.
                        ExecuteAccess("Update qtybal set Debitqty=" & dDebitQty & ",Creditqty=" & dCreditQty & ",YtdDebitqty=" & dDebitQty & ",YtdCreditqty=" & dCreditQty & ",Endqty=" & dEndQty & " where " & " AccountID='" & EscapeSqlLiteral(sAccountID) & "' and CurrencyID='" & EscapeSqlLiteral(sCurrencyID) & "' and ClsID='" & EscapeSqlLiteral(VIsDBNulls(dttQtyBal.Rows(j).Item("ClsID"), 0)) & "' and DetailNumber='" & EscapeSqlLiteral(VIsDBNulls(dttQtyBal.Rows(j).Item("DetailNumber"), 0)) & "'" & " and FYear=" & iYear & " and Period=1", True)
                    Else
                        ExecuteAccess("Update qtybal set Debitqty=" & dDebitQty & ",Creditqty=" & dCreditQty & " where AccountID='" & EscapeSqlLiteral(sAccountID) & "' and CurrencyID='" & EscapeSqlLiteral(sCurrencyID) & "'  and ClsID='" & EscapeSqlLiteral(VIsDBNulls(dttQtyBal.Rows(j).Item("ClsID"), 0)) & "' and DetailNumber='" & EscapeSqlLiteral(VIsDBNulls(dttQtyBal.Rows(j).Item("DetailNumber"), 0)) & "'" & " and FYear=" & iYear & " and Period=" & i & "", True)
                    End If
                Next
            Next
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "04027", "更新方正春元数量余额表失败。", "")
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds amount balances per account, detail, currency, year and period from grouped voucher
    ''' totals. It updates matching balance rows or inserts new ones, then fills any missing ending
    ''' balances.
    ''' </summary>
    Private Sub InsertDetailToBalance()
        Try
            Dim dblBeginBalance As Double
            Dim dblDebitTotal As Double
            Dim dblCreditTotal As Double
            Dim dblEndBalance As Double

            ' Cuts the last character from clsid and detailnumber on non-"*" rows, which removes
            ' the comma added during item import. This runs before matching, so balance keys lack
            ' the comma.
            ExecuteAccess("update balance set clsid=left(clsid,len(clsid)-1),detailnumber=left(detailnumber,len(detailnumber)-1) where clsid<>'*' and detailnumber<>'*'", True)
            Dim dttGL As DataTable
            Dim dttGL1 As DataTable
            Dim i As Integer
            Dim j As Integer
            Dim sAccountId As String
            Dim sCurrencyId As String
            Dim sDetailNumber As String
            dttGL = SelectRecord("SELECT sum(DebitTotal)as sDebitTotal,sum(CreditTotal)as sCreditTotal,Currencyid,DetailNumber,AccountID,Fyear,Period from v_voucher where detailnumber<>''   group by AccountID,Fyear,Period,DetailNumber,Currencyid").Tables(0)
            If dttGL Is Nothing Then Exit Sub
            If dttGL.Rows.Count > 0 Then
                For i = 0 To dttGL.Rows.Count - 1
                    sAccountId = VIsDBNulls(dttGL.Rows(i).Item("AccountID"), 0)
                    sCurrencyId = VIsDBNulls(dttGL.Rows(i).Item("CurrencyID"), 0)
                    sDetailNumber = VIsDBNulls(dttGL.Rows(i).Item("DetailNumber"), 0)
                    ' Voucher detail numbers keep their trailing comma, so it is removed to match
                    ' the trimmed balance keys; for example, "01:005," becomes "01:005".
                    If Trim(sDetailNumber) <> "" Then
                        If Right(sDetailNumber, 1) = "," Then
                            sDetailNumber = Left(sDetailNumber, Len(sDetailNumber) - 1)
                        End If
                    End If
                    dttGL1 = SelectRecord("SELECT accountid,clsid,detailnumber,fyear,period,beginbalance from balance where Currencyid='" & EscapeSqlLiteral(sCurrencyId) & "' and accountid='" & EscapeSqlLiteral(sAccountId) & "' and DetailNumber='" & EscapeSqlLiteral(sDetailNumber) & "' and fyear=" & VIsDBNulls(dttGL.Rows(i).Item("fyear"), 1) & " and period=" & VIsDBNulls(dttGL.Rows(i).Item("period"), 1)).Tables(0)
                    If dttGL1 Is Nothing Then Exit Sub
                    ' The opening balance is used only when exactly one balance row matches; zero
                    ' rows or several rows give 0.
                    If dttGL1.Rows.Count = 1 Then
                        dblBeginBalance = VIsDBNulls(dttGL1.Rows(0).Item("beginbalance"), 1)
                    Else
                        dblBeginBalance = 0
                    End If
                    dblDebitTotal = VIsDBNulls(dttGL.Rows(i).Item("sDebitTotal"), 1) '合法借方
                    dblCreditTotal = VIsDBNulls(dttGL.Rows(i).Item("sCreditTotal"), 1)   '合法贷方
                    ' For example, an opening balance of 100 with debits 40 and credits 15 gives
                    ' 125.
                    dblEndBalance = dblBeginBalance + dblDebitTotal - dblCreditTotal    '合法期末
                    Dim dttBalance As DataTable = SelectRecord("select  * from balance where fyear=" & VIsDBNulls(dttGL.Rows(i).Item("fyear"), 1) & " and period=" & VIsDBNulls(dttGL.Rows(i).Item("period"), 1) & " and DetailNumber='" & EscapeSqlLiteral(sDetailNumber) & "' and AccountID='" & EscapeSqlLiteral(sAccountId) & "' and currencyid='" & EscapeSqlLiteral(sCurrencyId) & "'").Tables(0)
                    If dttBalance Is Nothing Then Exit Sub
                    If dttBalance.Rows.Count > 0 Then
                        For j = 0 To dttBalance.Rows.Count - 1
                            ' The period totals are also written as year-to-date. A failed update
                            ' stops the loop over the remaining voucher groups.
                            If Not ExecuteAccess("update balance set debit=" & dblDebitTotal & ",credit=" & dblCreditTotal & ",ytddebit=" & dblDebitTotal & ",ytdcredit=" & dblCreditTotal & ",endbalance=" & dblEndBalance & " where AccountID='" & EscapeSqlLiteral(sAccountId) & "' and CurrencyID='" & EscapeSqlLiteral(VIsDBNulls(dttBalance.Rows(j).Item("CurrencyID"), 0)) & "' and Base=" & VIsDBNulls(dttBalance.Rows(j).Item("Base"), 1) & "  and ClsID='" & EscapeSqlLiteral(VIsDBNulls(dttBalance.Rows(j).Item("ClsID"), 0)) & "' and DetailNumber='" & EscapeSqlLiteral(VIsDBNulls(dttBalance.Rows(j).Item("DetailNumber"), 0)) & "'" & " and FYear=" & VIsDBNulls(dttBalance.Rows(j).Item("FYear"), 1) & " and Period=" & VIsDBNulls(dttBalance.Rows(j).Item("Period"), 1) & "", True) Then Exit For
                        Next
                    Else
                        ' When there is no balance row, a row for the voucher's own currency is
                        ' inserted unless that currency is already idsDummy. A second row with
                        ' currency idsDummy is then always inserted. Both rows take clsid from the
                        ' first character of the detail number and base 0.
                        If Not sCurrencyId = Utility.idsDummy Then
                            ' The values are positional: account, class, detail, currency, base,
                            ' year, period, opening, debit, credit, year-to-date debit,
                            ' year-to-date credit, ending. Their order must match the balance
                            ' table's columns.
                            If Not ExecuteAccess("insert into balance values('" & EscapeSqlLiteral(sAccountId) & "','" & EscapeSqlLiteral(Left(sDetailNumber, 1)) & "','" & EscapeSqlLiteral(sDetailNumber) & "','" & EscapeSqlLiteral(sCurrencyId) & "'" & ",0," & VIsDBNulls(dttGL.Rows(i).Item("fyear"), 1) & "," & VIsDBNulls(dttGL.Rows(i).Item("period"), 1) & "," & dblBeginBalance & "," & dblDebitTotal & "," & dblCreditTotal & "," & dblDebitTotal & "," & dblCreditTotal & "," & dblEndBalance & ")", True) Then Exit For
                        End If
                        If Not ExecuteAccess("insert into balance values('" & EscapeSqlLiteral(sAccountId) & "','" & EscapeSqlLiteral(Left(sDetailNumber, 1)) & "','" & EscapeSqlLiteral(sDetailNumber) & "','" & Utility.idsDummy & "'" & ",0," & VIsDBNulls(dttGL.Rows(i).Item("fyear"), 1) & "," & VIsDBNulls(dttGL.Rows(i).Item("period"), 1) & "," & dblBeginBalance & "," & dblDebitTotal & "," & dblCreditTotal & "," & dblDebitTotal & "," & dblCreditTotal & "," & dblEndBalance & ")", True) Then Exit For
                    End If
                Next
            End If
            ' Rows left with a nonzero opening balance and a zero ending balance get the ending
            ' balance recomputed from their own debit and credit.
            ExecuteAccess("update balance set endbalance=beginbalance+Debit-Credit where beginbalance<>0 and endbalance=0", True)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "04024", "更新管家婆余额表失败。", "")
        End Try
    End Sub


End Module
