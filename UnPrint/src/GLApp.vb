' Shared ledger helpers for a general-ledger and cashier module. Account, currency, balance,
' voucher and item-class data are loaded lazily into module-level DataTable caches and filtered in
' memory with Select and Compute. Other lookups query the database directly through SelectRecord,
' building SQL text with MakeSQLString-escaped values. The balance getters return only a Boolean;
' they zero and then fill the public g_*, m*Qty and cn_* fields, so callers must read those fields
' straight after the call, before another getter overwrites them. The caches are filled on first
' use by the getdt* functions and all dropped by ClosedConnection, which getConnection runs before
' opening, so data reloads after each reconnect. Many functions catch errors, log them through
' WriteErrorLogs, sometimes show a numbered message, and return an empty or default value.
Imports System.Data.OleDb

Module GLApp
    '变量定义区
    '定义全局变量用于保存科目当月发生额和余额
    Public g_BegBal As Double, g_DeBal As Double, g_CrBal As Double, g_YtdDeBal As Double, g_YtdCrBal As Double, g_EndBal As Double       '本币
    ''' <summary>
    ''' Two sets of period figures for one account: the g_* set without a suffix is filled from
    ''' V_Balance rows with Base=0 and this B set from rows with Base=-1. GetAcctBalance and
    ''' GetAcct_ItemBalance reset both sets to zero before reading, so they hold only the latest
    ''' call's result.
    ''' </summary>
    Public g_BegBalB As Double, g_DeBalB As Double, g_CrBalB As Double, g_YtdDeBalB As Double, g_YtdCrBalB As Double, g_EndBalB As Double '外币
    ''' <summary>
    ''' Quantity figures written by GetAcctQtyBal; they stay zero when no QtyBal row matches the
    ''' filter.
    ''' </summary>
    Public mBegQty As Double, mDeQty As Double, mCrQty As Double, mYtdDeQty As Double, mYtdCrQty As Double, mEndQty As Double   '数量
    ''' <summary>
    ''' Day totals written by GetDaySumDebitCredit for one account, currency and date, read from the
    ''' cached V_Voucher rows.
    ''' </summary>
    Public g_DeBalST As Double, g_CrBalST As Double                                 '某个时间段科目的借贷合计数，防止结账时出现借贷不平的数据
    ''' <summary>
    ''' Cashier figures written by GetCn_AcctBal, taken either from a V_cn_Bal row or, when none
    ''' matches, from sums over the cn_xj_yhrjz journal rows.
    ''' </summary>
    Public cn_BegBal As Double, cn_DeBal As Double, cn_CrBal As Double, cn_YtdDeBal As Double, cn_YtdCrBal As Double, cn_EndBal As Double '出纳本币
    ''' <summary>
    ''' Original-currency counterparts, taken from the *For columns of V_cn_Bal or from AmountFor
    ''' sums.
    ''' </summary>
    Public cn_BegBalFor As Double, cn_DeBalFor As Double, cn_CrBalFor As Double, cn_YtdDeBalFor As Double, cn_YtdCrBalFor As Double, cn_EndBalFor As Double '出纳外币
    ''' <summary>
    ''' The ST pair is written by getCn_DCDay. The four Beg* values are written only by
    ''' GetCn_AcctBal and stay zero when no V_cn_Bal row matches.
    ''' </summary>
    Public cn_DeBalST As Double, cn_CrBalST As Double, cn_BegDeBal As Double, cn_BegCrBal As Double, cn_BegDeBalFor As Double, cn_BegCrBalFor As Double    '某个时间天数内发生的借贷合计数

    Public BPw As String
    Public OPw As String    '数据库打开密码
    ''' <summary>
    ''' Table caches. Each field is Nothing until its getdt* function loads it and is set back to
    ''' Nothing by ClosedConnection. Callers test for Nothing before loading, so a loaded table is
    ''' reused until the next reconnect and does not see rows written since.
    ''' </summary>
    Dim dtAcct As DataTable, dtCy As DataTable
    Public dtVchDate As DataTable, dtBal As DataTable
    Dim dtQtyBal As DataTable, dtItemClass As DataTable
    Public dtVoucher As DataTable, dtMclHd As DataTable, dtcn_date As DataTable
    Dim dtcn_Bal As DataTable
    Public dtcn_Acct As DataTable
    Dim dtxjyhrjz As DataTable
    Public dtVchGroup As DataTable
    ''' <summary>
    ''' A field initializer, so GetRndString runs once when the module is first used; the key then
    ''' stays the same for the process unless reassigned.
    ''' </summary>
    Public PwEncryptKey As String = GetRndString(8) '密钥必须为8位;而且不能含中文
    '<summary>
    '设置分录簿字体
    '</summary>
    '<param name="FrmNames">设置字体的窗体名称</param>
    '<returns>返回设置后的字体Font</returns>
    Function SetLedgerFont(ByVal FrmNames As String) As Font
        ' With On Error Resume Next a failing statement is skipped rather than raised, so a
        ' failure while showing the dialog or writing the setting can leave the result as Nothing.
        On Error Resume Next
        Dim dlgFont As FontDialog
        dlgFont = New FontDialog()
        dlgFont.ShowEffects = False
        ' Preloads the dialog with the stored font, so the user edits the current setting rather
        ' than a default.
        dlgFont.Font = getLedgerFont(FrmNames)
        If dlgFont.ShowDialog <> DialogResult.OK Then Exit Function
        ' The setting is saved under the form name as "name,size,style", the order getLedgerFont
        ' splits back. For example, a bold 10.5 point Arial is saved as "Arial,10.5,1" because
        ' FontStyle.Bold is 1.
        WriteIni(FrmNames, dlgFont.Font.Name & "," & dlgFont.Font.Size & "," & CInt(dlgFont.Font.Style), "")
        ' Reached only after OK. Cancel exits earlier with a Nothing result, so callers should
        ' keep their current font when they get Nothing.
        SetLedgerFont = dlgFont.Font
    End Function

    '<summary>
    '读取分录薄设置的字体
    '</summary>
    '<param name="frmNames"></param>
    '<returns></returns>
    '<remarks></remarks>
    Function getLedgerFont(ByVal frmNames As String) As Font
        On Error Resume Next
        Dim str() As String
        Dim LDFont As String
        Dim LDName As String
        Dim LDSize As Single
        Dim LDStyle As Integer
        ' The default is assigned first. When nothing is stored, or a later statement fails and is
        ' skipped under On Error Resume Next, this 9 point regular font is the result.
        getLedgerFont = New Font("宋体", 9, FontStyle.Regular)
        LDFont = ReadIni(frmNames, "")
        If LDFont = "" Then Exit Function
        ' Splitting on commas gives name, size and style in that order.
        str = LDFont.Split(",")
        '数组的值依次为：字体名 ，字号，字型。
        If str.Length > 0 Then
            LDName = str(0)
            ' These use implicit string-to-number conversions. If only the style part is missing,
            ' LDStyle stays 0 and a regular font is built. If the size is missing too, LDSize
            ' stays 0, the Font constructor rejects a zero size, that statement is skipped, and
            ' the default from above remains.
            LDSize = str(1)
            LDStyle = str(2)
            getLedgerFont = New Font(LDName, LDSize, CType(LDStyle, FontStyle))
        End If
    End Function
    '<summary>
    '填充币别列表
    '</summary>
    '<param name="lst">列表辅助控件</param>
    '<param name="fIncBase">是否包含综合本位币</param>
    '<param name="fIncAll">是否包含所有币别项</param>
    '<returns></returns>
    '<remarks></remarks>
    Function FillCyList(ByVal lst As System.Windows.Forms.ComboBox, ByVal fIncBase As Boolean, ByVal fIncAll As Boolean) As Boolean
        Try
            Dim szCy As String
            Dim rowcy As Integer
            '清空list列表的内容
            If lst.Items.Count > 0 Then lst.Items.Clear()
            ' Loads the shared currency cache on first use; later calls reuse it until
            ' ClosedConnection clears it.
            If dtCy Is Nothing Then dtCy = getdtCy()
            If dtCy.Rows.Count = 0 Then Return False
            szCy = String.Empty
            ' Rows follow the "order by isbwb" of getdtCy. The composite base-currency row is
            ' skipped here, so that entry appears at most once, after the real currencies, and
            ' only when fIncBase asks for it.
            For rowcy = 0 To dtCy.Rows.Count - 1
                szCy = Trim(VIsDBNulls(dtCy.Rows(rowcy).Item("CurrencyName"), 0))
                If szCy <> "综合本位币" Then lst.Items.Add(VIsDBNulls(szCy)) '如果币种不等于综合本位币就加入到lst中
            Next
            ' The two extra entries are added only when at least one real currency was listed. A
            ' table holding only the composite row therefore leaves the list empty, yet the
            ' function still returns True.
            If lst.Items.Count >= 1 Then
                '添加综合本位币和所有币别
                If fIncBase Then lst.Items.Add("综合本位币") '添加综合本位币到lst
                If fIncAll Then lst.Items.Add("(所有币别)") '添加所有币别到lst
            End If
            ' Re-selects the item matching the text the combo box already shows. FindString
            ' returns -1 when no item starts with that text, and index -1 clears the selection.
            lst.SelectedIndex = lst.FindString(lst.Text)
            Return True
        Catch Excp As Exception
            ' Any failure, such as a missing CurrencyName column, is logged, shown with code 16002
            ' and reported as False.
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16002", "填充币别错误。", "")
            Return False
        End Try
    End Function
    '<summary>
    '由币别名称获取币别ID，或由币别ID获取币别名称
    '</summary>
    '<param name="CyName">币别名称</param>
    '<param name="CyID">币别ID</param>
    '<returns></returns>
    '<remarks></remarks>
    Function GetCyIDFromList(Optional ByVal CyName As String = "", Optional ByVal CyID As String = "") As String
        ' Two-way lookup on the cached currency table. With no name, the ID is looked up and its
        ' name returned; with a name, its ID is returned, so a name wins when both are passed. An
        ' empty table or no match gives "".
        Dim rowcy() As DataRow
        Try
            GetCyIDFromList = String.Empty
            If dtCy Is Nothing Then dtCy = getdtCy()
            If dtCy.Rows.Count = 0 Then Return ""
            If CyName = "" Then
                ' The first matching row is used, so duplicate IDs or names resolve to whichever
                ' row comes first in the cache.
                rowcy = dtCy.Select("CurrencyID='" & CyID & "'")
                If rowcy IsNot Nothing Then
                    If rowcy.Length = 0 Then Return ""
                    GetCyIDFromList = rowcy(0).Item("CurrencyName")
                    rowcy = Nothing
                End If
            Else
                rowcy = dtCy.Select("CurrencyName='" & CyName & "'")
                If rowcy IsNot Nothing Then
                    If rowcy.Length = 0 Then Return ""
                    GetCyIDFromList = rowcy(0).Item("CurrencyID")
                    rowcy = Nothing
                End If
            End If
            ' The Trim covers both branches because the result is held in the function-name
            ' variable until here.
            Return Trim(GetCyIDFromList)
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16003", "获取币别ID出错！", "")
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Unlike getdtCy and the other caching getters, this requeries VoucherGroup on every call.
    ''' Under On Error Resume Next a failed query skips the assignment, leaving the previous table
    ''' in place, or Nothing on a first load.
    ''' </summary>
    Function getdtVchGroup() As DataTable
        On Error Resume Next
        dtVchGroup = SelectRecord("select * from VoucherGroup").Tables(0)
        If dtVchGroup Is Nothing Then Return Nothing
        Return dtVchGroup
    End Function
    ''' <summary>
    ''' Requeries cn_Account on every call, with the same failure behaviour as getdtVchGroup.
    ''' </summary>
    Function getdtcn_Acct() As DataTable
        On Error Resume Next
        dtcn_Acct = SelectRecord("select * from cn_Account").Tables(0)
        If dtcn_Acct Is Nothing Then Return Nothing
        Return dtcn_Acct
    End Function
    ''' <summary>
    ''' Requeries on every call, but the lookups in this module call it only when dtAcct is Nothing,
    ''' so the account table loads once per connection.
    ''' </summary>
    Private Function getdtAcct() As DataTable
        On Error Resume Next
        dtAcct = SelectRecord("select * from account").Tables(0)
        If dtAcct Is Nothing Then Return Nothing
        Return dtAcct
    End Function
    ''' <summary>
    ''' Requeries V_MultiHead into the public dtMclHd field on every call.
    ''' </summary>
    Function getdtMclHd() As DataTable
        On Error Resume Next
        dtMclHd = SelectRecord("select * from V_MultiHead").Tables(0)
        If dtMclHd Is Nothing Then Return Nothing
        Return dtMclHd
    End Function
    ''' <summary>
    ''' Caching getter: an existing table is returned without querying. The isbwb ordering decides
    ''' the order in which FillCyList adds currencies.
    ''' </summary>
    Function getdtCy() As DataTable
        On Error Resume Next
        If dtCy IsNot Nothing Then Return dtCy
        dtCy = SelectRecord("select * from glcy order by isbwb").Tables(0)
        If dtCy Is Nothing Then Return Nothing
        Return dtCy
    End Function
    ''' <summary>
    ''' Cached V_Voucher rows feed the filters in GetAcctBalance, GetDaySumDebitCredit and
    ''' getExplanation. Vouchers saved after loading are not seen until the cache is cleared.
    ''' </summary>
    Function getdtVoucher() As DataTable
        On Error Resume Next
        If dtVoucher IsNot Nothing Then Return dtVoucher
        dtVoucher = SelectRecord("select * from V_Voucher ").Tables(0)
        If dtVoucher Is Nothing Then Return Nothing
        Return dtVoucher
    End Function
    ''' <summary>
    ''' Cached journal rows, used by GetCn_AcctBal only when V_cn_Bal has no matching row.
    ''' </summary>
    Private Function getdtxjyhrjz() As DataTable
        On Error Resume Next
        If dtxjyhrjz IsNot Nothing Then Return dtxjyhrjz
        dtxjyhrjz = SelectRecord("select * from cn_xj_yhrjz").Tables(0)
        If dtxjyhrjz Is Nothing Then Return Nothing
        Return dtxjyhrjz
    End Function
    ''' <summary>
    ''' Cached; glGetSysParam takes the supply-subsystem period from the first row.
    ''' </summary>
    Function getdtVchDate() As DataTable
        On Error Resume Next
        If dtVchDate IsNot Nothing Then Return dtVchDate
        dtVchDate = SelectRecord("select * from V_Vchdate").Tables(0)
        If dtVchDate Is Nothing Then Return Nothing
        Return dtVchDate
    End Function
    ''' <summary>
    ''' Cached cashier balances filtered in memory by GetCn_AcctBal.
    ''' </summary>
    Private Function getdtcn_Bal() As DataTable
        On Error Resume Next
        If dtcn_Bal IsNot Nothing Then Return dtcn_Bal
        dtcn_Bal = SelectRecord("select * from V_cn_Bal").Tables(0)
        If dtcn_Bal Is Nothing Then Return Nothing
        Return dtcn_Bal
    End Function
    ''' <summary>
    ''' Cached V_rjzDate rows, kept in the public dtcn_date field for use outside this module.
    ''' </summary>
    Function getdtcn_Date() As DataTable
        On Error Resume Next
        If dtcn_date IsNot Nothing Then Return dtcn_date
        dtcn_date = SelectRecord("select * from V_rjzDate").Tables(0)
        If dtcn_date Is Nothing Then Return Nothing
        Return dtcn_date
    End Function
    ''' <summary>
    ''' Cached V_Balance rows, filtered in memory by GetAcctBalance. GetAcct_ItemBalance queries
    ''' V_Balance directly instead, so it reads current data.
    ''' </summary>
    Function getdtBal() As DataTable
        On Error Resume Next
        If dtBal IsNot Nothing Then Return dtBal
        dtBal = SelectRecord("select * from V_Balance").Tables(0)
        If dtBal Is Nothing Then Return Nothing
        Return dtBal
    End Function
    ''' <summary>
    ''' Cached QtyBal rows used by GetAcctQtyBal.
    ''' </summary>
    Private Function getdtQtyBal() As DataTable
        On Error Resume Next
        If dtQtyBal IsNot Nothing Then Return dtQtyBal
        dtQtyBal = SelectRecord("select * from QtyBal").Tables(0)
        If dtQtyBal Is Nothing Then Return Nothing
        Return dtQtyBal
    End Function
    ''' <summary>
    ''' Requeries on every call and keeps only item classes that have at least one Item row, ordered
    ''' by numberID. FillItemClassList, CheckedkIsItems and getStrItemClass therefore see used
    ''' classes only.
    ''' </summary>
    Private Function getdtItemClass() As DataTable
        On Error Resume Next
        dtItemClass = SelectRecord("SELECT * from itemclass where itemclassid in(select distinct itemclassid from item) order by numberID").Tables(0)
        If dtItemClass Is Nothing Then Return Nothing
        Return dtItemClass
    End Function
    '<summary>
    '关闭数据库连接并清除所有dt内存
    '</summary>
    Sub ClosedConnection()
        Try
            ' Only an open connection is closed and disposed. The object reference itself is kept,
            ' and getConnection reuses it.
            If Not oOlecon Is Nothing Then
                If oOlecon.State <> ConnectionState.Closed Then
                    oOlecon.Close()
                    oOlecon.Dispose()
                End If
            End If
            '清空所有datatable
            dtAcct = Nothing
            ' After the connection is closed, every table field declared above is set to Nothing
            ' so the next lookup reloads from the database. A cache added to this module needs
            ' resetting here too. If Close throws, the catch skips these resets.
            dtCy = Nothing
            dtVchDate = Nothing
            dtBal = Nothing
            dtQtyBal = Nothing
            dtItemClass = Nothing
            dtVoucher = Nothing
            dtMclHd = Nothing
            dtcn_date = Nothing
            dtcn_Bal = Nothing
            dtcn_Acct = Nothing
            dtxjyhrjz = Nothing
            dtVchGroup = Nothing
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
        End Try
    End Sub

    Sub getConnection()
        Try
            ' ClosedConnection runs first, so both the old connection and all cached tables are
            ' dropped before a new database is opened. Lookups then cannot mix rows from a
            ' previous connection with the new one. A new connection object is created only when
            ' none exists.
            Dim ConnectionString As String
            '先关闭
            ClosedConnection() '先关闭数据库的连接
            '打开数据库
            If oOlecon Is Nothing Then oOlecon = New OleDb.OleDbConnection
            ConnectionString = GetConnectionString(DataBaseType.NPwdAccess)
            oOlecon.ConnectionString = ConnectionString
            oOlecon.Open()
        Catch Excp As Exception
            ' Failures are only logged, so a caller cannot tell from this Sub whether the
            ' connection opened.
            WriteErrorLogs(Excp.ToString)
        End Try
    End Sub
    '<summary>
    '  获取科目类型。
    '</summary>
    '<param name="AcctID">科目编号。</param>
    '<returns>0 ：科目不存在,1 ：资料类，2 ：损益类，3 ：资产类，4 ：负债类。5 ：权益类，“”。</returns>
    '<remarks>备注</remarks>
    Function getAcctType(ByVal AcctID As String) As Integer
        Dim rowset() As DataRow
        Try
            ' The type is the first character of the account's GroupID turned into an integer; for
            ' example, GroupID "301" gives 3. An empty ID or an unknown account leaves the default
            ' 0.
            If AcctID = String.Empty Then Return 0
            If dtAcct Is Nothing Then dtAcct = getdtAcct()
            rowset = dtAcct.Select("NumberID='" & AcctID & "'")
            If rowset Is Nothing Then Return 0
            ' A non-numeric first character makes CInt fail; the catch then shows code 16025 and
            ' the function returns its default 0.
            If rowset.Length > 0 Then getAcctType = CInt((Mid$(CStr(rowset(0).Item("GroupID")), (1), (1))))
            rowset = Nothing
            Return getAcctType
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16025", "获取科目类出错。", "")
        End Try
    End Function
    '<summary>
    '获取科目方向
    '</summary>
    '<param name="AcctID">科目编号</param>
    '<returns>返回科目方向，若为借返回"借"若为贷返回"贷"，若为平则返回"平"</returns>
    '<remarks></remarks>
    Function GetAccountDC(ByVal AcctID As String) As String
        ' Preset to the balanced marker so that empty, unknown and failing lookups all return it.
        GetAccountDC = "平"
        Try
            If AcctID = String.Empty Then Return GetAccountDC
            If dtAcct Is Nothing Then dtAcct = getdtAcct()
            Dim rowset() As DataRow
            Dim mDC As Integer
            rowset = dtAcct.Select("NumberID='" & AcctID & "'")
            If rowset Is Nothing Then Return GetAccountDC
            If rowset.Length = 0 Then Return GetAccountDC
            mDC = CInt(rowset(0).Item("DC"))

            ' Only DC = 1 gives the debit marker. Any other stored value, 0 or -1 included, gives
            ' the credit marker.
            If mDC = 1 Then
                GetAccountDC = "借"
            Else
                GetAccountDC = "贷"
            End If
            rowset = Nothing
            '释放内存
            Return GetAccountDC
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16004", "获取科目方向出错！", "")
            Return GetAccountDC
        End Try
    End Function
    '<summary>
    '检查币别是否是本位币(通过币别编号isbwb=true)
    '</summary>
    '<param name="CyID">币别id</param>
    '<returns></returns>
    '<remarks></remarks>
    Function CheckCurrencyIsBWB(ByRef CyID As String) As Boolean
        Try
            Dim rowcy() As DataRow
            If CyID = String.Empty Then Return False
            If dtCy Is Nothing Then dtCy = getdtCy()
            ' -1 is the value the currency table holds for its base-currency flag, the same test
            ' used by GetCyTypeFromList and glGetSysParam. The ID must match exactly.
            rowcy = dtCy.Select("currencyID='" & CyID & "' and isBWB=-1")
            If rowcy IsNot Nothing Then
                If rowcy.Length = 0 Then Return False
                rowcy = Nothing
                '释放内存
            End If
            ' Reached only after a matching row was found, because an empty result array returns
            ' False above.
            Return True
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            Return False
        End Try
    End Function
    '<summary>检查核算项目是否存在</summary>
    '<returns></returns>
    '<remarks></remarks>
    Function CheckedkIsItems() As Boolean
        Try
            '检查是否有核算项目
            If dtItemClass Is Nothing Then dtItemClass = getdtItemClass()
            ' Exactly one loaded class counts as no item accounting. Zero rows, like two or more,
            ' return True.
            If dtItemClass.Rows.Count = 1 Then Return False
            Return True
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            Return False
        End Try
    End Function
    '<summary>
    '检查科目是否存在
    '</summary>
    '<param name="mAcctID">科目代码</param>
    '<returns>如果科目存在，则返回True，否则返回False。
    '如果读取数据出现错误，则返回False，并记录错误日志。</returns>
    '<remarks></remarks>
    Function CheckedkIsAcct(ByRef mAcctID As String) As Boolean
        Try
            Dim rowset() As DataRow
            ' Exit Function returns the default False, the same as for an unknown account.
            If mAcctID = "" Then Exit Function
            If dtAcct Is Nothing Then dtAcct = getdtAcct()
            ' Only whether a NumberID match exists matters; no column of the row is read.
            rowset = dtAcct.Select("NumberID='" & mAcctID & "'")
            If rowset Is Nothing Then Return False
            If rowset.Length = 0 Then Return False
            CheckedkIsAcct = True
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            CheckedkIsAcct = False
        End Try

    End Function
    '<summary>获取多栏账代码</summary>
    '<param name="mName">多栏账名称</param>
    '<returns>如果成功，返回多栏账代码，否则返回0</returns>
    '<remarks>描述</remarks>
    Function GetMultiColLedger(ByVal mName As String) As Integer
        Try
            Dim dataset As DataSet
            ' MakeSQLString doubles quotes so the name can sit inside the SQL literal. "top 1"
            ' means duplicate ledger names resolve to a single row.
            dataset = SelectRecord("select top 1 * from MultiColumnLedger where LedgerName='" & MakeSQLString(mName) & "'")
            If dataset Is Nothing Then Return 0
            If dataset.Tables(0).Rows.Count = 0 Then Return 0
            ' A null LedgerID becomes 0, the same value returned when nothing is found.
            GetMultiColLedger = VIsDBNulls(dataset.Tables(0).Rows(0).Item("LedgerID"), 1)
            dataset = Nothing
            Return GetMultiColLedger
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16005", "获取多栏账ID出错！", "")
        End Try
    End Function
    '<summary>
    '获取科目的数量数据
    '</summary>
    '<param name="mFyear">会计年度</param>
    '<param name="mPeriod">期间</param>
    '<param name="strAcct">科目代码</param>
    '<param name="strDetailNum">项目名称</param>
    '<returns></returns>
    '<remarks></remarks>
    Function GetAcctQtyBal(ByVal mFyear As Integer, ByVal mPeriod As Integer, ByVal strAcct As String, Optional ByVal strDetailNum As String = "") As Boolean
        '取数量
        Try
            Dim rowsQty() As DataRow
            Dim rsstemp As String
            ' Resetting first means a missing row leaves zeros rather than the previous call's
            ' quantities.
            mBegQty = 0 : mDeQty = 0 : mCrQty = 0 : mYtdDeQty = 0 : mYtdCrQty = 0 : mEndQty = 0
            If dtQtyBal Is Nothing Then dtQtyBal = getdtQtyBal()
            rsstemp = "FYear='" & mFyear & "' and period='" & mPeriod & "' and AccountID='" & strAcct & "' "
            '如果没有核算项目时
            If Trim(strDetailNum) = "" Then
                ' Without an item code, only rows whose DetailNumber equals idsDummy are taken.
                rsstemp = rsstemp & " and DetailNumber ='" & idsDummy & "'"
            Else
                ' This is a substring match without a trailing comma, so a code matches any
                ' DetailNumber containing it; for example, "A1" also matches "A10,".
                ' GetAcctBalance compares the balance row exactly instead.
                rsstemp = rsstemp & " and DetailNumber like '%" & strDetailNum & "%'"
            End If
            rowsQty = dtQtyBal.Select(rsstemp)
            If rowsQty IsNot Nothing Then
                ' Only the first matching row is read; further matches are ignored.
                If rowsQty.Length > 0 Then
                    mBegQty = VIsDBNulls(rowsQty(0).Item("BeginQty"), 1)
                    mDeQty = VIsDBNulls(rowsQty(0).Item("DebitQty"), 1)
                    mCrQty = VIsDBNulls(rowsQty(0).Item("Creditqty"), 1)
                    mYtdDeQty = VIsDBNulls(rowsQty(0).Item("ytddebitqty"), 1)
                    mYtdCrQty = VIsDBNulls(rowsQty(0).Item("ytdcreditqty"), 1)
                    mEndQty = VIsDBNulls(rowsQty(0).Item("endqty"), 1)
                End If
                rowsQty = Nothing
            End If
            ' Returns True even when no row matched. Only the catch path gives the default False.
            Return True
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16021", "获取数量出错！", "")
        End Try
    End Function
    '<summary>
    '获取科目的余额
    '</summary>
    '<param name="mFyear">会计年度</param>
    '<param name="mPeriod">期间</param>
    '<param name="strAcct">科目代码</param>
    '<param name="strDetailNum">项目名称</param>
    '<param name="strCyID">币别ID</param>
    '<returns>如果失败，返回False，并提示错误信息</returns>
    '<remarks>该函数分别获取本币、外币两个币别的科目余额数据</remarks>
    Function GetAcctBalance(ByVal mFyear As Integer, ByVal mPeriod As Integer, ByVal strAcct As String,
                            ByVal strCyID As String, Optional ByVal strDetailNum As String = "") As Boolean
        '取余额
        Try
            Dim rowsBal() As DataRow
            Dim rsstemp As String, rsstemp4voucher As String
            Dim CountCreditfor As Double, CountDebitfor As Double, CountCredit As Double, CountDebit As Double
            ' Both sets are zeroed before any lookup, so an account with no balance row reports
            ' zeros. Two passes over the cached V_Balance table follow: Base=0 into g_* and
            ' Base=-1 into g_*B. Each pass is then checked against sums over the cached V_Voucher
            ' rows.
            g_BegBal = 0 : g_DeBal = 0 : g_CrBal = 0 : g_YtdDeBal = 0 : g_YtdCrBal = 0 : g_EndBal = 0 '本币数值
            g_BegBalB = 0 : g_DeBalB = 0 : g_CrBalB = 0 : g_YtdDeBalB = 0 : g_YtdCrBalB = 0 : g_EndBalB = 0 '外币数值
            If dtBal Is Nothing Then dtBal = getdtBal()
            If dtVoucher Is Nothing Then dtVoucher = getdtVoucher()
            rsstemp = "FYear='" & mFyear & "' and period='" & mPeriod & "' and AccountID='" & strAcct & "'" &
                    " and CurrencyID='" & strCyID & "' and Base=0"
            ' The voucher filter has no Base condition, so both passes compare against the same
            ' voucher rows: the first through AmountFor, the second through DebitTotal and
            ' CreditTotal.
            rsstemp4voucher = "FYear='" & mFyear & "' and period='" & mPeriod & "' and AccountID='" & strAcct & "'" &
                        " and CurrencyID='" & strCyID & "' "

            '如果没有核算项目时
            If Trim(strDetailNum) = "" Then
                ' With no item code, the balance filter takes the idsDummy row while the voucher
                ' filter stays unrestricted by item, so the voucher sums cover every item of the
                ' account and currency.
                rsstemp = rsstemp & " and DetailNumber='" & idsDummy & "'"
            Else
                rsstemp = rsstemp & " and DetailNumber='" & strDetailNum & "'"
                ' When g_SoftTag is 1, the voucher DetailNumber is compared exactly. Otherwise
                ' "%code,%" finds the code inside a comma-separated list: "B02" matches "A01,B02,"
                ' but not "A01,B021,".
                If g_SoftTag = 1 Then
                    rsstemp4voucher = rsstemp4voucher & " And DetailNumber='" & strDetailNum & "'"
                Else
                    '由于V_Voucher视图中的detailnumber是多项目的，strDetailNum代表的单项目，判断核算项目的记录条数时做如下的修改
                    rsstemp4voucher = rsstemp4voucher & " And DetailNumber like '%" & strDetailNum & ",%'"
                End If
            End If
            rowsBal = dtBal.Select(rsstemp)
            ' Exit Function returns the default False, and the fields keep the zeros set above.
            If rowsBal Is Nothing Then Exit Function
            If rowsBal.Length > 0 Then
                g_BegBal = VIsDBNulls(rowsBal(0).Item("BeginBalance"), 1)
                g_DeBal = VIsDBNulls(rowsBal(0).Item("Debit"), 1)
                g_CrBal = VIsDBNulls(rowsBal(0).Item("Credit"), 1)
                g_YtdDeBal = VIsDBNulls(rowsBal(0).Item("YtdDebit"), 1)
                g_YtdCrBal = VIsDBNulls(rowsBal(0).Item("YtdCredit"), 1)
                g_EndBal = VIsDBNulls(rowsBal(0).Item("EndBalance"), 1)
            End If
            '查找原币
            CountDebitfor = VIsDBNulls(dtVoucher.Compute("sum(AmountFor)", rsstemp4voucher & " And DebitTotal<>0"), 1)
            ' AmountFor is summed by side: rows with a non-zero DebitTotal count as debit and rows
            ' with a non-zero CreditTotal as credit. Compute returns DBNull when no row matches,
            ' and VIsDBNulls turns that into 0.
            CountCreditfor = VIsDBNulls(dtVoucher.Compute("sum(AmountFor)", rsstemp4voucher & " And CreditTotal<>0"), 1)
            ' The voucher sum replaces the month and year-to-date figures only when it is larger
            ' in magnitude than both. Example: Debit 100 and YtdDebit 300 with a voucher sum of
            ' 250 stay unchanged, because |300| is not below 250; a sum of 400 sets both to 400.
            If Nes(g_DeBal) < Nes(CountDebitfor) And Nes(g_YtdDeBal) < Nes(CountDebitfor) Then
                g_DeBal = CountDebitfor
                g_YtdDeBal = g_DeBal
            End If
            If Nes(g_CrBal) < Nes(CountCreditfor) And Nes(g_YtdCrBal) < Nes(CountCreditfor) Then
                g_CrBal = CountCreditfor
                g_YtdCrBal = g_CrBal
            End If

            ' The filter is rebuilt for the Base=-1 pass, while rsstemp4voucher is reused
            ' unchanged from the first pass.
            rsstemp = "FYear='" & mFyear & "' and period='" & mPeriod & "' and AccountID='" & strAcct & "'" &
                    " and CurrencyID='" & strCyID & "' and Base=-1"
            '如果没有核算项目时
            If Trim(strDetailNum) = "" Then
                rsstemp = rsstemp & " and DetailNumber='" & idsDummy & "'"
            Else
                rsstemp = rsstemp & " and DetailNumber='" & strDetailNum & "'"
            End If
            rowsBal = dtBal.Select(rsstemp)
            If rowsBal Is Nothing Then Exit Function
            If rowsBal.Length > 0 Then
                g_BegBalB = VIsDBNulls(rowsBal(0).Item("BeginBalance"), 1)
                g_DeBalB = VIsDBNulls(rowsBal(0).Item("Debit"), 1)
                g_CrBalB = VIsDBNulls(rowsBal(0).Item("Credit"), 1)
                g_YtdDeBalB = VIsDBNulls(rowsBal(0).Item("YtdDebit"), 1)
                g_YtdCrBalB = VIsDBNulls(rowsBal(0).Item("YtdCredit"), 1)
                g_EndBalB = VIsDBNulls(rowsBal(0).Item("EndBalance"), 1)
            End If
            ' This pass sums the plain DebitTotal and CreditTotal columns, not AmountFor.
            CountDebit = VIsDBNulls(dtVoucher.Compute("sum(DebitTotal)", rsstemp4voucher), 1)
            CountCredit = VIsDBNulls(dtVoucher.Compute("sum(CreditTotal)", rsstemp4voucher), 1)
            ' Same replacement rule as the first pass, applied to the B set.
            If Nes(g_DeBalB) < Nes(CountDebit) And Nes(g_YtdDeBalB) < Nes(CountDebit) Then
                g_DeBalB = CountDebit
                g_YtdDeBalB = g_DeBalB
            End If
            If Nes(g_CrBalB) < Nes(CountCredit) And Nes(g_YtdCrBalB) < Nes(CountCredit) Then
                g_CrBalB = CountCredit
                g_YtdCrBalB = g_CrBalB
            End If
            Return True
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16006", "获取科目余额出错！", "")
            Return False
        End Try
    End Function

    '<summary>
    '某天某个科目下科目的借方发生额和贷方发生额
    '</summary>
    '<param name="AcctID">科目ID</param>
    '<param name="mCyID">币别</param>
    '<param name="tDate">日期</param>
    '<returns></returns>
    '<remarks></remarks>
    Function GetDaySumDebitCredit(ByRef AcctID As String, ByRef mCyID As String, ByRef tDate As Date) As Boolean
        Try
            Dim rsstemp As String
            ' An empty account returns False without resetting or touching g_DeBalST and
            ' g_CrBalST.
            If AcctID = String.Empty Then Exit Function
            g_CrBalST = 0 : g_DeBalST = 0
            If dtVoucher Is Nothing Then dtVoucher = getdtVoucher()
            ' The date is compared as "yyyy-MM-dd" text against dtdate inside the DataTable
            ' filter, and currency and account must match exactly.
            rsstemp = "dtdate='" & Format(tDate, "yyyy-MM-dd") & "' and accountid='" & AcctID & "' AND CurrencyID='" & mCyID & "'  "
            ' With no matching rows Compute returns DBNull, which is stored as 0.
            g_DeBalST = VIsDBNulls(dtVoucher.Compute("sum(debittotal)", rsstemp), 1)
            g_CrBalST = VIsDBNulls(dtVoucher.Compute("sum(Credittotal)", rsstemp), 1)
            Return True
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16007", "获取某个科目在某个时间段借/贷合计数出错！", "")
        End Try
    End Function
    '<summary>
    '检查凭证字是否存在
    '</summary>
    '<param name="mVchName">凭证字名称</param>
    '<returns></returns>
    '<remarks></remarks>
    Function ChkISVchGroup(ByVal mVchName As String) As Boolean
        Try
            Dim rowset() As DataRow
            ' Exit Function returns the default False, the same as for an unknown name.
            If mVchName = "" Then Exit Function
            If dtVchGroup Is Nothing Then dtVchGroup = getdtVchGroup()
            rowset = dtVchGroup.Select("GroupName='" & mVchName & "'")
            If rowset Is Nothing Then Return False
            If rowset.Length = 0 Then Return False
            ChkISVchGroup = True
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            ChkISVchGroup = False
        End Try
    End Function
    '<summary>获取科目类别ID</summary>
    '<param name="strGroupName">科目类别名称</param>
    '<returns>如果失败，则返回0，如果成功则返回科目类别ID。</returns>
    '<remarks></remarks>
    Function GetAcctGroupID(ByVal strGroupName As String) As Integer
        '由科目类名称获取科目类ID。
        Try
            Dim rowset() As DataRow
            ' Reads GroupID from the same cached VoucherGroup table ChkISVchGroup uses. An empty
            ' or unknown name gives 0, and after an exception the catch shows code 16018 and
            ' leaves the default 0.
            If strGroupName = "" Then Return 0
            If dtVchGroup Is Nothing Then dtVchGroup = getdtVchGroup()
            rowset = dtVchGroup.Select("GroupName='" & strGroupName & "'")
            If rowset Is Nothing Then Return 0
            If rowset.Length = 0 Then Return 0
            GetAcctGroupID = rowset(0).Item("GroupID")
            rowset = Nothing
            Return GetAcctGroupID
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16018", "获取科目类别ID出错。", "")
        End Try
    End Function
    '<summary>获取帐号全名称。</summary>
    '<param name="AcctID">科目代码</param>
    '<returns></returns>
    '<remarks></remarks>
    Function GetAccountFullName(ByVal AcctID As String) As String
        Try
            Dim rowset() As DataRow
            ' Preset so that Exit Function on an empty ID returns "".
            GetAccountFullName = ""
            If AcctID = "" Then Exit Function
            If dtAcct Is Nothing Then dtAcct = getdtAcct()
            rowset = dtAcct.Select("NumberID='" & AcctID & "'")
            If rowset Is Nothing Then Return ""
            If rowset.Length = 0 Then Return ""
            GetAccountFullName = rowset(0).Item("FullName")
            rowset = Nothing
            '释放内存
            Return Trim(GetAccountFullName)
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16008", "获取科目全称出错！", "")
            Return ""
        End Try
    End Function
    '<summary>获取科目编号、名称</summary>
    '<param name="AcctID">科目编号，如果为空，则可以通过科目名称获取科目编号。</param>
    '<param name="AcctName">科目名称</param>
    '<returns>成功，则返回字符串代表科目名称或编号，否则返回""</returns>
    '<remarks>利用该函数，可获取科目名称，也可获取科目编号。</remarks>
    Function getAcctIDName(Optional ByVal AcctID As String = "", Optional ByVal AcctName As String = "") As String
        Dim rowset() As DataRow
        Try
            ' Two-way lookup: an empty AcctName means the name is looked up by NumberID; otherwise
            ' the NumberID is looked up by Name. Both values pass through CheckSQL first, and the
            ' first match is used.
            getAcctIDName = ""
            If dtAcct Is Nothing Then dtAcct = getdtAcct()
            If AcctName = "" Then
                rowset = dtAcct.Select("NumberID='" & CheckSQL(AcctID) & "'")
                If rowset Is Nothing Then Return ""
                If rowset.Length = 0 Then Return ""
                getAcctIDName = rowset(0).Item("Name")
                rowset = Nothing
            Else
                rowset = dtAcct.Select("Name='" & CheckSQL(AcctName) & "'")
                If rowset Is Nothing Then Return ""
                If rowset.Length = 0 Then Return ""
                getAcctIDName = rowset(0).Item("NumberID")
                rowset = Nothing
            End If
            '释放内存
            Return Trim(getAcctIDName)
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16020", "获取科目编号、名称出错。", "")
            Return ""
        End Try

    End Function
    '<summary>获取凭证录入的"核算项目"信息</summary>
    '<param name="DetailID">核算项目代码</param>
    '<param name="sItemSign">"0"或者省略表示只包含名称；"1"表示包含编号及名称；其它表示只包含编号</param>
    '<returns>成功，返回核算项目代码及核算项目名称组合字串，否则，返回空字串。</returns>
    '<remarks></remarks>
    Function GetVchAcctItem(ByVal DetailID As String, Optional ByVal sItemSign As Integer = 0) As String
        Dim DetailIDArray() As String
        Dim strIFo As String = String.Empty
        Dim rowset As DataTable, rowset2 As DataTable
        Dim idsTemp As Integer
        Dim line2 As String, line3 As String, Id2 As String
        Dim k As Integer
        Try
            DetailID = Trim$(DetailID)
            ' Empty or idsDummy codes produce no text at all, not even the business number.
            If (DetailID = "" Or DetailID = idsDummy) Then Return ""
            ' A trailing comma is stripped so Split gives no final empty element; for example,
            ' "A01,B02," becomes "A01" and "B02".
            If Right$(DetailID, 1) = "," Then DetailID = Left(DetailID, Len(DetailID) - 1)
            If DetailID = "" Then Return ""
            DetailIDArray = DetailID.Split(",")
            If DetailIDArray.Length > 0 Then
                For idsTemp = 0 To DetailIDArray.Length - 1
                    ' One query per code. A code can return several Item rows, and each row is
                    ' appended in turn.
                    rowset = SelectRecord("select * from Item where NumberID='" & MakeSQLString(DetailIDArray(idsTemp).ToString()) & "'").Tables(0)
                    '考虑到Item中有一些项目的ClsID不存在。
                    If rowset Is Nothing Then Return ""
                    If rowset.Rows.Count > 0 Then
                        For k = 0 To rowset.Rows.Count - 1
                            Id2 = VIsDBNulls(rowset.Rows(k).Item("Name"), 0)
                            ' For g_SoftTag 1 or 12, the displayed number comes from ItemID; for
                            ' other values it comes from NumberID.
                            Select Case g_SoftTag
                                Case 1, 12
                                    line3 = VIsDBNulls(rowset.Rows(k).Item("ItemID"), 0)
                                Case Else
                                    line3 = VIsDBNulls(rowset.Rows(k).Item("NumberID"), 0)
                            End Select
                            Id2 = Trim(Id2) : line3 = Trim(line3)
                            ' A second query per row fetches the item's class name.
                            rowset2 = SelectRecord("select * from ItemClass where ItemClassID='" & VIsDBNulls(rowset.Rows(k).Item("ItemClassID"), 0) & "'").Tables(0)
                            If rowset2 Is Nothing Then Return ""
                            '考虑到itemclass中可能不存在该类别,以至于无法判断准确的核算项目。
                            If rowset2.Rows.Count = 0 AndAlso Id2 <> "" Then
                                ' When the class row is missing and the name is not empty, only "
                                ' - Name" is appended and the class and number parts are skipped.
                                ' When the class is missing and the name is empty, Rows(0) below
                                ' throws and the catch returns "".
                                strIFo = strIFo & " - " & Id2
                                Continue For
                            End If
                            line2 = VIsDBNulls(rowset2.Rows(0).Item("Name"), 0)

                            ' Each item adds " /ClassName", unless the class name equals idsDummy,
                            ' and then ":" plus the part chosen by sItemSign. Sign 0 gives
                            ' ":Name", 1 gives ":Number - Name", and other values give ":Number".
                            ' Two items with sign 0 give "/ClassA:Item1 /ClassB:Item2" after the
                            ' final Trim.
                            If line2 <> idsDummy Then strIFo = strIFo & " /" & line2
                            If Id2 <> idsDummy Then
                                If sItemSign = 0 Then
                                    strIFo = strIFo & ":" & Id2
                                ElseIf sItemSign = 1 Then
                                    strIFo = strIFo & ":" & line3 & " - " & Id2
                                Else
                                    strIFo = strIFo & ":" & line3
                                End If
                            End If
                        Next
                    End If
                Next
            End If
            '获取业务编号。
            If (VIsDBNulls(g_DataV.mTransNo, 0) <> "") Then strIFo = strIFo & " /业务编号:" & VIsDBNulls(g_DataV.mTransNo, 0)
            ' The business number appended just above comes from the shared g_DataV state, not
            ' from DetailID, so the text depends on what was last stored there.
            Return Trim(strIFo)
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16016", "获取核算项目信息出错！", "")
            Return ""
        End Try
    End Function
    '<summary>
    '由核算项目代码获取核算项目名
    '</summary>
    '<param name="DetailID">核算项目代码</param>
    '<returns></returns>
    '<remarks></remarks>
    Function GetItemName(ByVal DetailID As String) As String
        Dim rowset As DataTable
        Dim idsTemp As Integer
        Try
            If (DetailID = "" Or DetailID = idsDummy) Then Return ""
            GetItemName = String.Empty
            ' All spaces are removed from the code before the lookup, and rows whose NumberID is
            ' '*' are excluded.
            DetailID = DetailID.Replace(" ", "")
            rowset = SelectRecord("select * from Item where NumberID<>'*' and NumberID='" & MakeSQLString(DetailID) & "'").Tables(0)
            ' Exit Function returns the String.Empty preset above.
            If rowset Is Nothing Then Exit Function
            If rowset.Rows.Count = 0 Then Return ""
            ' Each matching row adds "/Name", so two rows give "/N1/N2".
            For idsTemp = 0 To rowset.Rows.Count - 1
                If rowset.Rows.Count = 1 Then
                    GetItemName = "/" & VIsDBNulls(rowset.Rows(0).Item("Name"), 0)
                Else
                    GetItemName = GetItemName & "/" & VIsDBNulls(rowset.Rows(idsTemp).Item("Name"), 0)
                End If
            Next
            ' The Mid statement never changes length: it overwrites only the first character with
            ' a space, which Trim then drops, so "/N1/N2" becomes "N1/N2".
            If GetItemName <> "" Then Mid$(GetItemName, 1, 1) = "  "
            Return Trim$(GetItemName)
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16009", "获取核算项目名称出错！", "")
            Return ""
        End Try
    End Function
    '<summary>
    '凭证字号显示(根据凭证字分组)
    '</summary>
    '<param name="iPeriod">月份</param>
    '<param name="strAcct">科目代码</param>
    '<param name="strCyID">币别代码</param>
    '<param name="strDetail">核算项目代码</param>
    '<returns></returns>
    '<remarks></remarks>
    Function GetVchGroupNum(ByVal iPeriod As Integer, ByVal strAcct As String, ByVal strCyID As String, ByVal strDetail As String) As String
        Dim rstVoucher As DataSet, rstVchNo As DataSet
        Dim rsstemp As String
        Dim strVchInp As String = ""
        Dim VchInpLine As Integer
        Dim VchInpLine2 As Integer
        ' Two queries run. The first finds which voucher groups occur in the period for the
        ' account; the second gets the lowest and highest voucher number per group. Comparing
        ' left(accountID, len(code)) with the code makes child accounts count too, so "1002" also
        ' covers "100201".
        Try
            '获取所用的凭证字
            rsstemp = "Select distinct a.GroupName From Voucher a, VoucherEntry b Where a.VoucherID=b.VoucherID " &
                        " And a.Period = " & iPeriod & "  AND left(b.accountID,len( '" & MakeSQLString(strAcct) & "'))='" & MakeSQLString(strAcct) & "'"
            '多个核算项目的情况下。凭证字号的显示方法
            If InStr(strDetail, ",") > 0 Then strDetail = strDetail.Split(",")(0)
            ' A currency of idsDummy means no currency filter. For several item codes, only the
            ' first code of the comma list is used.
            If strCyID <> idsDummy Then rsstemp = rsstemp & " AND b.CurrencyID='" & MakeSQLString(strCyID) & "'"
            ' Item filtering follows the same rule as GetAcctBalance: an exact match when
            ' g_SoftTag is 1, otherwise "%code,%" inside the comma list.
            If strDetail <> idsEmpty Then
                If g_SoftTag = 1 Then
                    rsstemp = rsstemp & " and b.detailnumber='" & MakeSQLString(strDetail) & "'"
                Else
                    rsstemp = rsstemp & " and b.detailnumber like '%" & MakeSQLString(strDetail) & ",%'"
                End If
            End If

            rstVoucher = SelectRecord(rsstemp)
            If rstVoucher IsNot Nothing Then
                With rstVoucher.Tables(0)
                    If .Rows.Count > 0 Then
                        For VchInpLine = 0 To .Rows.Count - 1
                            ' Group names are collected as a quoted, comma-joined list for the IN
                            ' clause below; for example, "'G1','G2'," becomes "'G1','G2'" once the
                            ' trailing comma is cut.
                            strVchInp = strVchInp & "'" & .Rows(VchInpLine).Item("GroupName") & "',"
                        Next
                    End If
                End With
                rstVoucher = Nothing
            End If
            ' No groups found means there are no voucher numbers to show.
            If IsEmptyStr(strVchInp) Then Return ""
            strVchInp = Left(strVchInp, Len(strVchInp) - 1)
            If IsEmptyStr(strVchInp) Then Return ""
            ' Repeats the first query's filters so the minimum and maximum are taken over the same
            ' voucher entries.
            rsstemp = "Select Distinct  a.GroupName , Min(a.GroupNumber) as FMin , Max(a.GroupNumber) as FMax" &
                    " From Voucher a ,VoucherEntry  b Where  a.voucherId=b.VoucherID " &
                    " And a.Period = " & iPeriod &
                    " AND a.GroupName In (" & strVchInp & ") And left(b.AccountID,len('" & MakeSQLString(strAcct) & "'))= '" & MakeSQLString(strAcct) & "'"
            If strCyID <> idsDummy Then rsstemp = rsstemp & " And b.CurrencyID ='" & MakeSQLString(strCyID) & "'"
            If strDetail <> idsEmpty Then
                If g_SoftTag = 1 Then
                    rsstemp = rsstemp & " and b.detailnumber='" & MakeSQLString(strDetail) & "'"
                Else
                    rsstemp = rsstemp & " and b.detailnumber like '%" & MakeSQLString(strDetail) & ",%'"
                End If
            End If

            rsstemp = rsstemp & " Group By  a.GroupName"
            rstVchNo = SelectRecord(rsstemp)
            strVchInp = idsEmpty
            If rstVchNo IsNot Nothing Then
                With rstVchNo.Tables(0)
                    If .Rows.Count > 0 Then
                        For VchInpLine2 = 0 To .Rows.Count - 1
                            ' A single number prints as group name plus number, and a range as
                            ' name, minimum, "～", maximum. Group "G" with numbers 3 to 7 gives
                            ' "G3～7", and one voucher 2 in group "H" gives "H2", joined as
                            ' "G3～7,H2".
                            If .Rows(VchInpLine2).Item("FMin") = .Rows(VchInpLine2).Item("FMax") Then
                                strVchInp = strVchInp _
                                    & Trim(.Rows(VchInpLine2).Item("GroupName")) _
                                    & .Rows(VchInpLine2).Item("FMin") & ","
                            Else
                                strVchInp = strVchInp _
                                    & Trim(.Rows(VchInpLine2).Item("GroupName")) _
                                    & .Rows(VchInpLine2).Item("FMin") & "～" & .Rows(VchInpLine2).Item("FMax") & ","
                            End If
                        Next
                    End If
                End With
                rstVchNo = Nothing
            End If

            ' Drops the comma left after the last group.
            strVchInp = Left(strVchInp, Len(strVchInp) - 1)
            Return Trim(strVchInp)
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16011", "凭证字号统计出错！", "")
            Return ""
        End Try
    End Function
    '<summary>
    '根据币别名称下拉列表，获取币别类型（本位币0,外币1,综合本位币2,所有币别3）
    '</summary>
    '<param name="lstCy">币别名称下拉列表</param>
    '<returns></returns>
    '<remarks></remarks>
    Function GetCyTypeFromList(ByVal lstCy As System.Windows.Forms.ComboBox) As Integer
        Dim rowcy() As DataRow
        Dim strTmp As String
        Try
            ' The type is decided from the shown text: a base-currency name (IsBWB=-1) gives 0,
            ' the composite entry 2, the all-currencies entry 3, and any other text 1. Empty text
            ' also gives 0, and an exception leaves the default 0 after logging.
            strTmp = Trim(lstCy.Text)
            If strTmp = String.Empty Then Return 0
            If dtCy Is Nothing Then dtCy = getdtCy()
            ' The base-currency test runs first, so a currency row with the composite name and the
            ' base flag would still give 0.
            rowcy = dtCy.Select("CurrencyName='" & strTmp & "' and IsBWB=-1")
            If rowcy Is Nothing Then Return 0
            If rowcy.Length > 0 Then Return 0
            If strTmp = "综合本位币" Then
                Return 2
            ElseIf strTmp = "(所有币别)" Then
                Return 3
            Else
                Return 1
            End If
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)

        End Try
    End Function
    '<summary>打开科目选择窗口</summary>
    '<returns></returns>
    '<remarks></remarks>
    Sub CallFrmAccount()
        On Error Resume Next
        ' ShowDialog is modal and blocks until the selection form closes. On Error Resume Next
        ' hides any failure to create or show it.
        Dim frmSelectAcc As New frmSelectAcc
        frmSelectAcc.ShowDialog()
        frmSelectAcc = Nothing   '释放内存
    End Sub
    '<summary>
    '获取系统参数。
    '</summary>
    '<param name="iindex">
    'AccID：账套号；<br />
    'AcctYear：账户年度；<br />
    'AcctCopyFDate：账套附属信息的最后修改日期；<br />
    'CompanyName：公司名称。<br />
    'DataSourceName：数据源名称；<br />
    'SoftTag：软件类型,标识。<br />
    '当期期间
    '本位币币别编码
    '</param>
    '<returns>字符串</returns>
    '<remarks></remarks>
    Function glGetSysParam(ByVal iindex As SysParam) As String
        Dim rowset() As DataRow
        Try
            ' Preset so that an unmatched inner case, or one whose lookup finds nothing, returns
            ' "".
            glGetSysParam = String.Empty
            Select Case iindex
                '以下几项参数非systemacc表中的系统信息.考虑到多账套的要求,不再从beaccount中获取.
                Case SysParam.iPurChildSystem_CurPeriod '供应子系统当期期间
                    ' The period is read from the first row of the cached V_Vchdate table; an
                    ' empty table gives "".
                    If dtVchDate Is Nothing Then dtVchDate = getdtVchDate()
                    If dtVchDate.Rows.Count = 0 Then Return ""
                    glGetSysParam = dtVchDate.Rows(0).Item("Period")
                ' Every SysParam value from iLgrTransVersion through iCYID falls into this branch
                ' and returns the same thing: the CurrencyID of the first currency row flagged
                ' IsBWB=-1.
                Case SysParam.iLgrTransVersion To SysParam.iCYID '分录本位币币别编码
                    If dtCy Is Nothing Then dtCy = getdtCy()
                    rowset = dtCy.Select("IsBWB=-1")
                    If rowset IsNot Nothing Then
                        If rowset.Length = 0 Then Return ""
                        glGetSysParam = rowset(0).Item("CurrencyID")
                        rowset = Nothing
                    End If
                ' All other parameters come from the first row of systemacc, which is queried on
                ' each call rather than cached. An empty table gives "".
                Case Else
                    '由systemacc表中读取系统参数
                    Dim datasetTamp As DataSet
                    datasetTamp = SelectRecord("select * from systemacc")
                    If datasetTamp IsNot Nothing Then
                        If datasetTamp.Tables(0).Rows.Count = 0 Then Return ""
                        With datasetTamp.Tables(0).Rows(0)
                            Select Case iindex
                                Case SysParam.iAccID
                                    glGetSysParam = .Item("Acc_ID")
                                Case SysParam.iAcctYear
                                    glGetSysParam = .Item("Acc_Year")
                                Case SysParam.iAcctCopyFDate
                                    glGetSysParam = .Item("Acct_FDate")
                                Case SysParam.iCompanyName
                                    glGetSysParam = .Item("CopmanyName")
                                Case SysParam.iDataSourceName
                                    glGetSysParam = .Item("DataSourceName")
                                Case SysParam.iSoftTag
                                    glGetSysParam = .Item("SoftTag")
                                ' A parameter not listed here returns the empty preset.
                                Case Else
                            End Select
                        End With
                        datasetTamp = Nothing
                    End If
            End Select
            Return Trim(glGetSysParam)
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16014", "获取账套参数失败！", "")
            Return ""
        End Try
    End Function
    '<summary>
    '填入SQL语句参数时。检查字符串中的错误，若有则自动替换为正确的字符串
    '</summary>
    '<param name="strSQL"></param>
    '<returns></returns>
    '<remarks></remarks>
    Function MakeSQLString(ByVal strSQL As String) As String
        ' Doubles every single quote so the value can sit inside a '...' literal; for example,
        ' it's becomes it''s.
        MakeSQLString = Replace(strSQL, "'", "''")
    End Function
    '<summary>
    '检查是否为空值或者null
    '</summary>
    '<param name="st"></param>
    '<returns></returns>
    '<remarks></remarks>
    Function IsEmptyStr(ByRef st As String) As Boolean
        ' True for Nothing, and also for text made only of spaces through the Trim test below.
        If IsNothing(st) Then
            Return True
        End If
        If IsDBNull(st) Then
            Return True
        End If
        Return Len(Trim(st)) = 0
    End Function
    '<summary>分录簿行颜色设置</summary>
    '<param name="iRow"></param>
    '<returns></returns>
    '<remarks></remarks>
    Function SepLdgRowColor(ByVal iRow As Long) As UInt32
        ' Even rows get one colour value and odd rows the other, giving alternating stripes. The
        ' hex literal is turned into its decimal text and parsed back as UInt32.
        If iRow Mod 2 = 0 Then
            Return UInt32.Parse(&HFDF2F1)
        Else
            Return UInt32.Parse(&HFFFFFF)
        End If
    End Function
    '<summary>
    '如果V为DBNull，则n=0时返回""，n<>0时返回0
    '</summary>
    '<param name="V"></param>
    '<param name="n"></param>
    '<returns></returns>
    '<remarks></remarks>
    Function VIsDBNulls(ByVal V As Object, Optional ByVal n As Integer = 0) As Object
        ' IIf evaluates both branches. A value passes through unchanged unless it is DBNull;
        ' Nothing is not DBNull. With n = 0, DBNull becomes "", otherwise it becomes 0;
        ' VIsDBNulls(DBNull.Value, 1) returns 0.
        VIsDBNulls = IIf(IsDBNull(V), "", V)
        If n <> 0 Then VIsDBNulls = IIf(IsDBNull(V), 0, V)
    End Function
    '<summary>求绝对值</summary>
    '<param name="v">数值</param>
    '<returns>v的绝对值</returns>
    '<remarks></remarks>
    Function Nes(ByVal v As Double) As Double
        ' Absolute value, used to compare magnitudes of signed balances in GetAcctBalance.
        If v < 0 Then Return -v
        Return v
    End Function
    '<summary></summary>
    '<param name="v">格式小数点后2位浮点数</param>
    '<returns></returns>
    '<remarks></remarks>
    Function gFormat(ByRef v As Double) As Double
        Try
            ' Rounds through text: 3.14159 formats as "3.14" and converts back to 3.14. Because v
            ' is ByRef, the caller's variable changes too. An exception leaves the default 0 as
            ' the result.
            v = Format(v, "#########0.00")
            Return v
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
        End Try
    End Function
    '<summary>如果输入值等于零，则返回""</summary>
    '<param name="V">输入数值</param>
    '<returns>除了返回空串外，外加凭证的结尾特殊标识。</returns>
    '<remarks></remarks>
    Function VIsZero(ByRef V As Double, Optional ByRef msign As Integer = 0) As String
        ' msign 0 rounds to two places through gFormat, and any other value rounds to four with
        ' Math.Round. Either way the caller's V is overwritten with the rounded value.
        If msign = 0 Then
            V = gFormat(V)
        Else
            V = Math.Round(V, 4)
        End If
        ' A value that rounds to zero, such as 0.004 with two places, gives idsEmpty followed by
        ' Z_. Any other value gives its text followed by Z_.
        If V = 0 Then
            VIsZero = idsEmpty & Z_
        Else
            VIsZero = V & Z_
        End If
    End Function
    '<summary></summary>
    '<param name="AcctID"></param>
    '<returns></returns>
    '<remarks></remarks>
    Function getAcctLevenl(ByVal AcctID As String) As Integer
        Dim rowset() As DataRow
        Try
            ' Reads the Levenl column of the account row. An empty or unknown account gives 0, as
            ' does an exception after message 16015.
            If AcctID = String.Empty Then Return 0
            If dtAcct Is Nothing Then dtAcct = getdtAcct()
            rowset = dtAcct.Select("NumberID='" & AcctID & "'")
            If rowset Is Nothing Then Return 0
            If rowset.Length = 0 Then Return 0
            getAcctLevenl = CInt(rowset(0).Item("Levenl"))
            rowset = Nothing
            Return getAcctLevenl
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16015", "获取科目级别出错。", "")
        End Try
    End Function
    '<summary></summary>
    '<param name="mVchID"></param>
    '<param name="mAcctID"></param>
    '<returns></returns>
    '<remarks></remarks>
    Function getExplanation(ByVal mVchID As String, ByVal mAcctID As String) As String
        Dim rowset() As DataRow
        Dim strTmp As String
        Try
            strTmp = String.Empty
            If dtVoucher Is Nothing Then dtVoucher = getdtVoucher()
            ' LIKE 'code%' matches the account and its child accounts, and the first matching
            ' row's Explanation is used.
            rowset = dtVoucher.Select("voucherID='" & mVchID & "' and AccountID like '" & mAcctID & "%'")
            If rowset Is Nothing Then Return ""
            ' When no row matches, the empty result array makes rowset(0) fail, and the catch
            ' turns that into "".
            strTmp = VIsDBNulls(rowset(0).Item("Explanation"), 0)
            If strTmp = "" Then '重新根据摘要明细号从V_Voucher中获取摘要。
                rowset = dtVoucher.Select("voucherID='" & mVchID & "' and EntryID=0")
                If rowset Is Nothing Then Return ""
                strTmp = VIsDBNulls(rowset(0).Item("Explanation"), 0)
            End If
            Return Trim(strTmp)
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            Return ""
        End Try
    End Function
    '<summary>
    '获取科目编码的最小长度,代表第一级科目的最小长度
    '</summary>
    '<returns></returns>
    '<remarks></remarks>
    Function IntLevenls() As Integer
        Dim Records As DataTable
        Try
            '获取第一级科目的科目长度
            Records = SelectRecord("select top 1 Len(NumberID) as LenAcct from account where Levenl=1").Tables(0)
            ' The length comes from one level-1 account chosen by top 1 without ordering. No
            ' result, or a failed query, leaves the default 0.
            If Records Is Nothing Then Exit Function
            If Records.Rows.Count = 0 Then Exit Function
            IntLevenls = VIsDBNulls(Records.Rows(0).Item("LenAcct"), 1)
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
        End Try
    End Function
    '<summary>检查是否为银行科目或者现金科目</summary>
    '<param name="mAcctID">科目代码</param>
    '<returns></returns>
    '<remarks></remarks>
    Function IsBankCashAcct(ByVal mAcctID As String) As Boolean
        On Error Resume Next
        Dim rowset() As DataRow
        If dtAcct Is Nothing Then dtAcct = getdtAcct()
        ' IsCash and IsBank are compared with the text 'True', and either flag qualifies the
        ' account. Under On Error Resume Next a failing Select leaves rowset Nothing, which
        ' returns False.
        rowset = dtAcct.Select("NumberID='" & mAcctID & "' and (IsCash='True' OR IsBank='True')")
        If rowset Is Nothing Then Return False
        If rowset.Length = 0 Then Return False
        Return True
    End Function
    '<summary>
    '填充核算项目类型列表
    '</summary>
    '<param name="lstItem">填充列表的控件</param>
    '<param name="sAllItem">为0时包含全部类型，否则不包含"*"类型</param>
    '<returns></returns>
    '<remarks></remarks>
    Function FillItemClassList(ByVal lstItem As System.Windows.Forms.ComboBox, Optional ByVal sAllItem As Integer = 0) As Boolean
        Dim rowVal As Integer
        Try
            If lstItem.Items.Count > 0 Then lstItem.Items.Clear()

            '获取核算项目类名称
            If dtItemClass Is Nothing Then dtItemClass = getdtItemClass()
            ' An empty class table returns False and leaves the list cleared.
            If dtItemClass.Rows.Count = 0 Then Return False
            For rowVal = 0 To dtItemClass.Rows.Count - 1
                ' With sAllItem 0 every class name is added; otherwise the class whose ItemClassID
                ' equals idsDummy is left out.
                If sAllItem = 0 Then
                    lstItem.Items.Add(VIsDBNulls(Trim(VIsDBNulls(dtItemClass.Rows(rowVal).Item("Name"), 0)), 0))
                Else
                    If VIsDBNulls(dtItemClass.Rows(rowVal).Item("ItemClassID"), 0) <> idsDummy Then '不能等于"*"
                        lstItem.Items.Add(VIsDBNulls(Trim(VIsDBNulls(dtItemClass.Rows(rowVal).Item("Name"), 0)), 0))
                    End If
                End If
            Next
            ' Same re-selection as in FillCyList: the current text is matched again, or the
            ' selection is cleared.
            lstItem.SelectedIndex = lstItem.FindString(lstItem.Text)
            Return True
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16026", "填充核算项目类型错误。", "")
            Return False
        End Try
    End Function
    '<summary>获取核算项目大类ID</summary>
    '<param name="FItemName">核算项目名称</param>
    '<param name="FItemClassID">核算项目大类编码</param>
    '<returns></returns>
    '<remarks></remarks>
    Function getStrItemClass(Optional ByVal FItemName As String = "", Optional ByVal FItemClassID As String = "") As String
        Dim rowset() As DataRow
        Try
            getStrItemClass = String.Empty
            If dtItemClass Is Nothing Then dtItemClass = getdtItemClass()
            If dtItemClass.Rows.Count = 0 Then Exit Function
            ' Two-way lookup: a given name returns its ItemClassID; otherwise FItemClassID returns
            ' its name. Both compare exactly against classes in use.
            If FItemName <> "" Then
                rowset = dtItemClass.Select("Name='" & FItemName & "'")
                If rowset Is Nothing Then Return ""
                If rowset.Length = 0 Then Return ""
                getStrItemClass = VIsDBNulls(rowset(0).Item("ItemClassID"), 0)
                rowset = Nothing
            Else
                rowset = dtItemClass.Select("ItemClassID='" & FItemClassID & "'")
                If rowset Is Nothing Then Return ""
                If rowset.Length = 0 Then Return ""
                getStrItemClass = VIsDBNulls(rowset(0).Item("Name"), 0)
                rowset = Nothing
            End If
            Return Trim(getStrItemClass)
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16027", "获取核算项目大类ID错误。", "")
            Return ""
        End Try
    End Function
    '<summary>
    '由核算项目的ID 获取核算项目的名称
    '</summary>
    '<param name="mItemID">核算项目ID</param>
    '<returns></returns>
    '<remarks></remarks>
    Function GetItemName2(ByVal mItemID As String) As String
        Dim Records As DataTable
        Try
            GetItemName2 = String.Empty
            ' The class comes from the shared g_DataV.mClsID, so both that value and mItemID must
            ' be set. The item is matched by ItemID, not by NumberID.
            If mItemID = "" Or g_DataV.mClsID = "" Then Return ""
            Records = SelectRecord("select * from Item where NumberID<>'*' " &
                                    " and ItemClassID='" & MakeSQLString(g_DataV.mClsID) & "' and ItemID='" & MakeSQLString(mItemID) & "'").Tables(0)
            If Records Is Nothing Then Return ""
            If Records.Rows.Count = 0 Then Return ""
            GetItemName2 = VIsDBNulls(Records.Rows(0).Item("Name"), 0)
            GetItemName2 = Trim(GetItemName2)
            Return GetItemName2
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            Return ""
        End Try
    End Function
    '<summary>获取核算项目名称或编号</summary>
    '<param name="msign">0表示返回名称，否则返回编号</param>
    '<returns></returns>
    '<remarks></remarks>
    Function GetStrDetail(Optional ByRef msign As Integer = 0) As String
        Dim rowset As DataTable
        Dim idsTemp As Integer
        Dim strArray() As String
        Dim rowsetTemp As DataTable
        Try
            ' Works on the shared g_DataV.mDetailID and mClsID and changes mDetailID. The trailing
            ' comma is removed, and a multi-code string is narrowed to its first code that exists
            ' in class mClsID. Later users of g_DataV see the narrowed value.
            If (g_DataV.mDetailID = "" Or g_DataV.mDetailID = idsDummy) Then Return ""
            If (g_DataV.mClsID = "" Or g_DataV.mClsID = idsDummy) Then Return ""
            GetStrDetail = String.Empty
            If Right$(g_DataV.mDetailID, 1) = "," Then g_DataV.mDetailID = Left(g_DataV.mDetailID, Len(g_DataV.mDetailID) - 1)
            If InStr(g_DataV.mDetailID, ",") > 0 Then
                strArray = g_DataV.mDetailID.Split(",")
                If strArray.Length > 0 Then
                    ' The loop stops at the first code found in the class. If none is found,
                    ' mDetailID keeps the full list, and the lookup below searches for the whole
                    ' comma string as a single code.
                    For idsTemp = 0 To strArray.Length - 1
                        If strArray(idsTemp) <> "," Then
                            rowsetTemp = SelectRecord("select top 1 *  from Item where NumberID<>'*' and NumberID='" & MakeSQLString(strArray(idsTemp)) _
                                                    & "' and ItemClassID='" & MakeSQLString(g_DataV.mClsID) & "'").Tables(0)
                            If rowsetTemp Is Nothing Then Exit For
                            If rowsetTemp.Rows.Count > 0 Then
                                g_DataV.mDetailID = strArray(idsTemp)
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
            rowset = SelectRecord("select * from Item where NumberID<>'*' and NumberID='" & MakeSQLString(g_DataV.mDetailID) _
                                & "' and ItemClassID='" & MakeSQLString(g_DataV.mClsID) & "'").Tables(0)
            If rowset Is Nothing Then Exit Function
            If rowset.Rows.Count = 0 Then Return ""
            ' msign 0 returns Name; other values return ItemID.
            If msign = 0 Then
                GetStrDetail = VIsDBNulls(rowset.Rows(0).Item("Name"), 0)
            Else
                GetStrDetail = VIsDBNulls(rowset.Rows(0).Item("ItemID"), 0)
            End If
            GetStrDetail = Trim(GetStrDetail)
            Return GetStrDetail
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            Return ""
        End Try
    End Function
    '<summary>
    '检查Balance表中的核算项目是否为多个
    '</summary>
    '<returns></returns>
    '<remarks></remarks>
    Function chkBalance_ClsID() As Boolean
        Try
            Dim rowset As System.Data.DataTable
            ' Samples one non-'*' ClsID; a comma in it is taken to mean balances are stored with
            ' several item classes. A failure returns the default False.
            rowset = SelectRecord("SELECT top 1 ClsID from V_Balance where clsID<>'*'").Tables(0)
            If rowset.Rows.Count = 0 Then Return False
            If InStr(VIsDBNulls(rowset.Rows(0).Item("ClsID"), 0), ",") = 0 Then Return False
            Return True
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
        End Try
    End Function
    '<summary>检查凭证录入中的核算项目是否为多个</summary>
    '<returns></returns>
    '<remarks></remarks>
    Function chkVouEny_DetailID() As Boolean
        Try
            Dim rowset As DataTable
            ' Same sampling idea applied to one non-empty DetailNumber in VoucherEntry.
            rowset = SelectRecord("Select top 1 DetailNumber From VoucherEntry Where DetailNumber<>''").Tables(0)
            If rowset.Rows.Count = 0 Then Return False
            If InStr(VIsDBNulls(rowset.Rows(0).Item("DetailNumber"), 0), ",") = 0 Then Return False
            Return True
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
        End Try
    End Function
    '<summary>获取核算项目名称</summary>
    '<param name="sDetailID"></param>
    '<returns></returns>
    '<remarks></remarks>
    Function getmDetailNumber(Optional ByVal sDetailID As String = "") As String
        Dim Strtemp As String, strDetailID As String
        Dim strArray() As String
        Dim idsTemp As Integer
        Try
            Strtemp = String.Empty
            strDetailID = String.Empty
            ' With no argument, the code list is taken from the shared g_DataV.mDetailID.
            If sDetailID = "" Then
                strDetailID = g_DataV.mDetailID
            Else
                strDetailID = sDetailID
            End If
            If Not (strDetailID = idsDummy) And Not (strDetailID = idsEmpty) Then
                If Right$(strDetailID, 1) = "," Then strDetailID = Left(strDetailID, Len(strDetailID) - 1)
                If InStr(strDetailID, ",") > 0 Then
                    strArray = strDetailID.Split(",")
                    If strArray.Length > 0 Then
                        For idsTemp = 0 To strArray.Length - 1
                            If strArray(idsTemp) <> "," Then
                                ' Each code's name comes from GetItemName and is joined with "/".
                                ' The Mid statement then turns the leading slash into a space, so
                                ' "A,B," gives "NameA/NameB" after Trim.
                                Strtemp = Strtemp & "/" & Trim(GetItemName(strArray(idsTemp)))
                            End If
                        Next
                    End If
                    If Strtemp <> "" Then Mid$(Strtemp, 1, 1) = "  "
                Else
                    ' A single code goes straight to GetItemName, which already strips its own
                    ' leading slash.
                    Strtemp = GetItemName(strDetailID)
                End If
            End If
            getmDetailNumber = Trim(Strtemp)
            Return getmDetailNumber
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            Return ""
        End Try
    End Function
    '<summary>取核算项目编号</summary>
    '<param name="mDetailID">核算项目代码</param>
    '<param name="mClsID">核算项目大类代码</param>
    '<returns></returns>
    '<remarks></remarks>
    Function GetItemNumberID(ByVal mDetailID As String, ByVal mClsID As String) As String
        Dim rowset As DataTable
        Try
            If (mDetailID = "" Or mDetailID = idsDummy) Then Return ""
            If (mClsID = "" Or mClsID = idsDummy) Then Return ""
            GetItemNumberID = String.Empty
            If InStr(mClsID, ",") > 0 Then mClsID = mClsID.Split(",")(0)  '如果核算项目大类是多个，以第一个为准
            ' Returns the ItemID of the first matching row, with the '*' row excluded.
            rowset = SelectRecord("select ItemID from Item where NumberID<>'*' and NumberID='" & MakeSQLString(mDetailID) _
                            & "' and ItemClassID='" & MakeSQLString(mClsID) & "'").Tables(0)
            If rowset Is Nothing Then Return ""
            If rowset.Rows.Count = 0 Then Return ""
            GetItemNumberID = VIsDBNulls(rowset.Rows(0).Item("ItemID"), 0)
            GetItemNumberID = Trim(GetItemNumberID)
            Return GetItemNumberID
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            Return ""
        End Try
    End Function
    '<summary></summary>
    '<param name="mFyear">会计年度</param>
    '<param name="mPeriod">期间</param>
    '<param name="strAcct">科目代码</param>
    '<param name="strCyID">币别ID</param>
    '<param name="strDetailNum">核算项目代码</param>
    '<returns></returns>
    '<remarks></remarks>
    Function GetAcct_ItemBalance(ByVal mFyear As Integer, ByVal mPeriod As Integer, ByVal strAcct As String,
                                ByVal strCyID As String, ByVal strDetailNum As String) As Boolean
        Dim rowset As DataTable
        Dim mStrNum As String, strCmd4val As String
        Dim idsTemp As Integer
        Try
            mStrNum = String.Empty
            g_BegBal = 0 : g_DeBal = 0 : g_CrBal = 0 : g_YtdDeBal = 0 : g_YtdCrBal = 0 : g_EndBal = 0 '本币数值
            g_BegBalB = 0 : g_DeBalB = 0 : g_CrBalB = 0 : g_YtdDeBalB = 0 : g_YtdCrBalB = 0 : g_EndBalB = 0 '外币数值
            ' The V_Balance columns are summed in SQL instead of through the dtBal cache, so
            ' several item rows can be added together. No voucher cross-check is made here, unlike
            ' GetAcctBalance.
            strCmd4val = "select sum(beginbalance) as begBal,sum(debit) as Debitbal,sum(credit) as creditBal," &
                        "sum(ytddebit) as ytddebal,sum(ytdcredit) as ytdcrbal,sum(endbalance) as endBal from V_Balance Where " &
                        "FYear=" & mFyear & " and period=" & mPeriod &
                        " and AccountID='" & MakeSQLString(strAcct) &
                        "' and CurrencyID='" & MakeSQLString(strCyID) & "'"
            '考虑到余额表(多个项目的查询条件，参见收入分析表)
            If InStr(strDetailNum, ",") > 0 Then
                ' Several codes become an IN list: "A,B" builds ",'A','B'", the Mid statement
                ' turns the leading comma into a space, and Trim leaves "'A','B'".
                For idsTemp = 0 To strDetailNum.Split(",").Length - 1
                    mStrNum = mStrNum & ",'" & MakeSQLString(strDetailNum.Split(",")(idsTemp).ToString) & "'"
                Next
                Mid$(mStrNum, 1, 1) = " "
                strCmd4val = strCmd4val & " And DetailNumber in (" & Trim(mStrNum) & ")"
            Else
                ' A single code matches exactly when g_SoftTag is 1. Otherwise it matches as
                ' "%code,%" when chkBalance_ClsID finds comma-separated classes, and as plain
                ' "%code%" when it does not. chkBalance_ClsID runs a query on each call.
                If g_SoftTag = 1 Then     '外部模式
                    strCmd4val = strCmd4val & " And DetailNumber='" & MakeSQLString(strDetailNum) & "'"
                Else
                    If chkBalance_ClsID() Then '如果以前有多个项目的查询
                        strCmd4val = strCmd4val & " And DetailNumber like '%" & MakeSQLString(strDetailNum) & ",%'"
                    Else
                        strCmd4val = strCmd4val & " And DetailNumber like '%" & MakeSQLString(strDetailNum) & "%'"
                    End If
                End If
            End If
            '获取本位币余额
            rowset = SelectRecord(strCmd4val & "And Base=0").Tables(0)
            ' The same statement runs twice, Base=0 into g_* and Base=-1 into g_*B. An aggregate
            ' query yields one row even when nothing matches; its null sums are stored as 0.
            If rowset Is Nothing Then Exit Function
            If rowset.Rows.Count > 0 Then
                g_BegBal = VIsDBNulls(rowset.Rows(0).Item("begBal"), 1)
                g_DeBal = VIsDBNulls(rowset.Rows(0).Item("Debitbal"), 1)
                g_CrBal = VIsDBNulls(rowset.Rows(0).Item("creditBal"), 1)
                g_YtdDeBal = VIsDBNulls(rowset.Rows(0).Item("ytddebal"), 1)
                g_YtdCrBal = VIsDBNulls(rowset.Rows(0).Item("ytdcrbal"), 1)
                g_EndBal = VIsDBNulls(rowset.Rows(0).Item("endBal"), 1)
            End If
            '获取外币币别余额
            rowset = SelectRecord(strCmd4val & "And Base=-1").Tables(0)
            If rowset Is Nothing Then Exit Function
            If rowset.Rows.Count > 0 Then
                g_BegBalB = VIsDBNulls(rowset.Rows(0).Item("begBal"), 1)
                g_DeBalB = VIsDBNulls(rowset.Rows(0).Item("Debitbal"), 1)
                g_CrBalB = VIsDBNulls(rowset.Rows(0).Item("creditBal"), 1)
                g_YtdDeBalB = VIsDBNulls(rowset.Rows(0).Item("ytddebal"), 1)
                g_YtdCrBalB = VIsDBNulls(rowset.Rows(0).Item("ytdcrbal"), 1)
                g_EndBalB = VIsDBNulls(rowset.Rows(0).Item("endBal"), 1)
            End If
            Return True
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            Return False
        End Try
    End Function
    '<summary>
    '由核算项目的代码。获取该核算项目的ID
    '</summary>
    '<param name="mClsID">核算项目分类编码</param>
    '<param name="mItemID">核算项目代码</param>
    '<returns></returns>
    '<remarks></remarks>
    Function GetItemDetailID2(ByVal mClsID As String, ByVal mItemID As String) As String
        Dim rowset As DataTable
        Dim strTemp As String
        Dim idsTemp As Integer
        Try
            ' Returns the distinct NumberIDs of the item joined by commas, such as "A01,A02", or
            ' just "A01" for one row. The class filter is skipped when mClsID is idsDummy or
            ' idsEmpty.
            If mItemID = "" Or mItemID = idsDummy Then Return ""
            GetItemDetailID2 = String.Empty

            strTemp = "select distinct NumberID from Item where NumberID<>'*' and ItemID='" & CheckSQL(mItemID) & "'"
            If mClsID <> idsDummy And mClsID <> idsEmpty Then strTemp = strTemp & " and itemClassID='" & MakeSQLString(mClsID) & "'"
            rowset = SelectRecord(strTemp).Tables(0)
            If rowset Is Nothing Then Return ""
            If rowset.Rows.Count = 0 Then Return ""
            For idsTemp = 0 To rowset.Rows.Count - 1
                If rowset.Rows.Count = 1 Then
                    GetItemDetailID2 = VIsDBNulls(rowset.Rows(idsTemp).Item("NumberID"), 0)
                Else
                    GetItemDetailID2 = GetItemDetailID2 & "," & VIsDBNulls(rowset.Rows(idsTemp).Item("NumberID"), 0)
                End If
            Next
            ' With several rows the string starts with a comma, which the Mid statement turns into
            ' a space for Trim to remove.
            If Left(GetItemDetailID2, 1) = "," Then
                Mid$(GetItemDetailID2, 1, 1) = " "
            End If
            If Right(GetItemDetailID2, 1) = "," Then GetItemDetailID2 = Left(GetItemDetailID2, Len(GetItemDetailID2) - 1)
            GetItemDetailID2 = Trim(GetItemDetailID2)
            Return GetItemDetailID2
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            Return ""
        End Try
    End Function
    '<summary>
    '由核算项目的代码。获取该核算项目的ID
    '</summary>
    '<param name="mClsID">核算项目分类编码</param>
    '<param name="mItemID">核算项目代码</param>
    '<returns></returns>
    '<remarks></remarks>
    Function GetItemDetailID(ByVal mClsID As String, ByVal mItemID As String) As String
        Dim rowset As DataTable
        Dim strTemp As String
        Dim idsTemp As Integer
        Try
            If mItemID = "" Or mItemID = idsDummy Then Return ""
            GetItemDetailID = String.Empty

            ' Same lookup as GetItemDetailID2, but each code is wrapped in quotes for a SQL IN
            ' list: two rows give "'A01','A02'" and one row gives "'A01'". There is no distinct
            ' here, so a repeated NumberID appears once per row.
            strTemp = "select  * from Item where NumberID<>'*' and ItemID='" & CheckSQL(mItemID) & "'"
            If mClsID <> idsDummy And mClsID <> idsEmpty Then strTemp = strTemp & " and itemClassID='" & MakeSQLString(mClsID) & "'"
            rowset = SelectRecord(strTemp).Tables(0)
            If rowset Is Nothing Then Return ""
            If rowset.Rows.Count = 0 Then Return ""
            For idsTemp = 0 To rowset.Rows.Count - 1
                If rowset.Rows.Count = 1 Then
                    GetItemDetailID = " '" & VIsDBNulls(rowset.Rows(idsTemp).Item("NumberID"), 0) & "'"
                Else
                    GetItemDetailID = GetItemDetailID & ",'" & VIsDBNulls(rowset.Rows(idsTemp).Item("NumberID"), 0) & "'"
                End If
            Next
            If Left(GetItemDetailID, 1) = "," Then
                Mid$(GetItemDetailID, 1, 1) = " "
            End If
            GetItemDetailID = Trim(GetItemDetailID)
            Return GetItemDetailID
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            Return ""
        End Try
    End Function


    '<summary>获取出纳科目的发生额和余额。</summary>
    '<param name="mFyear">年度</param>
    '<param name="mPeriod">月份</param>
    '<param name="strAcct">科目编码</param>
    '<param name="strCyID">币种</param>
    '<returns></returns>
    '<remarks></remarks>
    Function GetCn_AcctBal(ByVal mFyear As Integer, ByVal mPeriod As Integer, ByVal strAcct As String, ByVal strCyID As String) As Boolean
        Dim rowset() As DataRow
        Dim rstr As String
        Try
            ' All cashier fields are zeroed first, so any branch that finds nothing reports zeros.
            cn_BegBal = 0 : cn_DeBal = 0 : cn_CrBal = 0 : cn_YtdDeBal = 0 : cn_YtdCrBal = 0 : cn_EndBal = 0
            cn_BegBalFor = 0 : cn_DeBalFor = 0 : cn_CrBalFor = 0 : cn_YtdDeBalFor = 0 : cn_YtdCrBalFor = 0 : cn_EndBalFor = 0
            cn_BegCrBal = 0 : cn_BegDeBal = 0 : cn_BegCrBalFor = 0 : cn_BegDeBalFor = 0
            If dtcn_Bal Is Nothing Then dtcn_Bal = getdtcn_Bal()
            rstr = "FYear='" & mFyear & "' and period='" & mPeriod & "' and AccountID='" & strAcct &
                    "' and CurrencyID='" & strCyID & "'"
            rowset = dtcn_Bal.Select(rstr)
            If rowset Is Nothing Then Exit Function
            ' A V_cn_Bal row supplies every figure, including the beginning debit and credit
            ' splits.
            If rowset.Length > 0 Then
                cn_BegBal = VIsDBNulls(rowset(0).Item("BeginBal"), 1)
                cn_DeBal = VIsDBNulls(rowset(0).Item("Debit"), 1)
                cn_CrBal = VIsDBNulls(rowset(0).Item("Credit"), 1)
                cn_YtdDeBal = VIsDBNulls(rowset(0).Item("YtdDebit"), 1)
                cn_YtdCrBal = VIsDBNulls(rowset(0).Item("YtdCredit"), 1)
                cn_EndBal = VIsDBNulls(rowset(0).Item("EndBal"), 1)
                cn_BegDeBal = VIsDBNulls(rowset(0).Item("BegDebit"), 1)
                cn_BegCrBal = VIsDBNulls(rowset(0).Item("BegCredit"), 1)
                cn_BegDeBalFor = VIsDBNulls(rowset(0).Item("BegDebitFor"), 1)
                cn_BegCrBalFor = VIsDBNulls(rowset(0).Item("BegCreditFor"), 1)
                '原币
                cn_BegBalFor = VIsDBNulls(rowset(0).Item("BeginBalFor"), 1)
                cn_DeBalFor = VIsDBNulls(rowset(0).Item("DebitFor"), 1)
                cn_CrBalFor = VIsDBNulls(rowset(0).Item("CreditFor"), 1)
                cn_YtdDeBalFor = VIsDBNulls(rowset(0).Item("YtdDebitFor"), 1)
                cn_YtdCrBalFor = VIsDBNulls(rowset(0).Item("YtdCreditFor"), 1)
                cn_EndBalFor = VIsDBNulls(rowset(0).Item("EndBalFor"), 1)
            Else
                ' Without a stored balance, month totals are summed from the cached cn_xj_yhrjz
                ' rows with the same filter and copied into the year-to-date fields. The beginning
                ' and ending figures stay zero. For example, debit rows of 50 and 70 give cn_DeBal
                ' and cn_YtdDeBal of 120.
                If dtxjyhrjz Is Nothing Then dtxjyhrjz = getdtxjyhrjz()
                cn_DeBalFor = VIsDBNulls(dtxjyhrjz.Compute("sum(AmountFor)", rstr & " And DebitTotal<>0"), 1)
                cn_CrBalFor = VIsDBNulls(dtxjyhrjz.Compute("sum(AmountFor)", rstr & " And CreditTotal<>0"), 1)
                cn_YtdDeBalFor = cn_DeBalFor
                cn_YtdCrBalFor = cn_CrBalFor
                cn_DeBal = VIsDBNulls(dtxjyhrjz.Compute("sum(DebitTotal)", rstr), 1)
                cn_CrBal = VIsDBNulls(dtxjyhrjz.Compute("sum(CreditTotal)", rstr), 1)
                cn_YtdDeBal = cn_DeBal
                cn_YtdCrBal = cn_CrBal
            End If
            Return True
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16028", "获取出纳科目余额出错！", "")
            Return False
        End Try
    End Function
    '<summary></summary>
    '<param name="mAcctID"></param>
    '<returns></returns>
    '<remarks></remarks>
    Function GetCn_AcctName(ByVal mAcctID As String) As String
        Dim rowset() As DataRow
        Try
            GetCn_AcctName = ""
            If mAcctID = "" Then Return ""
            If dtcn_Acct Is Nothing Then dtcn_Acct = getdtcn_Acct()
            ' Looks up FAcctName in the cached cn_Account table by AccountID; Exit Function
            ' returns the "" preset.
            rowset = dtcn_Acct.Select("AccountID='" & mAcctID & "'")
            If rowset Is Nothing Then Exit Function
            If rowset.Length = 0 Then Return ""
            GetCn_AcctName = rowset(0).Item("FAcctName")
            rowset = Nothing
            '释放内存
            Return Trim(GetCn_AcctName)
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            MsgShow(Excp, "16029", "获取出纳科目名称出错。", "")
            Return ""
        End Try
    End Function
    '<summary>取某天某个科目下科目的借方发生额和贷方发生额</summary>
    '<param name="mAcctID">科目编号</param>
    '<param name="mCyID">币别ID</param>
    '<param name="tDate">日期</param>
    '<returns></returns>
    '<remarks></remarks>
    Function getCn_DCDay(ByRef mAcctID As String, ByRef mCyID As String, ByRef tDate As Date) As Boolean
        Dim strSql As String
        Dim rowset As System.Data.DataTable
        Try
            ' An empty account returns False and leaves cn_DeBalST and cn_CrBalST untouched.
            If mAcctID = String.Empty Then Exit Function
            cn_DeBalST = 0 : cn_CrBalST = 0

            ' Queries cn_xj_yhrjz in the database rather than the cache, comparing the date as
            ' formatted text on both sides. The aggregate returns one row even when nothing
            ' matches, and its null sums become 0.
            strSql = "SELECT sum(DebitTotal)as sDebit,sum(CreditTotal)as sCredit" &
                         " FROM cn_xj_yhrjz " &
                         " where format(dtdate,'YYYY-MM-dd')='" & Format(tDate, "yyyy-MM-dd") &
                         "' and AccountID='" & MakeSQLString(mAcctID) & "' AND CurrencyID='" & MakeSQLString(mCyID) & "'"

            rowset = SelectRecord(strSql).Tables(0)
            If rowset IsNot Nothing Then
                If rowset.Rows.Count = 0 Then Return False
                cn_DeBalST = VIsDBNulls(rowset.Rows(0).Item("sDebit"), 1)
                cn_CrBalST = VIsDBNulls(rowset.Rows(0).Item("sCredit"), 1)
                rowset = Nothing
            End If
            Return True
        Catch Excp As Exception
            WriteErrorLogs(Excp.ToString)
            ' After an exception the message has code 16030 and no text, and the function returns
            ' the default False.
            MsgShow(Excp, "16030", "", "")
        End Try
    End Function
End Module
