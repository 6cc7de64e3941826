' Exports a DataTable of ledger data to an .xls workbook through the Jet OLE DB provider, which
' treats each worksheet as a database table. SaveToExcel first chooses, for each report kind, a
' sheet name stamped with the time and two parallel lists: pipe-separated header captions and
' comma-separated value keys. It then asks the user for a target file and seeds it from a blank
' template. Next it builds one CREATE TABLE statement and one INSERT per DataTable row as text,
' and hands the whole batch to ExecuteNonQuerys. Several ledgers carry totals from row to row in
' GLApp fields and in g_DataV, so rows must arrive in report order.
Imports System.IO

Module mdlExcel
    ''' <summary>
    ''' Report kinds the export knows. Each value selects its own sheet-name prefix, header list and
    ''' value rules in SaveToExcel. BankJnl and CashJnl share one branch in both places, so they
    ''' produce identical layouts.
    ''' </summary>
    Enum FTypes
        Vch
        Gen
        SubLdg
        AcctBal
        QtySLdg
        BankJnl
        CashJnl
        MCLdg
    End Enum
    ''' <summary>
    ''' _FieldName holds the pipe-separated header captions, _FValue the comma-separated keys that
    ''' say how each column's value is produced, and _TableName the sheet name. The two lists must
    ''' have the same number of entries so the column list and the VALUES list of each INSERT line
    ''' up. They are module-level and keep their content between calls. When a report kind's mode
    ''' test matches no branch, the lists left by the previous export stay in place.
    ''' </summary>
    Private _FieldName As String = ""
    Private _FValue As String = ""
    Private _TableName As String = ""
    ''' <summary>
    ''' _dt is the report data and _types picks the layout. _tFind is read only for Gen, where entry
    ''' i's CurrRow tells which summary row row i is, so it needs at least as many entries as _dt
    ''' has rows. _iCyMode is compared with glTypeAllCy, glTypeBaseCy and glTypeForCy to choose
    ''' base-only or foreign-plus-base columns. _MCLName and _mMCLCol are read only for MCLdg. The
    ''' outcome is reported to the user by message boxes, not returned.
    ''' </summary>
    Public Sub SaveToExcel(ByVal _dt As DataTable, ByVal _types As FTypes, Optional ByVal _tFind() As tpFindStruct = Nothing, Optional ByVal _iCyMode As Integer = 0, Optional ByVal _MCLName As String = "", Optional ByVal _mMCLCol As String = "")
        ' A Nothing table stops before any dialog opens. A table with zero rows passes this check
        ' and produces a sheet holding only the header row, because the insert loop then never
        ' runs.
        If _dt Is Nothing Then MessageBox.Show("没有可引出的数据。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
        Dim oE As SaveFileDialog
        Dim sExcelWB As String
        Dim ConnStr As String
        Dim sStr As String
        Dim sPath As String
        Dim iAdd As Integer
        Dim i As Integer, iCol As Integer, iFind As Integer
        Dim oCnn As OleDb.OleDbConnection = Nothing
        ' p holds the split header captions. v holds the split value keys, and index m in v
        ' belongs to the same column as index m in p.
        Dim p() As String '插入记录的字段
        Dim v() As String '对应的字段值
        Dim sFValue As String
        Dim m As Integer
        Dim cCmd As Collection, sSql As String
        Dim p1 As Integer
        Dim sGroupNameNumber As String, sAcctNum As String, days As Integer, sSecondType As String
        Dim dblBegCrBal As Double, dblEndCrBal As Double, dblytdDebit As Double, dblytdCredit As Double
        Dim dblBegDeBalFor As Double, dblBegCrBalFor As Double, dblDeBalFor As Double, dblCrBalFor As Double
        Dim dblytddebalFor As Double, dblytdcrbalFor As Double, dblEndDeBalFor As Double, dblEndCrBalFor As Double
        ' These running holders are procedure-level, not per row. dblBegQty and dblBegBal in
        ' particular are set on row 0 and keep changing across later rows of the quantity ledger.
        Dim dblBegQty As Double, dblBegBal As Double
        Dim dblFBegDebit As Double, dblFBegCredit As Double, dblFBegDebitFor As Double, dblFBegCreditFor As Double
        Dim dblColDeBal As Double, dblColCrBal As Double, dblEndBal As Double, dblSumD As Double, dblSumC As Double
        '创建表名
        Dim sNowString As Date
        ' The stamp is ten digits: month, day, hour, minute and second. It is appended to the
        ' sheet name so that exports into the same workbook at different seconds get different
        ' sheet names. The same variable later holds the template path.
        sNowString = Now
        sExcelWB = sNowString.ToString("MMddHHmmss")
        ' Each case sets the sheet-name prefix and the two parallel lists. A key in _FValue is
        ' either a real column name of _dt, read through a Case Else branch, or a name that the
        ' insert loop intercepts and computes. Renaming a DataTable column or a key here therefore
        ' needs the matching Case changed too.
        Select Case _types
            Case FTypes.Vch
                _TableName = "序时簿" & sExcelWB
                ' Nineteen captions pair with nineteen keys. Keys other than CurrencyID,
                ' groupnamenumber, AcctFullName and the three amounts are copied as quoted text
                ' from the DataTable column of the same name. _dt must therefore carry period,
                ' dtdate, Preparer, Quantity and the rest under exactly these names, plus
                ' groupname and groupnumber.
                _FieldName = "期间|日期|凭证字号|摘要|科目代码|科目名称|币别|汇率|原币金额|借方金额|贷方金额|制单人|审核人|过账人|结算方式|结算号|数量|单价|附件数"
                _FValue = "period,dtdate,groupnamenumber,Explanation,AccountID,AcctFullName,CurrencyID,ExchangeRate,AmountFor,DebitTotal,CreditTotal,Preparer,Checker,Poster,SettleType,SettleNo,Quantity,UnitPrice,Attachments"
            Case FTypes.Gen
                _TableName = "总账" & sExcelWB
                ' The all-currency and base-currency modes share one twelve-column layout.
                ' Foreign-currency mode adds base-currency debit, credit and balance columns
                ' (DebitB, CreditB, BeginBalanceB), which are filled from GLApp fields rather than
                ' from _dt. BeginBalance is the key for the balance column on every summary row,
                ' although the later summary rows write the ending balance into it.
                If _iCyMode = glTypeAllCy Or _iCyMode = glTypeBaseCy Then
                    _FieldName = "核算币别|科目代码|科目名称|年|月|日|凭证字号|摘要|借方|贷方|方向|余额"
                    _FValue = "CurrencyID,AccountID,FullName,FYear,Period,FDay,groupnamenumber,Explanation,Debit,Credit,DC,BeginBalance"
                ElseIf _iCyMode = glTypeForCy Then
                    _FieldName = "核算币别|科目代码|科目名称|年|月|日|凭证字号|摘要|原币借方|本位币借方|原币贷方|本位币贷方|方向|原币余额|本位币余额"
                    _FValue = "CurrencyID,AccountID,FullName,FYear,Period,FDay,groupnamenumber,Explanation,Debit,DebitB,Credit,CreditB,DC,BeginBalance,BeginBalanceB"
                End If
            Case FTypes.SubLdg
                _TableName = "明细账" & sExcelWB
                ' Both layouts start with AccountID, which the insert loop turns into account text
                ' rather than the raw code. In foreign mode the captions run foreign debit, base
                ' debit, foreign credit, base credit, with keys DebitTotal, Debitfor, CreditTotal
                ' and Creditfor in that order. The insert loop writes the foreign amount into the
                ' DebitTotal slot and the row's DebitTotal column into the Debitfor slot to match
                ' these captions.
                If _iCyMode = glTypeAllCy Or _iCyMode = glTypeBaseCy Then
                    _FieldName = "科目|核算币别|日期|凭证字号|摘要|对方科目|借方金额|贷方金额|方向|余额"
                    _FValue = "AccountID,CurrencyID,dtdate,groupnamenumber,Explanation,AccountID2,DebitTotal,CreditTotal,DC,FEndBal"
                ElseIf _iCyMode = glTypeForCy Then
                    _FieldName = "科目|核算币别|日期|凭证字号|摘要|对方科目|汇率|原币借方|本位币借方|原币贷方|本位币贷方|方向|原币余额|本位币余额"
                    _FValue = "AccountID,CurrencyID,dtdate,groupnamenumber,Explanation,AccountID2,ExchangeRate,DebitTotal,Debitfor,CreditTotal,Creditfor,DC,FEndBal,FEndBalFor"
                End If
            Case FTypes.AcctBal
                _TableName = "科目余额表" & sExcelWB
                ' Foreign mode pairs every balance with a foreign and a base column, twenty
                ' columns in all; otherwise there are twelve. Every caption after the account name
                ' contains 借方 or 贷方, so all balance columns are created numeric. 期间 becomes a text
                ' column and receives a year.period string.
                If _iCyMode = glTypeForCy Then
                    _FieldName = "核算币别|期间|科目代码|科目名称|原币借方期初余额|本位币借方期初余额|原币贷方期初余额|本位币贷方期初余额|原币借方本期发生额|本位币借方本期发生额|原币贷方本期发生额|本位币贷方本期发生额|原币借方本年累计发生额|本位币借方本年累计发生额|原币贷方本年累计发生额|本位币贷方本年累计发生额|原币借方期末余额|本位币借方期末余额|原币贷方期末余额|本位币贷方期末余额"
                    _FValue = "CurrencyID,Period,AccountID,FullName,BegDeBalFor,BegDeBal,BegCrBalFor,BegCrBal,DeBalFor,DeBal,CrBalFor,CrBal,ytddebalFor,ytddebal,ytdcrbalFor,ytdcrbal,EndDeBalFor,EndDeBal,EndCrBalFor,EndCrBal"
                Else
                    _FieldName = "核算币别|期间|科目代码|科目名称|借方期初余额|贷方期初余额|借方本期发生额|贷方本期发生额|借方本年累计发生额|贷方本年累计发生额|借方期末余额|贷方期末余额"
                    _FValue = "CurrencyID,Period,AccountID,FullName,BegDeBal,BegCrBal,DeBal,CrBal,ytddebal,ytdcrbal,EndDeBal,EndCrBal"
                End If
            Case FTypes.QtySLdg
                _TableName = "数量金额明细账" & sExcelWB
                ' Fifteen columns. The captions for account name, unit, date, voucher and
                ' explanation, and 方向, become text. Every quantity, price and amount caption
                ' contains 借方, 贷方 or 余额 and is created numeric. The balance quantity, price and
                ' amount are not read from _dt; the insert loop carries them forward row by row.
                _FieldName = "科目名称|计量单位|日期|凭证字号|摘要|借方数量|借方单价|借方金额|贷方数量|贷方单价|贷方金额|方向|余额数量|余额单价|余额金额"
                _FValue = "AcctName,Unit,DtDate,groupnamenumber,Explanation,DeQty,DePrice,Debit,CrQty,CrPrice,Credit,DC,BalQty,BalPrice,Balance"
            Case FTypes.BankJnl, FTypes.CashJnl
                _TableName = "日记账" & sExcelWB
                ' In foreign mode, captions 原币借方 and 本位币借方 carry keys DebitTotal and Debitfor, and
                ' 原币余额 and 本位币余额 carry FEndBal and FEndBalFor. The insert loop fills DebitTotal
                ' from AmountFor or the saved Debitfor totals, and Debitfor from the DebitTotal
                ' column. FEndBal and FEndBalFor likewise take each other's source columns.
                If _iCyMode = glTypeForCy Then
                    _FieldName = "科目|核算币别|日期|凭证字号|摘要|对方科目|结算方式|结算号|汇率|原币金额|原币借方|本位币借方|原币贷方|本位币贷方|方向|原币余额|本位币余额"
                    _FValue = "AccountID,CurrencyID,dtdate,groupnamenumber,Explanation,AccountID2,SettleType,SettleNo,ExchangeRate,AmountFor,DebitTotal,Debitfor,CreditTotal,Creditfor,DC,FEndBal,FEndBalFor"
                Else
                    _FieldName = "科目|核算币别|日期|凭证字号|摘要|对方科目|结算方式|结算号|汇率|原币金额|借方金额|贷方金额|方向|余额"
                    _FValue = "AccountID,CurrencyID,dtdate,groupnamenumber,Explanation,AccountID2,SettleType,SettleNo,ExchangeRate,AmountFor,DebitTotal,CreditTotal,DC,FEndBal"
                End If
            Case FTypes.MCLdg
                _TableName = "多栏式明细账" & sExcelWB
                ' Nine fixed captions are followed by _MCLName, which is expected to hold
                ' pipe-separated captions ending in a pipe, because the last character of the
                ' joined string is cut off below. For example 'A|B|' gives '...|余额|A|B'. With an
                ' empty _MCLName the cut removes the pipe after 余额 instead.
                _FieldName = "账簿名称|核算币别|日期|凭证字号|摘要|借方金额|贷方金额|方向|余额|" & _MCLName
                sPath = ""
                ' _mMCLCol is a comma list. Item 0 is written as the ledger name, items 1 and 2
                ' are column counts whose sum is the number of FCol keys, and items 3 and 4 are
                ' floor values used on the year-to-date row. For '名,2,3,...' iAdd is 5. Fewer than
                ' three items, or a non-numeric count, throws here, before the Try block, so the
                ' exception goes to the caller.
                iAdd = CInt(_mMCLCol.Split(",")(1)) + CInt(_mMCLCol.Split(",")(2))
                ' The single-column branch yields 'FCol1,', the same text the loop would build for
                ' one column. With iAdd at 0 or below the loop adds nothing, and only the nine
                ' fixed keys remain.
                If iAdd = 1 Then
                    sPath = "FCol" & iAdd & ","
                Else
                    ' For iAdd 3 this builds 'FCol1,FCol2,FCol3,'. The insert loop copies those
                    ' keys from same-named _dt columns.
                    For m = 1 To iAdd
                        sPath = sPath & "FCol" & m & ","
                    Next : End If
                _FValue = "MCLName,CurrencyID,dtdate,groupnamenumber,Explanation,DebitTotal,CreditTotal,DC,FEndBal," & sPath
                ' Each trim drops exactly one trailing character: the final pipe of _MCLName and
                ' the comma left by the FCol loop. Captions and keys stay equal in number only
                ' when _MCLName names as many columns as iAdd.
                _FieldName = Left(_FieldName, Len(_FieldName) - 1)
                _FValue = Left(_FValue, Len(_FValue) - 1)
             End Select
        ' The filter offers only .xls, matching the Excel 8.0 format named in the connection
        ' string. A cancelled dialog or an empty file name ends the call without any message.
        oE = New SaveFileDialog
        oE.Filter = "Excel文件(*.xls)|*.xls"
        If oE.ShowDialog = DialogResult.OK Then
            If oE.FileName <> "" Then
                Try
                    ' The blank workbook ini.xls in the application folder is required even when
                    ' the chosen target file already exists.
                    sExcelWB = AppPath() & "ini.xls"
                    If Not File.Exists(sExcelWB) Then MessageBox.Show("空Excel文件不存在。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation) : Exit Sub
                    ' Only a target that does not yet exist is seeded from the template, with
                    ' overwrite off. Choosing an existing workbook adds the new sheet to that
                    ' workbook. Choosing the template itself writes into the template.
                    If Not File.Exists(oE.FileName) Then If sExcelWB <> oE.FileName Then File.Copy(sExcelWB, oE.FileName, False)
                    If File.Exists(oE.FileName) Then
                        SetMsgString("正在引出Excel...")
                        ' Through Jet 4.0 the workbook acts as a database: each CREATE TABLE adds
                        ' a worksheet with a header row, and each INSERT appends a data row. The
                        ' Jet provider is available only to 32-bit processes.
                        ConnStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & oE.FileName & ";Extended Properties=Excel 8.0;"
                        oCnn = New OleDb.OleDbConnection : oCnn.ConnectionString = ConnStr : oCnn.Open()
                        ' cCmd collects every statement as text: the CREATE first, then one INSERT
                        ' per row in _dt order. Nothing runs until the whole collection is handed
                        ' over at the end, so an exception while building means no statement has
                        ' reached the workbook.
                        cCmd = New Collection
                        sSql = "CREATE TABLE [" & _TableName & "] ("
                        sStr = ""
                        ' For each caption the loop appends '[caption],' to sStr, the column list
                        ' reused by every INSERT, and '[caption] type,' to the CREATE statement. A
                        ' caption containing 金额, 借方, 贷方 or 余额 becomes numeric; any other becomes
                        ' varchar. For example 原币借方 becomes numeric and 方向 varchar. A new caption
                        ' must follow this naming if unquoted values are written into it.
                        p = _FieldName.Split("|")
                        For i = 0 To p.Length - 1
                            sStr = sStr & "[" & p(i) & "],"
                            sSql = sSql & "[" & p(i) & "]"
                            If InStr(p(i), "金额") > 0 Or InStr(p(i), "借方") > 0 Or InStr(p(i), "贷方") > 0 Or InStr(p(i), "余额") > 0 Then
                                sSql = sSql & " numeric,"
                            Else
                                sSql = sSql & " varchar,"
                            End If
                        Next : sStr = Left(sStr, Len(sStr) - 1) : sSql = Left(sSql, Len(sSql) - 1) & ")"
                        cCmd.Add(sSql)

                        ' Value keys are split on commas, so position m of v must answer position
                        ' m of the header list. sFValue carries the current key into the
                        ' per-report Select below.
                        v = _FValue.Split(",")
                        sFValue = ""
                        ' One INSERT is built per DataTable row. Inside it, the loop runs over
                        ' keys, and the report-specific work is repeated for every key of the row,
                        ' not once per row. That work includes reading the row into g_DataV and
                        ' calling GLApp helpers. Each case appends one value plus a comma, with
                        ' text wrapped in quotes and numbers left bare.
                        For i = 0 To _dt.Rows.Count - 1
                            sSql = "Insert Into [" & _TableName & "] (" & sStr & ") Values("
                            ' Every key in the current layout needs a Case that appends something.
                            ' A key matched by no Case adds nothing and shifts the VALUES list
                            ' against the column list.
                            For m = 0 To v.Length - 1
                                sFValue = v(m).ToString()
                                Select Case _types
                                    Case FTypes.Vch
                                        Select Case sFValue
                                            ' The currency is resolved through
                                            ' GLApp.GetCyIDFromList. The voucher reference is
                                            ' groupname and groupnumber joined by a hyphen, so
                                            ' group 记 and number 12 give '记-12'. Text taken from
                                            ' the row passes through CheckSQL before quoting.
                                            ' Amounts are read with VIsDBNulls mode 1, formatted
                                            ' with gFormat and written bare into numeric columns.
                                            Case "CurrencyID"
                                                sSql = sSql & "'" & GLApp.GetCyIDFromList("", GLApp.VIsDBNulls(_dt.Rows(i).Item("CurrencyID"), 0)) & "',"
                                            Case "groupnamenumber"
                                                sSql = sSql & "'" & CheckSQL(GLApp.VIsDBNulls(_dt.Rows(i).Item("groupname"), 0) & "-" & GLApp.VIsDBNulls(_dt.Rows(i).Item("groupnumber"), 0)) & "',"
                                            Case "AcctFullName"
                                                sSql = sSql & "'" & CheckSQL(GLApp.GetAccountFullName(GLApp.VIsDBNulls(_dt.Rows(i).Item("AccountID"), 0))) & "',"
                                            Case "AmountFor", "DebitTotal", "CreditTotal"
                                                sSql = sSql & "" & GLApp.gFormat(GLApp.VIsDBNulls(_dt.Rows(i).Item(sFValue), 1)) & ","
                                            Case Else
                                                sSql = sSql & "'" & CheckSQL(GLApp.VIsDBNulls(_dt.Rows(i).Item(sFValue), 0)) & "',"
                                        End Select
                                    Case FTypes.Gen
                                        ' CurrRow from the matching _tFind entry decides which
                                        ' summary row this is; the DataTable row itself does not
                                        ' say. Year, period, account, currency and detail number
                                        ' are loaded into the shared g_DataV record. The detail
                                        ' number is used as sAcctNum for GetVchGroupNum only when
                                        ' it differs from idsDummy.
                                        iFind = _tFind(i).CurrRow

                                        g_DataV.mYear = GLApp.VIsDBNulls(_dt.Rows(i).Item("FYear"), 1)
                                        g_DataV.mPeriod = GLApp.VIsDBNulls(_dt.Rows(i).Item("Period"), 1)
                                        g_DataV.mAcctID = GLApp.VIsDBNulls(_dt.Rows(i).Item("AccountID"), 0)
                                        g_DataV.mCyID = GLApp.VIsDBNulls(_dt.Rows(i).Item("CurrencyID"), 0)
                                        g_DataV.mDetailID = Trim(GLApp.VIsDBNulls(_dt.Rows(i).Item("DetailNumber"), 0))
                                        sAcctNum = "" : sGroupNameNumber = ""
                                        If g_DataV.mDetailID <> idsDummy Then sAcctNum = g_DataV.mDetailID
                                        ' The days in the month of FYear and Period give the day
                                        ' shown on period-total and year-to-date rows; period 4
                                        ' gives 30. A period outside 1 to 12 makes DaysInMonth
                                        ' throw, which ends the export through the Catch block.
                                        days = Date.DaysInMonth(g_DataV.mYear, g_DataV.mPeriod)

                                        If _iCyMode = glTypeAllCy Or _iCyMode = glTypeBaseCy Then
                                            ' VB Mod keeps the sign of the left operand. CurrRow 0
                                            ' gives -1, the opening-balance row; odd CurrRow 1, 3,
                                            ' 5 give 0, the period total; even CurrRow 2, 4 give
                                            ' 1, the year-to-date row. Each arm writes its fixed
                                            ' explanation text and blanks out fields that only the
                                            ' opening row shows.
                                            Select Case (iFind - 1) Mod 2
                                                Case -1
                                                    Select Case sFValue
                                                        Case "FDay"
                                                            sSql = sSql & "'1',"
                                                        Case "AccountID"
                                                            sSql = sSql & "'" & CheckSQL(g_DataV.mAcctID) & "',"
                                                        Case "FullName"
                                                            ' The account text gets a detail name after ' - '
                                                            ' when the detail number is neither idsDummy nor
                                                            ' idsEmpty. That name comes from
                                                            ' GLApp.getmDetailNumber called with an empty
                                                            ' argument, not with this row's DetailNumber.
                                                            If g_DataV.mDetailID <> idsDummy And g_DataV.mDetailID <> idsEmpty Then
                                                                sSql = sSql & "'" & CheckSQL(GLApp.VIsDBNulls(_dt.Rows(i).Item("FullName"), 0)) & " - " & GLApp.getmDetailNumber("") & "',"
                                                            Else
                                                                sSql = sSql & "'" & CheckSQL(GLApp.VIsDBNulls(_dt.Rows(i).Item("FullName"), 0)) & "',"
                                                            End If
                                                        Case "CurrencyID"
                                                            sSql = sSql & "'" & GLApp.GetCyIDFromList("", g_DataV.mCyID) & "',"
                                                        Case "groupnamenumber"
                                                            sSql = sSql & "'',"
                                                        Case "Debit", "Credit"
                                                            sSql = sSql & "0,"
                                                        Case "Explanation"
                                                            sSql = sSql & "'   期 初 余 额',"
                                                        Case "DC"
                                                            ' Direction comes from getstrBalanceFDC on the raw
                                                            ' BeginBalance. The amount for the same column is
                                                            ' passed through GLApp.Nes and gFormat before being
                                                            ' written bare.
                                                            sSql = sSql & "'" & getstrBalanceFDC(GLApp.VIsDBNulls(_dt.Rows(i).Item("BeginBalance"), 1)) & "',"
                                                        Case "BeginBalance"
                                                            sSql = sSql & "" & GLApp.gFormat(GLApp.Nes(GLApp.VIsDBNulls(_dt.Rows(i).Item("BeginBalance"), 1))) & ","
                                                        Case Else
                                                            sSql = sSql & "'" & CheckSQL(GLApp.VIsDBNulls(_dt.Rows(i).Item(sFValue), 0)) & "',"
                                                    End Select
                                                ' Year-to-date row: the day is the month's last day
                                                ' and debit and credit come from YTDDebit and
                                                ' YTDCredit. Direction and the balance column come
                                                ' from EndBalance, so the period-total and
                                                ' year-to-date rows show the same closing balance.
                                                Case 1
                                                    Select Case sFValue
                                                        Case "FDay"
                                                            sSql = sSql & "'" & days & "',"
                                                        Case "AccountID", "FullName", "groupnamenumber"
                                                            sSql = sSql & "'',"
                                                        Case "CurrencyID"
                                                            sSql = sSql & "'" & GLApp.GetCyIDFromList("", g_DataV.mCyID) & "',"
                                                        Case "Debit"
                                                            sSql = sSql & "" & GLApp.gFormat(GLApp.VIsDBNulls(_dt.Rows(i).Item("YTDDebit"), 1)) & ","
                                                        Case "Credit"
                                                            sSql = sSql & "" & GLApp.gFormat(GLApp.VIsDBNulls(_dt.Rows(i).Item("YTDCredit"), 1)) & ","
                                                        Case "Explanation"
                                                            sSql = sSql & "'   本 年 累 计',"
                                                        Case "DC"
                                                            sSql = sSql & "'" & getstrBalanceFDC(GLApp.VIsDBNulls(_dt.Rows(i).Item("EndBalance"), 1)) & "',"
                                                        Case "BeginBalance"
                                                            sSql = sSql & "" & GLApp.gFormat(GLApp.Nes(GLApp.VIsDBNulls(_dt.Rows(i).Item("EndBalance"), 1))) & ","
                                                        Case Else
                                                            sSql = sSql & "'" & CheckSQL(GLApp.VIsDBNulls(_dt.Rows(i).Item(sFValue), 0)) & "',"
                                                    End Select
                                                ' Period-total row: debit and credit fall through to
                                                ' Case Else and are copied from the row's Debit and
                                                ' Credit columns. The voucher reference column is
                                                ' filled from GLApp.GetVchGroupNum for this period,
                                                ' account, currency and detail.
                                                Case 0
                                                    Select Case sFValue
                                                        Case "FDay"
                                                            sSql = sSql & "'" & days & "',"
                                                        Case "AccountID", "FullName"
                                                            sSql = sSql & "'',"
                                                        Case "CurrencyID"
                                                            sSql = sSql & "'" & GLApp.GetCyIDFromList("", g_DataV.mCyID) & "',"
                                                        Case "groupnamenumber"
                                                            sGroupNameNumber = GLApp.GetVchGroupNum(g_DataV.mPeriod, g_DataV.mAcctID, g_DataV.mCyID, sAcctNum)
                                                            ' The length is checked on the returned text. A
                                                            ' result over 255 characters leaves the cell empty
                                                            ' rather than shortened, and a shorter one is quoted
                                                            ' without passing through CheckSQL.
                                                            If sGroupNameNumber.Length > 255 Then
                                                                sSql = sSql & "'',"
                                                            Else
                                                                sSql = sSql & "'" & sGroupNameNumber & "',"
                                                            End If
                                                        Case "Explanation"
                                                            sSql = sSql & "'   本 期 合 计',"
                                                        Case "DC"
                                                            sSql = sSql & "'" & getstrBalanceFDC(GLApp.VIsDBNulls(_dt.Rows(i).Item("EndBalance"), 1)) & "',"
                                                        Case "BeginBalance"
                                                            sSql = sSql & "" & GLApp.gFormat(GLApp.Nes(GLApp.VIsDBNulls(_dt.Rows(i).Item("EndBalance"), 1))) & ","
                                                        Case Else
                                                            sSql = sSql & "'" & CheckSQL(GLApp.VIsDBNulls(_dt.Rows(i).Item(sFValue), 0)) & "',"
                                                    End Select
                                            End Select
                                        ElseIf _iCyMode = glTypeForCy Then
                                            ' In foreign mode, GetAcctBalance is called for the
                                            ' row's year, period, account and currency before any
                                            ' field is written. The base figures written below
                                            ' (g_BegBalB, g_EndBalB, g_DeBalB, g_CrBalB,
                                            ' g_YtdDeBalB, g_YtdCrBalB) are GLApp fields read
                                            ' right after this call, so the call must stay ahead
                                            ' of them. It is repeated for each of the fifteen keys
                                            ' of the row.
                                            GLApp.GetAcctBalance(g_DataV.mYear, g_DataV.mPeriod, g_DataV.mAcctID, g_DataV.mCyID, "")
                                            Select Case (iFind - 1) Mod 2
                                                Case -1
                                                    Select Case sFValue
                                                        Case "FDay"
                                                            sSql = sSql & "'1',"
                                                        Case "AccountID"
                                                            sSql = sSql & "'" & CheckSQL(g_DataV.mAcctID) & "',"
                                                        Case "FullName"
                                                            If g_DataV.mDetailID <> idsDummy And g_DataV.mDetailID <> idsEmpty Then
                                                                sSql = sSql & "'" & CheckSQL(GLApp.VIsDBNulls(_dt.Rows(i).Item("FullName"), 0)) & " - " & GLApp.getmDetailNumber("") & "',"
                                                            Else
                                                                sSql = sSql & "'" & CheckSQL(GLApp.VIsDBNulls(_dt.Rows(i).Item("FullName"), 0)) & "',"
                                                            End If
                                                        Case "CurrencyID"
                                                            sSql = sSql & "'" & GLApp.GetCyIDFromList("", g_DataV.mCyID) & "',"
                                                        Case "groupnamenumber"
                                                            sSql = sSql & "'',"
                                                        ' On the opening row all four debit and credit
                                                        ' columns are 0. The foreign balance comes from
                                                        ' BeginBalance and the base balance from g_BegBalB,
                                                        ' both through Nes.
                                                        Case "Debit", "Credit", "DebitB", "CreditB"
                                                            sSql = sSql & "0,"
                                                        Case "Explanation"
                                                            sSql = sSql & "'   期 初 余 额',"
                                                        Case "DC"
                                                            sSql = sSql & "'" & getstrBalanceFDC(GLApp.VIsDBNulls(_dt.Rows(i).Item("BeginBalance"), 1)) & "',"
                                                        Case "BeginBalance"
                                                            sSql = sSql & "" & GLApp.gFormat(GLApp.Nes(GLApp.VIsDBNulls(_dt.Rows(i).Item("BeginBalance"), 1))) & ","
                                                        Case "BeginBalanceB"
                                                            sSql = sSql & "" & GLApp.gFormat(GLApp.Nes(GLApp.g_BegBalB)) & ","
                                                        Case Else
                                                            sSql = sSql & "'" & CheckSQL(GLApp.VIsDBNulls(_dt.Rows(i).Item(sFValue), 0)) & "',"
                                                    End Select
                                                Case 1
                                                    Select Case sFValue
                                                        Case "FDay"
                                                            sSql = sSql & "'" & days & "',"
                                                        Case "AccountID", "FullName", "groupnamenumber"
                                                            sSql = sSql & "'',"
                                                        Case "CurrencyID"
                                                            sSql = sSql & "'" & GLApp.GetCyIDFromList("", g_DataV.mCyID) & "',"
                                                        Case "Debit"
                                                            sSql = sSql & "" & GLApp.gFormat(GLApp.VIsDBNulls(_dt.Rows(i).Item("YTDDebit"), 1)) & ","
                                                        Case "Credit"
                                                            sSql = sSql & "'" & GLApp.gFormat(GLApp.VIsDBNulls(_dt.Rows(i).Item("YTDCredit"), 1)) & "',"
                                                        Case "Explanation"
                                                            sSql = sSql & "'   本 年 累 计',"
                                                        Case "DebitB"
                                                            sSql = sSql & "'" & GLApp.g_YtdDeBalB & "',"
                                                        Case "CreditB"
                                                            sSql = sSql & "'" & GLApp.g_YtdCrBalB & "',"
                                                        Case "DC"
                                                            sSql = sSql & "'" & getstrBalanceFDC(GLApp.VIsDBNulls(_dt.Rows(i).Item("EndBalance"), 1)) & "',"
                                                        Case "BeginBalance"
                                                            sSql = sSql & "" & GLApp.gFormat(GLApp.Nes(GLApp.VIsDBNulls(_dt.Rows(i).Item("EndBalance"), 1))) & ","
                                                        Case "BeginBalanceB"
                                                            sSql = sSql & "" & GLApp.gFormat(GLApp.Nes(GLApp.g_EndBalB)) & ","
                                                        Case Else
                                                            sSql = sSql & "'" & CheckSQL(GLApp.VIsDBNulls(_dt.Rows(i).Item(sFValue), 0)) & "',"
                                                    End Select
                                                Case 0
                                                    Select Case sFValue
                                                        Case "FDay"
                                                            sSql = sSql & "'" & days & "',"
                                                        Case "AccountID", "FullName"
                                                            sSql = sSql & "'',"
                                                        Case "CurrencyID"
                                                            sSql = sSql & "'" & GLApp.GetCyIDFromList("", g_DataV.mCyID) & "',"
                                                        Case "groupnamenumber"
                                                            sGroupNameNumber = GLApp.GetVchGroupNum(g_DataV.mPeriod, g_DataV.mAcctID, g_DataV.mCyID, sAcctNum)
                                                            If sGroupNameNumber.Length > 255 Then
                                                                sSql = sSql & "'',"
                                                            Else
                                                                sSql = sSql & "'" & sGroupNameNumber & "',"
                                                            End If
                                                        Case "DebitB"
                                                            sSql = sSql & "'" & GLApp.g_DeBalB & "',"
                                                        Case "CreditB"
                                                            sSql = sSql & "'" & GLApp.g_CrBalB & "',"
                                                        Case "Explanation"
                                                            sSql = sSql & "'   本 期 合 计',"
                                                        Case "DC"
                                                            sSql = sSql & "'" & getstrBalanceFDC(GLApp.VIsDBNulls(_dt.Rows(i).Item("EndBalance"), 1)) & "',"
                                                        Case "BeginBalance"
                                                            sSql = sSql & "" & GLApp.gFormat(GLApp.Nes(GLApp.VIsDBNulls(_dt.Rows(i).Item("EndBalance"), 1))) & ","
                                                        Case "BeginBalanceB"
                                                            sSql = sSql & "" & GLApp.gFormat(GLApp.Nes(GLApp.g_EndBalB)) & ","
                                                        Case Else
                                                            sSql = sSql & "'" & CheckSQL(GLApp.VIsDBNulls(_dt.Rows(i).Item(sFValue), 0)) & "',"
                                                    End Select
                                            End Select
                                        End If
                                    ' Each row is loaded into g_DataV. When the row's Explanation
                                    ' is one of the three marker texts, its amounts are also saved
                                    ' into GLApp fields. The marker texts must match exactly,
                                    ' including the three leading spaces and the spaces between
                                    ' characters.
                                    Case FTypes.SubLdg

                                        sSecondType = ""

                                        With _dt.Rows(i)
                                            g_DataV.mAcctID = Trim(GLApp.VIsDBNulls(.Item("AccountID"), 0))
                                            g_DataV.mAcctID2 = Trim(GLApp.VIsDBNulls(.Item("AccountID2"), 0))
                                            g_DataV.mCyID = GLApp.VIsDBNulls(.Item("CurrencyID"), 0)
                                            g_DataV.mdtDate = GLApp.VIsDBNulls(.Item("dtdate"), 0)
                                            g_DataV.mGroupName = GLApp.VIsDBNulls(.Item("groupname"), 0)
                                            g_DataV.mGroupNum = GLApp.VIsDBNulls(.Item("groupnumber"), 0)
                                            g_DataV.mAmountFor = GLApp.Nes(GLApp.VIsDBNulls(.Item("AmountFor"), 1))
                                            g_DataV.mDebit = GLApp.VIsDBNulls(.Item("DebitTotal"), 1)
                                            g_DataV.mCredit = GLApp.VIsDBNulls(.Item("CreditTotal"), 1)
                                            g_DataV.mExchangeRate = GLApp.VIsDBNulls(.Item("ExchangeRate"), 1)
                                            g_DataV.mExp = GLApp.VIsDBNulls(.Item("Explanation"), 0)
                                            g_DataV.mDetailID = Trim(GLApp.VIsDBNulls(.Item("DetailNumber"), 0))
                                            ' sSecondType is the detail name
                                            ' GLApp.getmDetailNumber returns for this row's
                                            ' DetailNumber. When it is non-empty, it is appended
                                            ' after ' - ' to the account text.
                                            sSecondType = GLApp.getmDetailNumber(g_DataV.mDetailID)
                                        End With


                                        ' The opening-balance row stores DebitTotal as g_BegBal
                                        ' and CreditTotal as g_BegBalB. The period-total and
                                        ' year-to-date rows store DebitTotal and CreditTotal plus
                                        ' the Debitfor and Creditfor columns. These values persist
                                        ' in GLApp after the row, so a later row sees the last
                                        ' stored totals.
                                        Select Case g_DataV.mExp
                                            Case "   期 初 余 额"
                                                GLApp.g_BegBal = g_DataV.mDebit : GLApp.g_BegBalB = g_DataV.mCredit
                                            Case "   本 期 合 计"
                                                GLApp.g_DeBal = g_DataV.mDebit : GLApp.g_CrBal = g_DataV.mCredit
                                                GLApp.g_DeBalB = GLApp.VIsDBNulls(_dt.Rows(i).Item("Debitfor"), 1)
                                                GLApp.g_CrBalB = GLApp.VIsDBNulls(_dt.Rows(i).Item("Creditfor"), 1)
                                            Case "   本 年 累 计"
                                                GLApp.g_YtdDeBal = g_DataV.mDebit : GLApp.g_YtdCrBal = g_DataV.mCredit
                                                GLApp.g_YtdDeBalB = GLApp.VIsDBNulls(_dt.Rows(i).Item("Debitfor"), 1)
                                                GLApp.g_YtdCrBalB = GLApp.VIsDBNulls(_dt.Rows(i).Item("Creditfor"), 1)
                                        End Select
                                        Dim dblBal As Double, dblForBal As Double
                                        ' dblBal and dblForBal are the row's FEndBal and
                                        ' FEndBalFor values. They drive the direction and balance
                                        ' columns on every row after the first.
                                        dblBal = GLApp.VIsDBNulls(_dt.Rows(i).Item("FEndBal"), 1)
                                        dblForBal = GLApp.VIsDBNulls(_dt.Rows(i).Item("FEndBalFor"), 1)
                                        If _iCyMode = glTypeBaseCy Or _iCyMode = glTypeAllCy Then
                                            Select Case sFValue
                                                Case "AccountID"
                                                    ' The account text has the form '(code)full name',
                                                    ' or '(code)full name - detail' when sSecondType is
                                                    ' set. The name comes from GLApp.GetAccountFullName.
                                                    If sSecondType = "" Then sSql = sSql & "'(" & g_DataV.mAcctID & ")" & GLApp.GetAccountFullName(g_DataV.mAcctID) & "'," Else sSql = sSql & "'(" & g_DataV.mAcctID & ")" & GLApp.GetAccountFullName(g_DataV.mAcctID) & " - " & sSecondType & "',"
                                                Case "CurrencyID"
                                                    sSql = sSql & "'" & GLApp.GetCyIDFromList("", g_DataV.mCyID) & "',"
                                                Case "dtdate"
                                                    sSql = sSql & "'" & FormatFDate() & "',"
                                                Case "groupnamenumber"
                                                    sSql = sSql & "'" & GetGroupNameNumber() & "',"
                                                Case "AccountID2"
                                                    sSql = sSql & "'" & g_DataV.mAcctID2 & " " & GLApp.GetAccountFullName(g_DataV.mAcctID2) & "',"
                                                Case "Explanation"
                                                    sSql = sSql & "'" & CheckSQL(g_DataV.mExp) & "',"
                                                Case "DebitTotal"
                                                    ' Row 0 of the table is treated as the opening line
                                                    ' whatever its content: its debit and credit are
                                                    ' written as 0. Later marker rows take the totals
                                                    ' saved above, and ordinary rows take their own
                                                    ' DebitTotal and CreditTotal.
                                                    If i = 0 Then
                                                        sSql = sSql & "0,"
                                                    Else
                                                        If g_DataV.mExp = "   本 期 合 计" Then
                                                            sSql = sSql & "" & GLApp.g_DeBal & ","
                                                        ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                            sSql = sSql & "" & GLApp.g_YtdDeBal & ","
                                                        Else
                                                            sSql = sSql & "" & g_DataV.mDebit & ","
                                                        End If
                                                    End If
                                                Case "CreditTotal"
                                                    If i = 0 Then
                                                        sSql = sSql & "0,"
                                                    Else
                                                        If g_DataV.mExp = "   本 期 合 计" Then
                                                            sSql = sSql & "" & GLApp.g_CrBal & ","
                                                        ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                            sSql = sSql & "" & GLApp.g_YtdCrBal & ","
                                                        Else
                                                            sSql = sSql & "" & g_DataV.mCredit & ","
                                                        End If
                                                    End If
                                                ' On row 0, direction and balance come from
                                                ' g_BegBal. Row 0 sets g_BegBal itself when it
                                                ' carries the opening-balance text; otherwise
                                                ' g_BegBal keeps whatever GLApp already held. From
                                                ' row 1 on, they follow the row's FEndBal.
                                                Case "DC"
                                                    If i = 0 Then
                                                        sSql = sSql & "'" & getstrBalanceFDC(GLApp.g_BegBal) & "',"
                                                    Else
                                                        sSql = sSql & "'" & getstrBalanceFDC(dblBal) & "',"
                                                    End If
                                                Case "FEndBal"
                                                    If i = 0 Then
                                                        sSql = sSql & "" & GLApp.Nes(GLApp.g_BegBal) & ","
                                                    Else
                                                        sSql = sSql & "" & GLApp.Nes(dblBal) & ","
                                                    End If
                                            End Select
                                        ElseIf _iCyMode = glTypeForCy Then
                                            ' The DebitTotal slot, under the foreign-debit
                                            ' caption, receives Nes(AmountFor) when the row's
                                            ' DebitTotal is non-zero and 0 otherwise. The Debitfor
                                            ' slot receives the DebitTotal column itself. So a row
                                            ' with DebitTotal 680 gets Nes(AmountFor) as foreign
                                            ' debit and 680 as base debit. Marker rows take the
                                            ' saved totals through Nes, and the credit pair
                                            ' follows the same pattern.
                                            Select Case sFValue
                                                Case "AccountID"
                                                    If sSecondType = "" Then sSql = sSql & "'(" & g_DataV.mAcctID & ")" & GLApp.GetAccountFullName(g_DataV.mAcctID) & "'," Else sSql = sSql & "'(" & g_DataV.mAcctID & ")" & GLApp.GetAccountFullName(g_DataV.mAcctID) & " - " & sSecondType & "',"
                                                Case "CurrencyID"
                                                    sSql = sSql & "'" & GLApp.GetCyIDFromList("", g_DataV.mCyID) & "',"
                                                Case "dtdate"
                                                    sSql = sSql & "'" & FormatFDate() & "',"
                                                Case "groupnamenumber"
                                                    sSql = sSql & "'" & GetGroupNameNumber() & "',"
                                                Case "AccountID2"
                                                    sSql = sSql & "'" & g_DataV.mAcctID2 & " " & GLApp.GetAccountFullName(g_DataV.mAcctID2) & "',"
                                                Case "ExchangeRate"
                                                    ' The exchange rate is quoted into a text column,
                                                    ' because its caption 汇率 contains none of the
                                                    ' numeric keywords.
                                                    sSql = sSql & "'" & g_DataV.mExchangeRate & "',"
                                                Case "Explanation"
                                                    sSql = sSql & "'" & CheckSQL(g_DataV.mExp) & "',"
                                                Case "DebitTotal"
                                                    If i = 0 Then
                                                        sSql = sSql & "0,"
                                                    ElseIf g_DataV.mExp = "   本 期 合 计" Then
                                                        sSql = sSql & "" & GLApp.Nes(GLApp.g_DeBal) & ","
                                                    ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                        sSql = sSql & "" & GLApp.Nes(GLApp.g_YtdDeBal) & ","
                                                    ElseIf g_DataV.mDebit <> 0 Then
                                                        sSql = sSql & "" & g_DataV.mAmountFor & ","
                                                    Else
                                                        sSql = sSql & "0,"
                                                    End If
                                                Case "Debitfor"
                                                    If i = 0 Then
                                                        sSql = sSql & "0,"
                                                    ElseIf g_DataV.mExp = "   本 期 合 计" Then
                                                        sSql = sSql & "" & GLApp.Nes(GLApp.g_DeBalB) & ","
                                                    ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                        sSql = sSql & "" & GLApp.Nes(GLApp.g_YtdDeBalB) & ","
                                                    Else
                                                        sSql = sSql & "" & g_DataV.mDebit & ","
                                                    End If
                                                Case "CreditTotal"
                                                    If i = 0 Then
                                                        sSql = sSql & "0,"
                                                    ElseIf g_DataV.mExp = "   本 期 合 计" Then
                                                        sSql = sSql & "" & GLApp.Nes(GLApp.g_CrBal) & ","
                                                    ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                        sSql = sSql & "" & GLApp.Nes(GLApp.g_YtdCrBal) & ","
                                                    ElseIf g_DataV.mCredit <> 0 Then
                                                        sSql = sSql & "" & g_DataV.mAmountFor & ","
                                                    Else
                                                        sSql = sSql & "0,"
                                                    End If
                                                Case "Creditfor"
                                                    If i = 0 Then
                                                        sSql = sSql & "0,"
                                                    ElseIf g_DataV.mExp = "   本 期 合 计" Then
                                                        sSql = sSql & "" & GLApp.Nes(GLApp.g_CrBalB) & ","
                                                    ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                        sSql = sSql & "" & GLApp.Nes(GLApp.g_YtdCrBalB) & ","
                                                    Else
                                                        sSql = sSql & "" & g_DataV.mCredit & ","
                                                    End If
                                                Case "DC"
                                                    If i = 0 Then
                                                        sSql = sSql & "'" & getstrBalanceFDC(GLApp.g_BegBal) & "',"
                                                    Else
                                                        sSql = sSql & "'" & getstrBalanceFDC(dblBal) & "',"
                                                    End If
                                                Case "FEndBal"
                                                    If i = 0 Then
                                                        sSql = sSql & "" & GLApp.Nes(GLApp.g_BegBal) & ","
                                                    Else
                                                        sSql = sSql & "" & GLApp.Nes(dblBal) & ","
                                                    End If
                                                ' On row 0 the FEndBalFor slot takes g_BegBalB, the
                                                ' opening row's CreditTotal saved above. From row 1
                                                ' on it takes the row's FEndBalFor.
                                                Case "FEndBalFor"
                                                    If i = 0 Then
                                                        sSql = sSql & "" & GLApp.Nes(GLApp.g_BegBalB) & ","
                                                    Else
                                                        sSql = sSql & "" & GLApp.Nes(dblForBal) & ","
                                                    End If
                                            End Select
                                        End If
                                    ' All figures are read first, with the credit-side balances
                                    ' through Nes, and then written bare. Unlike the ledgers,
                                    ' nothing here depends on earlier rows or on marker texts. The
                                    ' foreign branch adds eight more reads before its key switch.
                                    Case FTypes.AcctBal
                                        With _dt.Rows(i)
                                            g_DataV.mYear = GLApp.VIsDBNulls(.Item("Fyear"), 1)
                                            g_DataV.mPeriod = GLApp.VIsDBNulls(.Item("Period"), 1)
                                            g_DataV.mAcctID = Trim(GLApp.VIsDBNulls(.Item("AccountID"), 0))
                                            g_DataV.mCyID = GLApp.VIsDBNulls(.Item("CurrencyID"), 0)
                                            g_DataV.mFullName = GLApp.VIsDBNulls(.Item("FullName"), 0)
                                            g_DataV.mDetailID = GLApp.VIsDBNulls(.Item("DetailNumber"), 0)
                                            g_DataV.mBegBal = GLApp.VIsDBNulls(.Item("BegDeBal"), 1)
                                            dblBegCrBal = GLApp.Nes(GLApp.VIsDBNulls(.Item("BegCrBal"), 1))
                                            g_DataV.mDebit = GLApp.VIsDBNulls(.Item("DeBal"), 1)
                                            g_DataV.mCredit = GLApp.VIsDBNulls(.Item("CrBal"), 1)
                                            dblytdDebit = GLApp.VIsDBNulls(.Item("ytddebal"), 1)
                                            dblytdCredit = GLApp.VIsDBNulls(.Item("ytdcrbal"), 1)
                                            g_DataV.mEndBal = GLApp.VIsDBNulls(.Item("EndDeBal"), 1)
                                            dblEndCrBal = GLApp.Nes(GLApp.VIsDBNulls(.Item("EndCrBal"), 1))
                                        End With
                                        If _iCyMode = glTypeForCy Then
                                            With _dt.Rows(i)
                                                dblBegDeBalFor = GLApp.VIsDBNulls(.Item("BegDeBalFor"), 1)
                                                dblBegCrBalFor = GLApp.Nes(GLApp.VIsDBNulls(.Item("BegCrBalFor"), 1))
                                                dblDeBalFor = GLApp.VIsDBNulls(.Item("DeBalFor"), 1)
                                                dblCrBalFor = GLApp.VIsDBNulls(.Item("CrBalFor"), 1)
                                                dblytddebalFor = GLApp.VIsDBNulls(.Item("ytddebalFor"), 1)
                                                dblytdcrbalFor = GLApp.VIsDBNulls(.Item("ytdcrbalFor"), 1)
                                                dblEndDeBalFor = GLApp.VIsDBNulls(.Item("EndDeBalFor"), 1)
                                                dblEndCrBalFor = GLApp.Nes(GLApp.VIsDBNulls(.Item("EndCrBalFor"), 1))
                                            End With

                                            Select Case sFValue
                                                Case "CurrencyID"
                                                    sSql = sSql & "'" & GLApp.GetCyIDFromList("", g_DataV.mCyID) & "',"
                                                Case "Period"
                                                    ' The period is written as year, dot, period with no
                                                    ' padding, so period 7 of year Y gives 'Y.7'.
                                                    sSql = sSql & "'" & g_DataV.mYear & "." & g_DataV.mPeriod & "',"
                                                Case "AccountID"
                                                    sSql = sSql & "'" & g_DataV.mAcctID & "',"
                                                Case "FullName"
                                                    ' With a real detail number, the name column shows
                                                    ' only GLApp.getmDetailNumber(""). It replaces the
                                                    ' account name rather than being appended as in the
                                                    ' general ledger branch.
                                                    If g_DataV.mDetailID <> idsEmpty And g_DataV.mDetailID <> idsDummy Then
                                                        sSql = sSql & "'" & GLApp.getmDetailNumber("") & "',"
                                                    Else
                                                        sSql = sSql & "'" & g_DataV.mFullName & "',"
                                                    End If
                                                Case "BegDeBal"
                                                    sSql = sSql & "" & g_DataV.mBegBal & ","
                                                Case "BegCrBal"
                                                    sSql = sSql & "" & dblBegCrBal & ","
                                                Case "DeBal"
                                                    sSql = sSql & "" & g_DataV.mDebit & ","
                                                Case "CrBal"
                                                    sSql = sSql & "" & g_DataV.mCredit & ","
                                                Case "ytddebal"
                                                    sSql = sSql & "" & dblytdDebit & ","
                                                Case "ytdcrbal"
                                                    sSql = sSql & "" & dblytdCredit & ","
                                                Case "EndDeBal"
                                                    sSql = sSql & "" & g_DataV.mEndBal & ","
                                                Case "EndCrBal"
                                                    sSql = sSql & "" & dblEndCrBal & ","
                                                Case "BegDeBalFor"
                                                    sSql = sSql & "" & dblBegDeBalFor & ","
                                                Case "BegCrBalFor"
                                                    sSql = sSql & "" & dblBegCrBalFor & ","
                                                Case "DeBalFor"
                                                    sSql = sSql & "" & dblDeBalFor & ","
                                                Case "CrBalFor"
                                                    sSql = sSql & "" & dblCrBalFor & ","
                                                Case "ytddebalFor"
                                                    sSql = sSql & "" & dblytddebalFor & ","
                                                Case "ytdcrbalFor"
                                                    sSql = sSql & "" & dblytdcrbalFor & ","
                                                Case "EndDeBalFor"
                                                    sSql = sSql & "" & dblEndDeBalFor & ","
                                                Case "EndCrBalFor"
                                                    sSql = sSql & "" & dblEndCrBalFor & ","
                                            End Select
                                        Else
                                            ' This switch matches the foreign one without the
                                            ' eight foreign keys. It covers every key of the
                                            ' twelve-column layout.
                                            Select Case sFValue
                                                Case "CurrencyID"
                                                    sSql = sSql & "'" & GLApp.GetCyIDFromList("", g_DataV.mCyID) & "',"
                                                Case "Period"
                                                    sSql = sSql & "'" & g_DataV.mYear & "." & g_DataV.mPeriod & "',"
                                                Case "AccountID"
                                                    sSql = sSql & "'" & g_DataV.mAcctID & "',"
                                                Case "FullName"
                                                    If g_DataV.mDetailID <> idsEmpty And g_DataV.mDetailID <> idsDummy Then
                                                        sSql = sSql & "'" & GLApp.getmDetailNumber("") & "',"
                                                    Else
                                                        sSql = sSql & "'" & g_DataV.mFullName & "',"
                                                    End If
                                                Case "BegDeBal"
                                                    sSql = sSql & "" & g_DataV.mBegBal & ","
                                                Case "BegCrBal"
                                                    sSql = sSql & "" & dblBegCrBal & ","
                                                Case "DeBal"
                                                    sSql = sSql & "" & g_DataV.mDebit & ","
                                                Case "CrBal"
                                                    sSql = sSql & "" & g_DataV.mCredit & ","
                                                Case "ytddebal"
                                                    sSql = sSql & "" & dblytdDebit & ","
                                                Case "ytdcrbal"
                                                    sSql = sSql & "" & dblytdCredit & ","
                                                Case "EndDeBal"
                                                    sSql = sSql & "" & g_DataV.mEndBal & ","
                                                Case "EndCrBal"
                                                    sSql = sSql & "" & dblEndCrBal & ","
                                            End Select
                                        End If
                                    ' Each row is loaded into g_DataV, with the year taken from
                                    ' the row's date. GetAcctBalance is then called with the
                                    ' system currency from glGetSysParam and idsDummy, and
                                    ' GetAcctQtyBal with the row's detail number, or empty.
                                    Case FTypes.QtySLdg
                                        With _dt.Rows(i)
                                            g_DataV.mPeriod = GLApp.VIsDBNulls(.Item("Period"), 1)
                                            g_DataV.mAcctID = Trim(GLApp.VIsDBNulls(.Item("AccountID"), 0))
                                            g_DataV.mFullName = GLApp.GetAccountFullName(g_DataV.mAcctID)
                                            g_DataV.mdtDate = GLApp.VIsDBNulls(.Item("dtdate"), 0)
                                            g_DataV.mGroupName = GLApp.VIsDBNulls(.Item("groupname"), 0)
                                            g_DataV.mGroupNum = GLApp.VIsDBNulls(.Item("groupnumber"), 0)
                                            g_DataV.mDebit = GLApp.VIsDBNulls(.Item("DebitTotal"), 1)
                                            g_DataV.mCredit = GLApp.VIsDBNulls(.Item("CreditTotal"), 1)
                                            g_DataV.mQuantity = GLApp.VIsDBNulls(.Item("Quantity"), 1)
                                            g_DataV.mExp = GLApp.VIsDBNulls(.Item("Explanation"), 0)
                                            g_DataV.mUnit = GLApp.VIsDBNulls(.Item("unit"), 0)
                                            g_DataV.mExchangeRate = GLApp.VIsDBNulls(.Item("CyRate"), 1)
                                            g_DataV.mAmountFor = GLApp.VIsDBNulls(.Item("Amountfor"), 1)
                                            g_DataV.mDetailID = GLApp.VIsDBNulls(.Item("DetailNumber"), 0)
                                            g_DataV.mYear = g_DataV.mdtDate.Year
                                        End With
                                        ' The opening and total figures written below (g_BegBal,
                                        ' mBegQty, mDeQty, mYtdDeQty, mCrQty, mYtdCrQty, g_DeBal,
                                        ' g_YtdDeBal, g_CrBal, g_YtdCrBal) are GLApp fields read
                                        ' after these two calls. Both calls are repeated for every
                                        ' key of every row.
                                        GLApp.GetAcctBalance(g_DataV.mYear, g_DataV.mPeriod, g_DataV.mAcctID, GLApp.glGetSysParam(SysParam.glCy), idsDummy)
                                        If g_DataV.mDetailID = "" Then
                                            GLApp.GetAcctQtyBal(g_DataV.mYear, g_DataV.mPeriod, g_DataV.mAcctID, "")
                                        Else
                                            GLApp.GetAcctQtyBal(g_DataV.mYear, g_DataV.mPeriod, g_DataV.mAcctID, g_DataV.mDetailID)
                                        End If
                                        ' On the first row, the opening quantity and amount are
                                        ' copied into dblBegQty and dblBegBal. These then serve as
                                        ' running balances for the rest of the table.
                                        If i = 0 Then
                                            dblBegQty = GLApp.mBegQty : dblBegBal = GLApp.g_BegBal
                                        End If
                                        Select Case sFValue
                                            Case "AcctName"
                                                sSql = sSql & "'" & g_DataV.mAcctID & " " & g_DataV.mFullName & "',"
                                            Case "Unit"
                                                sSql = sSql & "'" & g_DataV.mUnit & "',"
                                            Case "DtDate"
                                                sSql = sSql & "'" & FormatFDate() & "',"
                                            Case "groupnamenumber"
                                                sSql = sSql & "'" & GetGroupNameNumber() & "',"
                                            Case "Explanation"
                                                ' Row 0 is labelled as the opening balance whatever
                                                ' its own Explanation says. Every other row keeps
                                                ' its text through CheckSQL.
                                                If i = 0 Then
                                                    sSql = sSql & "'   期 初 余 额',"
                                                Else
                                                    sSql = sSql & "'" & CheckSQL(g_DataV.mExp) & "',"
                                                End If
                                            Case "DeQty"
                                                ' Quantity goes to the debit side when the row's
                                                ' DebitTotal is non-zero, and to the credit side
                                                ' when CreditTotal is non-zero. Marker rows instead
                                                ' take period or year-to-date quantities from GLApp,
                                                ' and their unit prices are written as 0.
                                                If g_DataV.mExp = "   本 期 合 计" Then
                                                    sSql = sSql & "" & GLApp.mDeQty & ","
                                                ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                    sSql = sSql & "" & GLApp.mYtdDeQty & ","
                                                ElseIf g_DataV.mDebit <> 0 Then
                                                    sSql = sSql & "" & g_DataV.mQuantity & ","
                                                Else
                                                    sSql = sSql & "0,"
                                                End If
                                            Case "DePrice"
                                                If g_DataV.mExp = "   本 期 合 计" Then
                                                    sSql = sSql & "0,"
                                                ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                    sSql = sSql & "0,"
                                                Else
                                                    ' The unit price is amount divided by quantity
                                                    ' through VDoubleZeros, which gives 0 when either is
                                                    ' 0. So a debit of 200 over 4 units gives 50, and a
                                                    ' credit row gets a debit price of 0.
                                                    sSql = sSql & "" & VDoubleZeros(g_DataV.mDebit, g_DataV.mQuantity) & ","
                                                End If
                                            Case "Debit"
                                                If g_DataV.mExp = "   本 期 合 计" Then
                                                    sSql = sSql & "" & GLApp.g_DeBal & ","
                                                ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                    sSql = sSql & "" & GLApp.g_YtdDeBal & ","
                                                Else
                                                    sSql = sSql & "" & g_DataV.mDebit & ","
                                                End If
                                            Case "CrQty"
                                                If g_DataV.mExp = "   本 期 合 计" Then
                                                    sSql = sSql & "" & GLApp.mCrQty & ","
                                                ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                    sSql = sSql & "" & GLApp.mYtdCrQty & ","
                                                ElseIf g_DataV.mCredit <> 0 Then
                                                    sSql = sSql & "" & g_DataV.mQuantity & ","
                                                Else
                                                    sSql = sSql & "0,"
                                                End If
                                            Case "CrPrice"
                                                If g_DataV.mExp = "   本 期 合 计" Then
                                                    sSql = sSql & "0,"
                                                ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                    sSql = sSql & "0,"
                                                Else
                                                    sSql = sSql & "" & VDoubleZeros(g_DataV.mCredit, g_DataV.mQuantity) & ","
                                                End If
                                            Case "Credit"
                                                If g_DataV.mExp = "   本 期 合 计" Then
                                                    sSql = sSql & "" & GLApp.g_CrBal & ","
                                                ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                    sSql = sSql & "" & GLApp.g_YtdCrBal & ","
                                                Else
                                                    sSql = sSql & "" & g_DataV.mCredit & ","
                                                End If
                                            ' DC precedes BalPrice in the key list. After row 0 it
                                            ' therefore reports the direction of dblBegBal before
                                            ' this row's amount is added, that is, the balance
                                            ' left by the previous row.
                                            Case "DC"
                                                If i = 0 Then
                                                    sSql = sSql & "'" & getstrBalanceFDC(GLApp.g_BegBal) & "',"
                                                Else
                                                    sSql = sSql & "'" & getstrBalanceFDC(dblBegBal) & "',"
                                                End If
                                            ' The running quantity and amount are updated inside
                                            ' the BalQty and BalPrice cases, which run once per
                                            ' row because each key appears once. Any row with a
                                            ' non-zero DebitTotal adds its quantity and amount,
                                            ' and one with a non-zero CreditTotal subtracts them,
                                            ' marker rows included. Example: opening 10 units
                                            ' worth 500; a debit of 200 for 4 units gives 14 and
                                            ' 700, price 50.
                                            Case "BalQty"
                                                If i = 0 Then
                                                    sSql = sSql & "" & GLApp.Nes(GLApp.mBegQty) & ","
                                                Else
                                                    If g_DataV.mDebit <> 0 Then dblBegQty = dblBegQty + g_DataV.mQuantity
                                                    If g_DataV.mCredit <> 0 Then dblBegQty = dblBegQty - g_DataV.mQuantity
                                                    sSql = sSql & "" & dblBegQty & ","
                                                End If
                                            ' BalPrice relies on BalQty having already updated
                                            ' dblBegQty for this row, and Balance relies on
                                            ' BalPrice having updated dblBegBal. Reordering these
                                            ' keys in _FValue would change the figures. Continuing
                                            ' the example, a credit of 100 for 2 units gives 12
                                            ' units, 600, price 50.
                                            Case "BalPrice"
                                                If i = 0 Then
                                                    sSql = sSql & "" & GLApp.Nes(VDoubleZeros(GLApp.g_BegBal, GLApp.mBegQty)) & ","
                                                Else
                                                    If g_DataV.mDebit <> 0 Then dblBegBal = dblBegBal + g_DataV.mDebit
                                                    If g_DataV.mCredit <> 0 Then dblBegBal = dblBegBal - g_DataV.mCredit
                                                    sSql = sSql & "" & VDoubleZeros(dblBegBal, dblBegQty) & ","
                                                End If
                                            Case "Balance"
                                                If i = 0 Then
                                                    sSql = sSql & "" & GLApp.Nes(GLApp.g_BegBal) & ","
                                                Else
                                                    sSql = sSql & "" & GLApp.Nes(dblBegBal) & ","
                                                End If
                                        End Select
                                    ' Rows are loaded as in the subsidiary ledger, plus settlement
                                    ' type, settlement number and the four FBeg columns. The year
                                    ' is taken from the row's date.
                                    Case FTypes.BankJnl, FTypes.CashJnl
                                        With _dt.Rows(i)
                                            g_DataV.mPeriod = GLApp.VIsDBNulls(.Item("Period"), 1)
                                            g_DataV.mAcctID = Trim(GLApp.VIsDBNulls(.Item("AccountID"), 0))
                                            g_DataV.mAcctID2 = Trim(GLApp.VIsDBNulls(.Item("AccountID2"), 0))
                                            g_DataV.mCyID = GLApp.VIsDBNulls(.Item("CurrencyID"), 0)
                                            g_DataV.mdtDate = GLApp.VIsDBNulls(.Item("dtdate"), 0)
                                            g_DataV.mGroupName = GLApp.VIsDBNulls(.Item("groupname"), 0)
                                            g_DataV.mGroupNum = GLApp.VIsDBNulls(.Item("groupnumber"), 0)
                                            g_DataV.mAmountFor = GLApp.Nes(GLApp.VIsDBNulls(.Item("AmountFor"), 1))
                                            g_DataV.mDebit = GLApp.VIsDBNulls(.Item("DebitTotal"), 1)
                                            g_DataV.mCredit = GLApp.VIsDBNulls(.Item("CreditTotal"), 1)
                                            g_DataV.mExchangeRate = GLApp.VIsDBNulls(.Item("ExchangeRate"), 1)
                                            g_DataV.mExp = GLApp.VIsDBNulls(.Item("Explanation"), 0)
                                            g_DataV.mSettleType = GLApp.VIsDBNulls(.Item("SettleType"), 0)
                                            g_DataV.mSettleNo = GLApp.VIsDBNulls(.Item("SettleNo"), 0)
                                            g_DataV.mYear = g_DataV.mdtDate.Year
                                            dblFBegDebit = GLApp.VIsDBNulls(.Item("FBegDebit"), 1)
                                            dblFBegCredit = GLApp.VIsDBNulls(.Item("FBegCredit"), 1)
                                            dblFBegDebitFor = GLApp.VIsDBNulls(.Item("FBegDebitfor"), 1)
                                            dblFBegCreditFor = GLApp.VIsDBNulls(.Item("FBegCreditfor"), 1)
                                        End With
                                        ' Marker rows save their amounts into the cn_ fields of
                                        ' GLApp. The opening row stores DebitTotal as cn_BegBal
                                        ' and CreditTotal as cn_BegBalFor. The total rows also
                                        ' store the Debitfor and Creditfor columns. These values
                                        ' persist for later rows.
                                        Select Case g_DataV.mExp
                                            Case "   期 初 余 额"
                                                GLApp.cn_BegBal = g_DataV.mDebit : GLApp.cn_BegBalFor = g_DataV.mCredit
                                            Case "   本 期 合 计"
                                                GLApp.cn_DeBal = g_DataV.mDebit : GLApp.cn_CrBal = g_DataV.mCredit
                                                GLApp.cn_DeBalFor = GLApp.VIsDBNulls(_dt.Rows(i).Item("Debitfor"), 1)
                                                GLApp.cn_CrBalFor = GLApp.VIsDBNulls(_dt.Rows(i).Item("Creditfor"), 1)
                                            Case "   本 年 累 计"
                                                GLApp.cn_YtdDeBal = g_DataV.mDebit : GLApp.cn_YtdCrBal = g_DataV.mCredit
                                                GLApp.cn_YtdDeBalFor = GLApp.VIsDBNulls(_dt.Rows(i).Item("Debitfor"), 1)
                                                GLApp.cn_YtdCrBalFor = GLApp.VIsDBNulls(_dt.Rows(i).Item("Creditfor"), 1)
                                        End Select
                                        Dim dFBal As Double, dFForBal As Double
                                        dFBal = GLApp.VIsDBNulls(_dt.Rows(i).Item("FEndBal"), 1)
                                        dFForBal = GLApp.VIsDBNulls(_dt.Rows(i).Item("FEndBalFor"), 1)
                                        ' The DebitTotal and CreditTotal slots take cn_DeBalFor,
                                        ' cn_YtdDeBalFor and their credit twins on marker rows.
                                        ' Otherwise they take the row's Nes(AmountFor) on
                                        ' whichever side is non-zero. The Debitfor and Creditfor
                                        ' slots take cn_DeBal and its twins, or the DebitTotal and
                                        ' CreditTotal columns. On row 0 all four are 0.
                                        If _iCyMode = glTypeForCy Then
                                            Select Case sFValue
                                                Case "AccountID"
                                                    sSql = sSql & "'(" & g_DataV.mAcctID & ")" & GLApp.GetAccountFullName(g_DataV.mAcctID) & "',"
                                                Case "CurrencyID"
                                                    sSql = sSql & "'" & GLApp.GetCyIDFromList("", g_DataV.mCyID) & "',"
                                                Case "dtdate"
                                                    sSql = sSql & "'" & FormatFDate() & "',"
                                                Case "groupnamenumber"
                                                    sSql = sSql & "'" & GetGroupNameNumber() & "',"
                                                Case "AccountID2"
                                                    sSql = sSql & "'" & g_DataV.mAcctID2 & " " & GLApp.GetAccountFullName(g_DataV.mAcctID2) & "',"
                                                Case "SettleType"
                                                    sSql = sSql & "'" & g_DataV.mSettleType & "',"
                                                Case "SettleNo"
                                                    sSql = sSql & "'" & g_DataV.mSettleNo & "',"
                                                Case "ExchangeRate"
                                                    sSql = sSql & "'" & g_DataV.mExchangeRate & "',"
                                                Case "AmountFor"
                                                    sSql = sSql & "" & g_DataV.mAmountFor & ","
                                                Case "Explanation"
                                                    sSql = sSql & "'" & CheckSQL(g_DataV.mExp) & "',"
                                                Case "DebitTotal"
                                                    If i = 0 Then
                                                        sSql = sSql & "0,"
                                                    Else
                                                        If g_DataV.mExp = "   本 期 合 计" Then
                                                            sSql = sSql & "" & GLApp.Nes(GLApp.cn_DeBalFor) & ","
                                                        ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                            sSql = sSql & "" & GLApp.Nes(GLApp.cn_YtdDeBalFor) & ","
                                                        ElseIf g_DataV.mDebit <> 0 Then
                                                            sSql = sSql & "" & g_DataV.mAmountFor & ","
                                                        Else
                                                            sSql = sSql & "0,"
                                                        End If
                                                    End If
                                                Case "Debitfor"
                                                    If i = 0 Then
                                                        sSql = sSql & "0,"
                                                    Else
                                                        If g_DataV.mExp = "   本 期 合 计" Then
                                                            sSql = sSql & "" & GLApp.Nes(GLApp.cn_DeBal) & ","
                                                        ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                            sSql = sSql & "" & GLApp.Nes(GLApp.cn_YtdDeBal) & ","
                                                        Else
                                                            sSql = sSql & "" & g_DataV.mDebit & ","
                                                        End If
                                                    End If
                                                Case "CreditTotal"
                                                    If i = 0 Then
                                                        sSql = sSql & "0,"
                                                    Else
                                                        If g_DataV.mExp = "   本 期 合 计" Then
                                                            sSql = sSql & "" & GLApp.Nes(GLApp.cn_CrBalFor) & ","
                                                        ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                            sSql = sSql & "" & GLApp.Nes(GLApp.cn_YtdCrBalFor) & ","
                                                        ElseIf g_DataV.mCredit <> 0 Then
                                                            sSql = sSql & "" & g_DataV.mAmountFor & ","
                                                        Else
                                                            sSql = sSql & "0,"
                                                        End If
                                                    End If
                                                Case "Creditfor"
                                                    If i = 0 Then
                                                        sSql = sSql & "0,"
                                                    ElseIf g_DataV.mExp = "   本 期 合 计" Then
                                                        sSql = sSql & "" & GLApp.Nes(GLApp.cn_CrBal) & ","
                                                    ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                        sSql = sSql & "" & GLApp.Nes(GLApp.cn_YtdCrBal) & ","
                                                    Else
                                                        sSql = sSql & "" & g_DataV.mCredit & ","
                                                    End If
                                                ' From row 1 on, direction follows the row's
                                                ' FEndBalFor value. On row 0 it follows cn_BegBal,
                                                ' which is the opening row's DebitTotal when row 0
                                                ' carries the opening-balance text.
                                                Case "DC"
                                                    If i = 0 Then
                                                        sSql = sSql & "'" & getstrBalanceFDC(GLApp.cn_BegBal) & "',"
                                                    Else
                                                        sSql = sSql & "'" & getstrBalanceFDC(dFForBal) & "',"
                                                    End If
                                                ' The two balance slots are crossed. FEndBal
                                                ' receives cn_BegBalFor on row 0 and the row's
                                                ' FEndBalFor later. FEndBalFor receives cn_BegBal on
                                                ' row 0 and the row's FEndBal later.
                                                Case "FEndBal"
                                                    If i = 0 Then
                                                        sSql = sSql & "" & GLApp.Nes(GLApp.cn_BegBalFor) & ","
                                                    Else
                                                        sSql = sSql & "" & GLApp.Nes(dFForBal) & ","
                                                    End If
                                                Case "FEndBalFor"
                                                    If i = 0 Then
                                                        sSql = sSql & "" & GLApp.Nes(GLApp.cn_BegBal) & ","
                                                    Else
                                                        sSql = sSql & "" & GLApp.Nes(dFBal) & ","
                                                    End If
                                            End Select
                                        Else
                                            ' In the base layout, debit and credit come from
                                            ' DebitTotal and CreditTotal or from the saved cn_
                                            ' totals. Direction and the single balance column use
                                            ' cn_BegBal on row 0 and the row's FEndBalFor value
                                            ' afterwards. AmountFor is still written, as
                                            ' Nes(AmountFor).
                                            Select Case sFValue
                                                Case "AccountID"
                                                    sSql = sSql & "'(" & g_DataV.mAcctID & ")" & GLApp.GetAccountFullName(g_DataV.mAcctID) & "',"
                                                Case "CurrencyID"
                                                    sSql = sSql & "'" & GLApp.GetCyIDFromList("", g_DataV.mCyID) & "',"
                                                Case "dtdate"
                                                    sSql = sSql & "'" & FormatFDate() & "',"
                                                Case "groupnamenumber"
                                                    sSql = sSql & "'" & GetGroupNameNumber() & "',"
                                                Case "AccountID2"
                                                    sSql = sSql & "'" & g_DataV.mAcctID2 & " " & GLApp.GetAccountFullName(g_DataV.mAcctID2) & "',"
                                                Case "Explanation"
                                                    sSql = sSql & "'" & CheckSQL(g_DataV.mExp) & "',"
                                                Case "SettleType"
                                                    sSql = sSql & "'" & g_DataV.mSettleType & "',"
                                                Case "SettleNo"
                                                    sSql = sSql & "'" & g_DataV.mSettleNo & "',"
                                                Case "ExchangeRate"
                                                    sSql = sSql & "'" & g_DataV.mExchangeRate & "',"
                                                Case "AmountFor"
                                                    sSql = sSql & "" & g_DataV.mAmountFor & ","
                                                Case "DebitTotal"
                                                    If i = 0 Then
                                                        sSql = sSql & "0,"
                                                    Else
                                                        If g_DataV.mExp = "   本 期 合 计" Then
                                                            sSql = sSql & "" & GLApp.cn_DeBal & ","
                                                        ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                            sSql = sSql & "" & GLApp.cn_YtdDeBal & ","
                                                        Else
                                                            sSql = sSql & "" & g_DataV.mDebit & ","
                                                        End If
                                                    End If
                                                Case "CreditTotal"
                                                    If i = 0 Then
                                                        sSql = sSql & "0,"
                                                    Else
                                                        If g_DataV.mExp = "   本 期 合 计" Then
                                                            sSql = sSql & "" & GLApp.cn_CrBal & ","
                                                        ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                            sSql = sSql & "" & GLApp.cn_YtdCrBal & ","
                                                        Else
                                                            sSql = sSql & "" & g_DataV.mCredit & ","
                                                        End If
                                                    End If
                                                Case "DC"
                                                    If i = 0 Then
                                                        sSql = sSql & "'" & getstrBalanceFDC(GLApp.cn_BegBal) & "',"
                                                    Else
                                                        sSql = sSql & "'" & getstrBalanceFDC(dFForBal) & "',"
                                                    End If
                                                Case "FEndBal"
                                                    If i = 0 Then
                                                        sSql = sSql & "" & GLApp.Nes(GLApp.cn_BegBal) & ","
                                                    Else
                                                        sSql = sSql & "" & GLApp.Nes(dFForBal) & ","
                                                    End If
                                            End Select
                                        End If
                                    Case FTypes.MCLdg
                                        p1 = _mMCLCol.Split(",")(1)
                                        iCol = _mMCLCol.Split(",")(2)
                                        dblColDeBal = Convert.ToDouble(_mMCLCol.Split(",")(3))
                                        dblColCrBal = Convert.ToDouble(_mMCLCol.Split(",")(4))
                                        With _dt.Rows(i)
                                            g_DataV.mPeriod = GLApp.VIsDBNulls(.Item("period"), 1)
                                            g_DataV.mdtDate = GLApp.VIsDBNulls(.Item("dtdate"), 0)
                                            g_DataV.mGroupName = GLApp.VIsDBNulls(.Item("groupname"), 0)
                                            g_DataV.mGroupNum = GLApp.VIsDBNulls(.Item("groupnumber"), 0)
                                            g_DataV.mExp = GLApp.VIsDBNulls(.Item("Explanation"), 0)
                                            g_DataV.mCyID = GLApp.VIsDBNulls(.Item("CurrencyID"), 0)
                                            g_DataV.mExchangeRate = GLApp.VIsDBNulls(.Item("ExchangeRate"), 1)
                                            g_DataV.mDebit = GLApp.VIsDBNulls(.Item("DebitTotal"), 1)
                                            g_DataV.mCredit = GLApp.VIsDBNulls(.Item("CreditTotal"), 1)
                                            g_DataV.mYear = g_DataV.mdtDate.Year
                                            dblEndBal = GLApp.VIsDBNulls(.Item("FEndBal"), 1)
                                            ' Each period sum covers every row of _dt whose period
                                            ' equals this row's period, marker rows included. The
                                            ' filter quotes the period as text, for example
                                            ' period='3'. Both sums are recomputed for each key of
                                            ' each row.
                                            dblSumD = _dt.Compute("sum(DebitTotal)", "period='" & g_DataV.mPeriod & "'")
                                            dblSumC = _dt.Compute("sum(CreditTotal)", "period='" & g_DataV.mPeriod & "'")
                                        End With
                                        Select Case sFValue
                                            Case "MCLName"
                                                sSql = sSql & "'" & _mMCLCol.Split(",")(0) & "',"
                                            Case "CurrencyID"
                                                sSql = sSql & "'" & GLApp.GetCyIDFromList("", g_DataV.mCyID) & "',"
                                            Case "dtdate"
                                                sSql = sSql & "'" & FormatFDate() & "',"
                                            Case "groupnamenumber"
                                                sSql = sSql & "'" & GetGroupNameNumber() & "',"
                                            Case "Explanation"
                                                sSql = sSql & "'" & CheckSQL(g_DataV.mExp) & "',"
                                            ' Row 0 gets 0, and the period-total row shows the
                                            ' period sum. The year-to-date row shows the larger of
                                            ' the period sum and the floor from _mMCLCol, so a sum
                                            ' of 300 against a floor of 1200 gives 1200. A
                                            ' period-end row gets 0, and other rows get their own
                                            ' amount without gFormat.
                                            Case "DebitTotal"
                                                If i = 0 Then
                                                    sSql = sSql & "0,"
                                                Else
                                                    If g_DataV.mExp = "   本 期 合 计" Then
                                                        sSql = sSql & "" & GLApp.gFormat(dblSumD) & ","
                                                    ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                        If dblSumD > dblColDeBal Then
                                                            sSql = sSql & "" & GLApp.gFormat(dblSumD) & ","
                                                        Else
                                                            sSql = sSql & "" & GLApp.gFormat(dblColDeBal) & ","
                                                        End If
                                                    ElseIf g_DataV.mExp = "   期 末 余 额" Then
                                                        sSql = sSql & "0,"
                                                    Else
                                                        sSql = sSql & "" & g_DataV.mDebit & ","
                                                    End If
                                                End If
                                            Case "CreditTotal"
                                                If i = 0 Then
                                                    sSql = sSql & "0,"
                                                Else
                                                    If g_DataV.mExp = "   本 期 合 计" Then
                                                        sSql = sSql & "" & GLApp.gFormat(dblSumC) & ","
                                                    ElseIf g_DataV.mExp = "   本 年 累 计" Then
                                                        If dblSumC > dblColCrBal Then
                                                            sSql = sSql & "" & GLApp.gFormat(dblSumC) & ","
                                                        Else
                                                            sSql = sSql & "" & GLApp.gFormat(dblColCrBal) & ","
                                                        End If
                                                    ElseIf g_DataV.mExp = "   期 末 余 额" Then
                                                        sSql = sSql & "0,"
                                                    Else
                                                        sSql = sSql & "" & g_DataV.mCredit & ","
                                                    End If
                                                End If
                                            ' Direction and balance come from each row's FEndBal,
                                            ' with no special handling for the first row.
                                            Case "DC"
                                                sSql = sSql & "'" & getstrBalanceFDC(dblEndBal) & "',"
                                            Case "FEndBal"
                                                sSql = sSql & "" & GLApp.Nes(dblEndBal) & ","
                                            ' All remaining keys, FCol1 to FColN among them, are
                                            ' copied bare from the same-named _dt column, which
                                            ' makes them number values.
                                            Case Else
                                                sSql &= "" & GLApp.VIsDBNulls(_dt.Rows(i).Item(sFValue), 0) & ","
                                        End Select
                                End Select
                            Next
                            ' Dropping the final comma and closing the list gives, for example,
                            ' Insert Into [sheet] ([期间],[日期],...) Values('3','...',100.5,...).
                            sSql = Left(sSql, Len(sSql) - 1) & ")"
                            cCmd.Add(sSql)
                        Next
                        ' All statements run in one call on the open connection. A result of -1
                        ' means failure: the message is shown, the status text is cleared, and the
                        ' Finally block still closes the connection.
                        If ExecuteNonQuerys(cCmd, oCnn) = -1 Then MessageBox.Show("引出Excel出错。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Stop) : SetMsgString("") : Exit Sub
                    End If
                Catch ex As Exception
                    ' Any exception while building or running the statements ends the call.
                    ' Examples are a missing DataTable column, a short _tFind or an unparseable
                    ' _mMCLCol item. The exception is logged in full and reported under code
                    ' 00001.
                    WriteErrorLogs(ex.ToString()) : MsgShow(ex, "00001", "引出Excel失败。", "") : SetMsgString("") : Exit Sub
                Finally
                    ' This runs on every path out of the Try, including each Exit Sub inside it,
                    ' so the workbook connection is released whether the export succeeds or not.
                    If oCnn IsNot Nothing Then oCnn.Close() : oCnn.Dispose()
                End Try
                ' This is reached only when the Try block finished without an Exit Sub. Every
                ' error path exits earlier, so the success message never follows an error message.
                SetMsgString("")
                MessageBox.Show("引出Excel成功。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Divides Bal by Qty and formats the result with gFormat. It returns 0 when either value is
    ''' zero, so no infinity or NaN reaches the workbook; 700 and 14 give 50. Both parameters are
    ''' ByRef but never assigned. On an exception it logs the error and returns 0, the function's
    ''' default value.
    ''' </summary>
    Private Function VDoubleZeros(ByRef Bal As Double, ByRef Qty As Double) As Double
        Try
            If Bal = 0 Or Qty = 0 Then VDoubleZeros = 0 : Exit Function
            VDoubleZeros = GLApp.gFormat(Bal / Qty)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString())
        End Try
    End Function
End Module
