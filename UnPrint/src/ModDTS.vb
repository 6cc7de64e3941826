' Copies an accounting data source into a local temporary database through DTS packages, then
' rewrites the copied data with product-specific SQL and fix-up routines. GetDataBase and
' GetMdbBalance each put a new package in the shared oPackage, let helper routines add copy steps
' to it, run its steps in order while advancing a progress object, and release it through
' ClearDTSPackage. GetDataBase also fills g_GetDataSQL with query text read from the version
' tables, after ReplStrings swaps in the current account-set values. UpdateTempDatabase is meant
' to run on the copied data afterwards. It expands and runs a colon-separated script, calls the
' update routines chosen by per-product flags and by g_SoftTag, deletes all-zero balance rows and
' compacts the database.
Partial Module ModDTS

    '获取数连接字符串类型
    Public _gdbPath As strdbpath

    ''' <summary>
    ''' UpdateTempDatabase sets this to True on entry, before any of its checks, so it stays True
    ''' even when that function returns False.
    ''' </summary>
    Public ChkUpdateTemp As Boolean = False '第一调拷贝临时数据的时候  才检测 其他更新的时候 不检测

#Region "数据处理"

    ''' <summary>
    ''' 对查到的sql脚本进行替换
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReplStrings(ByVal mstr As String) As String
        ' On any exception the error is logged and "" is returned, so a failed substitution gives
        ' the caller empty SQL text rather than an error.
        Try
            '替换 计算公式中  <  > 这两个字符 在xml文件中保存转换时会丢失
            mstr = mstr.Replace("lt;", "<")
            mstr = mstr.Replace("gt;", ">")
            ' Placeholders are replaced only for the listed tags. For KDS only KDFYEAR is
            ' replaced. For tags 24–28, 36 and 37, GLZT, FYEAR, COMP_CODE and COPY_CODE are
            ' replaced, in that order. Any other tag gets back only the lt;/gt; conversion.
            ' String.Replace is case-sensitive, so a token such as "glzt" in lower case is left as
            ' it is.
            Select Case g_SoftTag
                Case SoftVersion.KDS
                    mstr = mstr.Replace("KDFYEAR", gChangeZT.ChangeZTYear)
                Case 24, 25, 26, 27, 28, 36, 37
                    '以下是MSSQL需要的
                    mstr = mstr.Replace("GLZT", gChangeZT.ChangeZTdb)
                    mstr = mstr.Replace("FYEAR", gChangeZT.ChangeZTYear)
                    mstr = mstr.Replace("COMP_CODE", gChangeZT.Comp_code)
                    mstr = mstr.Replace("COPY_CODE", gChangeZT.Copy_code)
            End Select
            Return mstr
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 获得选择任务的数据库类型，返回数据库连接类型，适用于拷贝普通数据库，余额数据库，临时数据库
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataBase() As Boolean
        Dim myRow() As DataRow
        Dim myDataRow As DataRow
        Dim oStep As DTS.Step
        Try
            Dim lngStepCnt As Integer
            Dim objProgress As DTSProgressInfo
            ' Each call builds a new package in the module-level oPackage. CreateAccTabSteps and
            ' mCallCopyDataBase add steps to it, and the loop below runs them.
            oPackage = New DTS.Package2Class '声明objectDTS包

            '这个用来根据选择具体任务创建任务的前置步骤以及table任务的参数
            If CreateAccTabSteps() = False Then Return False

            ' Tag 28 reads from the system database DBSysAcc, and every other tag reads from the
            ' selected account-set database. ConnSQL.StrDB is set before any copy step is added.
            If g_SoftTag = 28 Then
                ConnSQL.StrDB = DBSysAcc '系统数据库数据
            Else
                ConnSQL.StrDB = gChangeZT.ChangeZTdb  '一般账套数据库
            End If

            '获取对应账套的版本
            If Not dtSoftVer Is Nothing Then
                ' The filter puts g_SoftTag inside a quoted literal, and only the first matching
                ' row is used. DataTable.Select returns an empty array, not Nothing, when nothing
                ' matches, which is why the Length check matters.
                myRow = dtSoftVer.Select("SoftID='" & g_SoftTag & "'")
                If Not myRow Is Nothing Then
                    If myRow.Length > 0 Then

                        '获取对应账套版本对应的任务名
                        Dim mrow() As DataRow
                        ' The sqlID of the version row picks the SQL row. If no row matches, mrow
                        ' is empty, mrow(0) throws, and the outer Catch logs the error and returns
                        ' False.
                        mrow = dtSoftSql.Select("sqlID='" & myRow(0)("sqlID") & "'")
                        If Not mrow Is Nothing Then
                            myDataRow = mrow(0)
                            '获取总帐子目的用户体现字段
                            g_GetDataSQL.Account = ReplStrings(GLApp.VIsDBNulls(myDataRow("Account"), 0))
                            g_GetDataSQL.Item = ReplStrings(GLApp.VIsDBNulls(myDataRow("Item"), 0))  '获取账户表子目的用户体现字段 
                            g_GetDataSQL.ItemClass = ReplStrings(GLApp.VIsDBNulls(myDataRow("ItemClass"), 0))  '获取科目类别表的用户体现字段 
                            g_GetDataSQL.GLCy = ReplStrings(GLApp.VIsDBNulls(myDataRow("GLCy"), 0))  '获取币种表的用户体现字段 
                            g_GetDataSQL.VoucherGroup = ReplStrings(GLApp.VIsDBNulls(myDataRow("VoucherGroup"), 0))  '获取凭证组表的用户体现字段 
                            g_GetDataSQL.Levenl = ReplStrings(GLApp.VIsDBNulls(myDataRow("Levenl"), 0))
                            g_GetDataSQL.Voucher = ReplStrings(GLApp.VIsDBNulls(myDataRow("Voucher"), 0))  '获取凭证主表的用户体现字段 
                            g_GetDataSQL.VoucherEntry = ReplStrings(GLApp.VIsDBNulls(myDataRow("VoucherEntry"), 0))  '获取凭证分录表的用户体现字段 
                            g_GetDataSQL.Balance = ReplStrings(GLApp.VIsDBNulls(myDataRow("Balance"), 0))  '获取余额表的用户体现字段 

                            g_GetDataSQL.QtyBal = ReplStrings(GLApp.VIsDBNulls(myDataRow("QtyBal"), 0)) '获取数量余额表的用户体现字段 

                            g_GetDataSQL.MultiColumnLedger = ReplStrings(GLApp.VIsDBNulls(myDataRow("MultiColumnLedger"), 0)) '获取多栏账主表  
                            g_GetDataSQL.MultiColumn = ReplStrings(GLApp.VIsDBNulls(myDataRow("MultiColumn"), 0)) '获取多栏账分录表
                            g_GetDataSQL.SystemAcc = ReplStrings(GLApp.VIsDBNulls(myDataRow("SystemAcc"), 0)) '获取系统账套设置表
                            g_GetDataSQL.SubAcct = ReplStrings(GLApp.VIsDBNulls(myDataRow("SubAcct"), 0))    '获取科目子目表

                            g_GetDataSQL.cn_Balance = ReplStrings(GLApp.VIsDBNulls(myDataRow("cn_Balance"), 0)) '获取余额表的用户体现字段 
                            g_GetDataSQL.cn_Account = ReplStrings(GLApp.VIsDBNulls(myDataRow("cn_Account"), 0)) '获取科目表的用户体现字段 
                            g_GetDataSQL.cn_xj_yhrjz = ReplStrings(GLApp.VIsDBNulls(myDataRow("cn_xj_yhrjz"), 0))

                            '释放内存
                            mrow = Nothing
                        End If
                    End If
                    myRow = Nothing
                End If

                ' The database kind is the text after the first underscore of g_SoftNameID. For
                ' example, "A_B" gives "B". With no underscore, index 1 is out of range and the
                ' outer Catch returns False.
                Dim strSoftType As String = g_SoftNameID.Split("_")(1)
                If strSoftType = CStr(SoftType.Oracle) Then  'oracle数据库   现在场景app账套管理第一次增加账套才启用
                    If mCallCopyDataBase(DataBaseType.Oracle) = False Then Return False
                ElseIf strSoftType = CStr(SoftType.SQL) Then  'sqlserve数据库   现在场景app账套管理第一次增加账套才启用
                    If mCallCopyDataBase(DataBaseType.SQL) = False Then Return False
                ElseIf strSoftType = CStr(SoftType.Access) Then  'Access数据库
                    ' For Access the account-set database value is used directly as the file path,
                    ' and it must be set before mCallCopyDataBase adds the copy steps.
                    FilePath.dbFilePath = gChangeZT.ChangeZTdb
                    If mCallCopyDataBase(DataBaseType.Access) = False Then Return False
                ElseIf strSoftType = CStr(SoftType.AccessPwd) Then
                    ' Only tags 2 and 14 (SysAccess) and tags 15 and 27 (PwdAccess) add copy steps
                    ' in this branch. Other tags, and a kind that matches no branch, add nothing
                    ' here and only run the steps already in the package.
                    If g_SoftTag = 2 Or g_SoftTag = 14 Then '条码2
                        If mCallCopyDataBase(DataBaseType.SysAccess) = False Then Return False
                    ElseIf g_SoftTag = 15 Or g_SoftTag = 27 Then '工业总帐
                        If mCallCopyDataBase(DataBaseType.PwdAccess) = False Then Return False
                    End If
                End If
            End If

            ' A failing step is logged and shown here, the steps after it are skipped, and the
            ' function returns False, as for a failure before the steps.
            Try
                ' The progress range is 0 to the step count, and the value is the number of steps
                ' finished. oStep is declared outside both Try blocks, so each Catch can name the
                ' step that was running; before the first step it is Nothing and only the suffix
                ' is shown.
                objProgress = DTSProgressInfo.CreateInfo(0, oPackage.Steps.Count)
                lngStepCnt = 0
                For Each oStep In oPackage.Steps
                    oStep.Execute()
                    lngStepCnt = lngStepCnt + 1
                    objProgress.setValue(lngStepCnt)
                Next
            Catch ex As Exception
                WriteErrorLogs(ex.ToString)
                MsgShow(ex, "04001", If(oStep IsNot Nothing, oStep.Name, "") & " 任务失败。", "")
                ClearDTSPackage()
                Return False
            End Try

            ' GLApp.getConnection is reached only after every step has succeeded. The package is
            ' then released before DeleteBalanceRecord runs.
            GLApp.getConnection()

            '删除内存中的备份数据
            ClearDTSPackage()

            Call DeleteBalanceRecord()

            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            ' This handler covers failures outside the step loop: the SQL loading, the copy-step
            ' setup, getConnection and DeleteBalanceRecord.
            MsgShow(ex, "04001", If(oStep IsNot Nothing, oStep.Name, "") & " 任务失败。", "")
            ClearDTSPackage()
            Return False
        End Try

    End Function

    '获取余额数据库数据
    Public Function GetMdbBalance() As Boolean
        Dim oStep As DTS.Step
        Try
            ' The balance copy follows the same pattern as GetDataBase, but its steps come from
            ' CreateMdbTabSteps and mCallCopMdbBal. It does not set ConnSQL.StrDB, fill
            ' g_GetDataSQL or call getConnection.
            oPackage = New DTS.Package2Class  '声明objectDTS包
            If CreateMdbTabSteps() = False Then Return False '这个用来根据选择具体任务创建任务的前置步骤以及table任务的参数
            If mCallCopMdbBal() = False Then Return False
            ' As in GetDataBase, a failed step stops the remaining steps and the function returns
            ' False.
            Try
                Dim objProgress As DTSProgressInfo
                objProgress = DTSProgressInfo.CreateInfo(0, oPackage.Steps.Count)
                Dim lngStepCnt As Integer
                lngStepCnt = 0
                ' Each step runs in collection order. The first exception stops the loop, so later
                ' steps never run against a partly copied table.
                For Each oStep In oPackage.Steps
                    oStep.Execute()
                    lngStepCnt = lngStepCnt + 1
                    objProgress.setValue(lngStepCnt)
                Next
            Catch ex As Exception
                WriteErrorLogs(ex.ToString)
                MsgShow(ex, "04001", If(oStep IsNot Nothing, oStep.Name, "") & " 任务失败。", "")
                ClearDTSPackage()
                Return False
            End Try

            '删除内存中的备份数据
            ClearDTSPackage()

            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "04001", If(oStep IsNot Nothing, oStep.Name, "") & " 任务失败。", "")
            ClearDTSPackage()
            Return False
        End Try
    End Function


    '删除内存中的备份数据
    Private Sub ClearDTSPackage()
        ' UnInitialize frees the package's resources before the reference is dropped. Because of
        ' the guard, a second call finds Nothing and does nothing.
        If Not oPackage Is Nothing Then
            oPackage.UnInitialize()
            oPackage = Nothing
        End If
    End Sub

#End Region

#Region "更新拷贝的临时数据库"

    ''' <summary>
    ''' Returns False if the configuration rows or the period parameter are missing. Otherwise it
    ''' runs every stage below in a fixed order. An exception is logged, shown with code 04002, and
    ''' turned into False.
    ''' </summary>
    Public Function UpdateTempDatabase() As Boolean '更新临时数据
        Dim myRow() As DataRow
        Dim myRow1() As DataRow
        Dim i As Integer
        Dim sSQLCashBank As Integer
        Dim sSQLAccGroup As Integer
        Dim sSQLAmountFor As Integer
        Dim sSQLCy As Integer
        Dim sSQLBalYear As Integer
        Dim sSQLVouID As Integer
        Dim sSQLLevenl As Integer
        Dim sSQLMulti As Integer
        Dim sSQLBalance As Integer
        Dim sSQLQtyBal As Integer
        Dim sSQLAllAcctBal As Integer

        Dim strSQL() As String
        Dim strRunsql As String
        Dim strUpsql As String

        Dim iCount As Integer = 0

        ChkUpdateTemp = True '需要检测账套信息 这个过程是第一次拷贝临时数据

        Try

            strRunsql = ""

            If dtDBTemp Is Nothing Then
                Return False
            Else
                ' The SoftID row gives UpSqlID, and the dtUpDBSql row holds the script and the 0/1
                ' flags. If either Select matches nothing, the (0) index throws and the Catch
                ' returns False.
                myRow = dtDBTemp.Select("SoftID='" & g_SoftTag & "'")
                If myRow Is Nothing Then
                    Return False
                End If

                myRow1 = dtUpDBSql.Select("UpSqlID='" & myRow(0)("UpSqlID") & "'")
                If myRow1 Is Nothing Then
                    Return False
                End If

                ' Each sSQL column holding 1 turns on one later update routine and one progress
                ' unit. A value that cannot convert to Integer throws into the Catch.
                strUpsql = myRow1(0)("sUpSQL") '获取更新语句
                sSQLCashBank = myRow1(0)("sSQLCashBank")
                sSQLAccGroup = myRow1(0)("sSQLAccGroup")
                sSQLAmountFor = myRow1(0)("sSQLAmountFor")
                sSQLCy = myRow1(0)("sSQLCy")
                sSQLBalYear = myRow1(0)("sSQLBalYear")
                sSQLVouID = myRow1(0)("sSQLVouID") '帐套账号

                sSQLLevenl = myRow1(0)("sSQLLevenl")

                sSQLMulti = myRow1(0)("sSQLMulti") '多栏帐主表

                sSQLBalance = myRow1(0)("sSQLBalance") '余额更新
                sSQLQtyBal = myRow1(0)("sSQLQtyBal") '数量余额
                sSQLAllAcctBal = myRow1(0)("sSQLAllAcctBal") '实现余额更新
            End If

            If strUpsql = "" Then Return False

            ' The script is split on ':' into statements. Each piece then gets lt;/gt; converted
            ' first, then every remaining ';' replaced by the period, then NOTBWB replaced.
            ' Converting lt;/gt; first stops their semicolons from being turned into the period.
            ' For example, "a lt; 5 and p=;" becomes "a < 5 and p=" followed by the period value.
            Dim astr() As String = strUpsql.Split(":")

            For i = 0 To astr.Length - 1
                Dim strtemp As String = ""
                strtemp = astr(i).ToString

                While InStr(strtemp, "lt;") > 0
                    strtemp = strtemp.Replace("lt;", "<")
                End While

                While InStr(strtemp, "gt;") > 0
                    strtemp = strtemp.Replace("gt;", ">")
                End While

                ' The period is read once for each piece. An empty period ends the function with
                ' False before any statement has run.
                Dim strPerod As String = GLApp.glGetSysParam(SysParam.glPeriod)

                If strPerod = "" Then Return False

                While InStr(strtemp, ";") > 0
                    strtemp = strtemp.Replace(";", strPerod) '替换
                End While

                While InStr(strtemp, "NOTBWB") > 0
                    strtemp = strtemp.Replace("NOTBWB", getnotBWBCy)
                End While

                ' A ':' is added back after every piece when there is more than one, so the
                ' rebuilt text ends with ':'. For example, "A:B" becomes "A':B':", which splits
                ' into {"A'", "B'", ""}. The run loop then executes two statements and stops at
                ' the empty one.
                If astr.Length > 1 Then
                    strtemp = strtemp & ":"
                End If
                strRunsql = strRunsql & strtemp
            Next

            strSQL = strRunsql.Split(":")

            ' ilen only sets the progress maximum and does not decide which stages run. It must be
            ' changed along with the iCount increments below whenever a stage is added. For
            ' example, "A:B" (3 elements) with the CashBank and Cy flags set and tag 4 gives 3 + 2
            ' + 3 + 1 + 5 = 14.
            Dim ilen As Integer = strSQL.Length
            If sSQLCashBank = 1 Then
                ilen = ilen + 1
            End If
            If sSQLAccGroup = 1 Then
                ilen = ilen + 1
            End If
            If sSQLCy = 1 Then
                ilen = ilen + 1
            End If
            If sSQLAmountFor = 1 Then
                ilen = ilen + 1
            End If
            If sSQLBalYear = 1 Then
                ilen = ilen + 1
            End If
            If sSQLVouID = 1 Then
                ilen = ilen + 1
            End If
            If sSQLLevenl = 1 Then
                ilen = ilen + 1
            End If
            If sSQLMulti = 1 Then
                ilen = ilen + 1
            End If
            ilen = ilen + 1
            ilen = ilen + 1
            ilen = ilen + 1

            ' These are extra units kept for the product-specific routines further down. For
            ' example, tags 25 and 26 reserve three units for their three calls.
            Select Case g_SoftTag
                Case SoftVersion.KDS
                    ilen = ilen + 1  '增加科目的所属系统枚举值
                Case 3
                    ilen = ilen + 1
                Case 4
                    ilen = ilen + 1
                Case 5
                    ilen = ilen + 1
                Case 12
                    ilen = ilen + 1
                Case 15
                    ilen = ilen + 1
                    ilen = ilen + 1
                Case 18
                    ilen = ilen + 1
                    ilen = ilen + 1
                Case 25, 26
                    ilen = ilen + 1
                    ilen = ilen + 1
                    ilen = ilen + 1
                Case 27
                    ilen = ilen + 1
                Case 28
                    ilen = ilen + 1
                Case 35
                    ilen = ilen + 1
                Case 36
                    ilen = ilen + 1
                Case 37
                    ilen = ilen + 1
            End Select

            If sSQLBalance = 1 Then
                ilen = ilen + 1
            End If
            If sSQLQtyBal = 1 Then
                ilen = ilen + 1
            End If
            If sSQLAllAcctBal = 1 Then
                ilen = ilen + 1
            End If

            ilen = ilen + 1
            ilen = ilen + 1
            ilen = ilen + 1
            ilen = ilen + 1
            ilen = ilen + 1 '并询最后 获取余额表的参考值

            Dim objProgress As DTSProgressInfo
            objProgress = DTSProgressInfo.CreateInfo(0, ilen)

            ' Each statement runs through ExecuteAccess. The first empty or failing statement ends
            ' the loop, but the routines after it still run and the function can still return
            ' True.
            For i = 0 To strSQL.Length - 1
                Dim strtemp As String = ""
                strtemp = strSQL(i).ToString
                If strtemp = "" Then
                    Exit For
                End If

                If ExecuteAccess(strtemp, True) = False Then
                    Exit For
                End If
                iCount = iCount + 1
                ' Progress uses the zero-based index here. iCount counts the statements that
                ' succeeded, and the steps below keep counting from it.
                objProgress.setValue(i)
            Next

            '更新生成临时数据 是从数据库中获取的币种信息，包括折合汇率，往凭证分录表中插入折合汇率信息

            If sSQLCashBank = 1 Then
                '更新帐套下银行类型的标示
                UpdateCashBank()
                iCount = iCount + 1
                objProgress.setValue(iCount)
            End If

            If sSQLAccGroup = 1 Then
                '系统科目设置特殊处理
                UpdateAccountGroup()
                iCount = iCount + 1
                objProgress.setValue(iCount)
            End If

            ' The flag-driven routines always run in this order, each followed by one progress
            ' step. Moving one changes the data the later routines see.
            If sSQLCy = 1 Then
                UpdateCy()
                iCount = iCount + 1
                objProgress.setValue(iCount)
            End If

            If sSQLAmountFor = 1 Then
                UpdateAmountFor()
                iCount = iCount + 1
                objProgress.setValue(iCount)
            End If

            If sSQLBalYear = 1 Then
                UpdateBalanceFYear()
                iCount = iCount + 1
                objProgress.setValue(iCount)
            End If

            If sSQLVouID = 1 Then
                UpdateVoucherID()
                iCount = iCount + 1
                objProgress.setValue(iCount)
            End If

            If sSQLLevenl = 1 Then
                UpdateLevenl()
                iCount = iCount + 1
                objProgress.setValue(iCount)
            End If

            If sSQLMulti = 1 Then
                UpdateMultiLedgerID()
                iCount = iCount + 1
                objProgress.setValue(iCount)
            End If

            '保存到临时数据库表里
            UPDATETempDB()
            ' These three stages run for every product whatever the flags are, and they match the
            ' three fixed units added to ilen.
            iCount = iCount + 1
            objProgress.setValue(iCount)

            '增加缺少的总帐子目 IsOnlyDetailVoucher =1的时候是ORACLE 其他都是要考虑在InsertVchToBalance
            gInsertVchToBalance()
            iCount = iCount + 1
            objProgress.setValue(iCount)

            UpdAcctFullName() '对总帐子目的2个字段进行更新
            iCount = iCount + 1
            objProgress.setValue(iCount)

            ' Product-specific fixes come after the common stages and before the balance-flag
            ' routines. Tag 31 calls its routine without advancing progress.
            Select Case g_SoftTag
                Case SoftVersion.KDS
                    UpDateKDSClsID()
                    iCount = iCount + 1
                    objProgress.setValue(iCount)
                    InsertNoAcctToBalance(True)
                    iCount = iCount + 1
                    objProgress.setValue(iCount)
                Case 3
                    ' Unit price is derived as amount divided by quantity; for example, Amountfor
                    ' 100 and Quantity 4 give 25. Rows with zero quantity keep their stored price,
                    ' and the Quantity<>0 filter avoids division by zero.
                    ExecuteAccess("update VoucherEntry set UnitPrice=Amountfor/Quantity where Quantity<>0", True)

                    InsertUFItems(3) '药品的时候 有特殊的工资项目
                    iCount = iCount + 1
                    objProgress.setValue(iCount)
                Case 35
                    ExecuteAccess("update VoucherEntry set UnitPrice=Amountfor/Quantity where Quantity<>0", True)
                    InsertUFItems(35)
                    iCount = iCount + 1
                    objProgress.setValue(iCount)
                Case 4
                    InsertUFItems(4)
                    iCount = iCount + 1
                    objProgress.setValue(iCount)
                Case 5
                    'UF的U8多帐套的余额的特殊写法
                    UpdateUFR9Balance()
                    iCount = iCount + 1
                    objProgress.setValue(iCount)
                Case 12
                    UpdatePCBalance()
                    iCount = iCount + 1
                    objProgress.setValue(iCount)
                Case 31
                    updatePCcn_Account()
                Case 18
                    'V804版本中部分NEWBM账套中会插入多余的帐表信息
                    InsertDetailToBalance() '对于NEWBM插入应增加的帐表科目
                    iCount = iCount + 1
                    objProgress.setValue(iCount)
                    InsertDetailToQtyBal() '对于有存的帐表插入数量帐表
                    iCount = iCount + 1
                    objProgress.setValue(iCount)
                Case 25, 26
                    UpDateFoundercyBalance() '重新根据凭证母表设置一个起始币种值
                    iCount = iCount + 1
                    objProgress.setValue(iCount)
                    ' For tags 25 and 26, UpdateBalance runs here, and it runs again below if the
                    ' sSQLBalance flag is 1.
                    UpdateBalance()
                    iCount = iCount + 1
                    objProgress.setValue(iCount)
                    InsertDetailFoundercy()
                    iCount = iCount + 1
                    objProgress.setValue(iCount)
                Case 27 ' 条码2处理 将cn_account的指定数据插入到A9CW中
                    InsertItemsToA9CW(27)
                    iCount = iCount + 1
                    objProgress.setValue(iCount)
                Case 28
                    InsertItemsToA9CW(28) '条码3
                    iCount = iCount + 1
                    objProgress.setValue(iCount)
                Case 37
                    InsertLCItems()
                    iCount = iCount + 1
                    objProgress.setValue(iCount)
            End Select

            ' The balance and quantity-balance routines run after all product-specific inserts, so
            ' they see the rows those inserts added.
            If sSQLBalance = 1 Then
                '非下发的余额处理，分类的插入语法不同。
                UpdateBalance()
                iCount = iCount + 1
                objProgress.setValue(iCount)
            End If

            If sSQLQtyBal = 1 Then
                '更新数量余额表
                UpdateQtyBalance()
                iCount = iCount + 1
                objProgress.setValue(iCount)
            End If

            If sSQLAllAcctBal = 1 Then
                '对于例如金蝶的实现余额需要进行汇总
                UpdateAllAcctBalance()
                iCount = iCount + 1
                objProgress.setValue(iCount)
            End If

            '特殊处理
            If g_SoftTag = 15 Then ' 畅捷通 V09.12.D073 对于余额数据进行并账处理
                Updategasoftbal()
                iCount = iCount + 1
                objProgress.setValue(iCount)
                ' 插入分P科目的，V09.04D066
                InsertNoAcctToBalance(False)
                iCount = iCount + 1
                objProgress.setValue(iCount)
                ' 将总帐子目插入到balance表中，但balance表不一定是全的，因为公司未做的科目这时候没有
                iAllAcctToBalance()
                iCount = iCount + 1
                objProgress.setValue(iCount)
                ' 更新balance表
                UpdateBalance()
                iCount = iCount + 1
                objProgress.setValue(iCount)
                ' V11.4-30。默认predefined科目无法使用
                UpdateeAbax6Tag()
                iCount = iCount + 1
                objProgress.setValue(iCount)
                SetNothingBal()
            ElseIf g_SoftTag = 3 Then
                updateUFBalance()
                iCount = iCount + 1
                objProgress.setValue(iCount)
            End If

            ' 特殊情况处理（只是针对平台版本而言），将balance表中余额为0的记录删了。主要是未建科目的余额表。版本V10.8D107输出
            ExecuteAccess("delete from balance where beginbalance=0 and debit=0 and credit=0 and ytddebit=0 and ytdcredit=0 and endbalance=0", True)
            ' 特殊情况处理（只是针对平台版本而言），将qtybal表中余额为0的记录删了。主要是未建科目的余额表。版本V10.8D107输出
            ExecuteAccess("delete from qtybal where beginqty=0 and debitqty=0 and creditqty=0 and ytddebitqty=0 and ytdcreditqty=0 and endqty=0", True)

            ' 由于发现balance表中的clsid有重复的。
            ' 下面默认给数据补充一个主键方便后续的处理
            UPDATEBalClsID()
            iCount = iCount + 1
            objProgress.setValue(iCount)
            ' gInsertToBalance runs only after the balance rows have been given keys by the call
            ' just above.
            gInsertToBalance()
            iCount = iCount + 1
            objProgress.setValue(iCount)

            ' The result of ExecuteAccess is not checked here, so a failure to add the key does
            ' not stop the function from finishing.
            ExecuteAccess("ALTER TABLE cn_Account ADD CONSTRAINT PrimaryKey PRIMARY KEY(FID)", True)

            ' Compaction comes last, after every write to the temporary database.
            Call CompactDatabase()  '压缩临时数据库优化速度

            Return True
        Catch ex As Exception
            ' Any exception in the stages above lands here. Stages that already ran keep their
            ' changes, and the function returns False.
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "04002", "更新数据失败！", "")
            Return False
        End Try

    End Function

#End Region

End Module
