' Holds the shared connection settings, file paths and lookup tables for the program, and decides
' which account database check to run for the current software entry. GetSysAcctFilePath looks up
' the version row for g_SoftNameID in dtSoftVer and fills DBSysAcc, gsrcTable and ChkAcctDbsql
' from it. It then branches on g_SoftTag and the version number. Tag 4 looks for a database file
' on disk, version 7 uses the Oracle check, tags 36 and 37 use the server-list check, and every
' other entry uses the SQL Server check. A check whose settings have no saved entry first opens a
' settings form, and an empty result from ChkAcctDbsql counts as a missing account database.
Imports System.Data.OracleClient

Module ModSetVal
    Public TitleStr() As Byte = New Byte() {0, 1, 0, 0, 83, 116, 97, 110, 100, 97, 114, 100, 32, 74, 101, 116, 32, 68, 66, 0, 1, 0, 0, 0, 181, 110, 3, 98, 96, 9, 194, 85, 233, 169, 103, 114, 64, 63, 0, 156}
    Public TitleStrChange() As Byte = New Byte() {88, 78, 55, 148, 26, 36, 150, 65, 78, 71, 89, 79, 85, 0, 32, 37, 67, 66, 24, 48, 58, 41, 54, 64, 62, 202, 188, 74, 135, 8, 49, 103, 148, 17, 51, 119, 16, 89, 25, 40}
    Public Const ProviderSQL As String = "SQLOLEDB"
    Public Const ProviderAccess As String = "Microsoft.Jet.OLEDB.4.0"
    Public Const ProviderOra As String = "MSDAORA"
    Public g_GetDataSQL As strGetDataSQL
    Public ConnSQL As ConnSQLInfo
    Public ConnAccess As ConnAccessInfo
    Public ConnOra As ConnOracleInfo
    Public FilePath As dbFilePathName
    ''' <summary>
    ''' These paths are built from AppPath() when the module's fields are first initialised, not
    ''' each time they are read.
    ''' </summary>
    Public dbTFilePath As String = AppPath() & "SysTemplate.db"
    Public dbSysTFilePath As String = AppPath() & "System.db"
    Public FInfoPath As String = AppPath() & "UNInfo.config"
    Public FConnPath As String = AppPath() & "UNConn.config"
    Public FSIniPath As String = AppPath() & "UNSIni.config"
    Public IniPath As String = AppPath() & "Ini.config"
    Public dbDesFilePath As String = AppPath() & "GLDBTEMP.dat"

    Public Enum eEnType As Short
        Encrypt = 0
        Decrypt = 1
    End Enum

    Public Enum YeNoPad As Short
        Yepad = 0
        Nopad = 1
    End Enum

    Public Enum eMonth As Long
        Jan = 1
        Feb = 2
        Mar = 3
        Apr = 4
        May = 5
        Jun = 6
        Jul = 7
        Aug = 8
        Sep = 9
        Oct = 10
        Nov = 11
        Dec = 12
    End Enum

    Public Structure dbFilePathName
        Dim dbFilePath As String
        Dim dbSysFilePath As String
    End Structure

    Public TUserName As String = "administrator"
    Public TPassword As String = "PLACEHOLDER_PASSWORD"

    Public g_SoftTag As Integer
    Public g_SoftNameID As String
    Public g_SoftName As String
    Public g_SIniKeyName As String
    Public g_SIniSysKeyNa As String
    ''' <summary>系统数据库账套信息存放组</summary>
    Public SysAccPath As String
    Public CheckSqlConn As Boolean

    Public idsFilter As String = "VchFilter"

    Public gSoftMI As String = "_KD"
    Public DBSysAcc As String = String.Empty
    Public gsrcTable As String = String.Empty
    Public ChkAcctDbsql As String = String.Empty
    ''' <summary>
    ''' Table names are separated by colons, the same separator that GetSysAcctFilePath uses to
    ''' split AccsetName.
    ''' </summary>
    Public g_DataBaseTableName As String = "Account:Balance:Voucher:VoucherEntry:VoucherGroup:GLCy:Item:ItemClass:MultiColumnLedger:MultiColumn:QtyBal:Levenl:SubAcct"

    ''' <summary>
    ''' Callers learn that a check failed only through CheckSqlConn, which this method sets to False
    ''' on each failure path; no path here sets it to True.
    ''' </summary>
    Public Sub GetSysAcctFilePath()
        Dim dr As DataRow()
        Dim st As String = String.Empty
        Dim pt As String()
        Dim ChkDBTable As String = String.Empty
        Try
            If Not dtSoftVer Is Nothing Then
                st = g_SoftNameID
                ' An ID ending in the gSoftMI suffix shares the version row of its unsuffixed ID;
                ' for example "A_7_KD" is looked up as "A_7".
                If Right(g_SoftNameID, 3) = gSoftMI Then
                    st = Left(g_SoftNameID, Len(g_SoftNameID) - 3)
                End If
                dr = dtSoftVer.Select("VerNameID='" & st & "'")
                If Not dr Is Nothing Then
                    If dr.Length > 0 Then
                        ' AccsetName must contain at least one colon. The first part becomes
                        ' DBSysAcc and the second becomes gsrcTable; without a colon, pt(1) throws
                        ' and the catch reports the account file as not found.
                        ChkDBTable = CStr(dr(0).Item("AccsetName"))
                        ChkAcctDbsql = CStr(GLApp.VIsDBNulls(dr(0).Item("ChkAccDbSql"), 0))
                        pt = ChkDBTable.Split(":"c)
                        DBSysAcc = pt(0).ToString
                        gsrcTable = pt(1).ToString()
                    End If
                    dr = Nothing
                End If
            End If
            ' For tag 4, the database folder comes from the INI key named by g_SIniSysKeyNa. When
            ' that key is empty, the folder falls back to a fixed folder under the Windows system
            ' directory.
            If g_SoftTag = 4 Then '不需要指定账套，使用系统数据库所在位置
                Dim SysAccDatabasePath As String
                SysAccDatabasePath = ReadIni(g_SIniSysKeyNa, "")
                If SysAccDatabasePath = "" Then
                    SysAccPath = System.Environment.SystemDirectory & "\" & "UFSYSTEM\" & "UFSYSTEM.MDB"
                    SysAccDatabasePath = System.Environment.SystemDirectory & "\" & "UFSYSTEM"
                Else
                    SysAccPath = SysAccDatabasePath & "\" & "UFSYSTEM.MDB"
                End If
                ' The folder is written back to the INI only after the database file has been
                ' found, so a path that does not exist is not saved. A failed write ends the
                ' method with no further checks.
                If System.IO.File.Exists(SysAccPath) = False Then
                    CheckSqlConn = False
                    Exit Sub
                Else
                    If Not WriteIni(g_SIniSysKeyNa, SysAccDatabasePath, "") Then Exit Sub
                End If
            Else
                ' The part after the first underscore is the version number; for example "A_7_KD"
                ' gives "7" and takes the Oracle branch. An ID with no underscore throws here and
                ' lands in the catch.
                Dim Vn As String = g_SoftNameID.Split("_"c)(1)
                If Vn = CStr(7) Then '判断是软件是否使用ORACEL数据库。
                    If Not CheckOraDB() Then
                        CheckSqlConn = False
                        Exit Sub
                    End If
                Else
                    Select Case g_SoftTag
                        Case 36, 37
                            ' If Checksqldbs fails, CheckSqlConn is cleared but execution
                            ' continues. DBSysAcc still falls back to the database name in ConnSQL
                            ' when the version row gave none.
                            If Not Checksqldbs() Then CheckSqlConn = False
                            If DBSysAcc = "" Then DBSysAcc = ConnSQL.StrDB
                        Case Else
                            If Not CheckDataBase() Then CheckSqlConn = False
                    End Select
                End If
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "02001", "账套文件没有找到。", "")
            CheckSqlConn = False
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' The INI key is "OraDBName" followed by the saved SelUserName, so each user keeps its own
    ''' entry. With no saved name, the user must confirm FrmOracle or the result is False; then
    ''' ReadOraConnInfo loads the settings and the account query runs against Oracle.
    ''' </summary>
    Private Function CheckOraDB() As Boolean
        Try
            Dim svalue As String
            svalue = ReadIni("OraDBName" & ReadIni("SelUserName", ""), "")

            If svalue = "" Then '从 INI 读取默认值如果为空将弹出设置界面
                Dim frmOraCnn As New FrmOracle
                If frmOraCnn.ShowDialog() <> DialogResult.OK Then
                    Return False
                End If
            End If

            ReadOraConnInfo()

            If Not CheckedOraAcctDB() Then
                Return False
            End If

            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Follows g_SoftTag to a SoftID row in dtSoftVer, then that row's ClassID to a row in
    ''' dtSoftInfo, and returns its SoftName minus the last two characters. For example "ABCDE"
    ''' gives "ABC". A missing table or row returns an empty string, and a one-character name makes
    ''' Left throw, which the catch also turns into an empty string.
    ''' </summary>
    Public Function GetGLSoftNames() As String
        Try
            Dim strret As String = String.Empty
            Dim drsofver As DataRow()
            Dim drss As DataRow()
            If dtSoftVer Is Nothing Then Return ""
            If dtSoftInfo Is Nothing Then Return ""
            drsofver = dtSoftVer.Select("SoftID='" & CStr(g_SoftTag) & "'")
            If drsofver Is Nothing Then Return ""
            If drsofver.Length = 0 Then Return ""
            drss = dtSoftInfo.Select(CStr("ClassID='" & drsofver(0).Item("ClassID") & "'"))
            If drss Is Nothing Then Return ""
            If drss.Length = 0 Then Return ""
            strret = CStr(GLApp.VIsDBNulls(drss(0).Item("SoftName"), 0))
            If strret <> "" Then
                strret = Left(strret, Len(strret) - 2)
            End If

            Return strret
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The key combines "SQLSrvNameInfo2", the selected user and g_SoftNameID, so each user and
    ''' software pair has its own entry. After the form closes with OK, or an entry already exists,
    ''' ReadSIniInfo loads the settings and True is returned without testing a connection.
    ''' </summary>
    Private Function Checksqldbs() As Boolean
        Try
            Dim validstr As String
            validstr = ReadIni("SQLSrvNameInfo2" & ReadIni("SelUserName", "") & g_SoftNameID, "")
            If validstr = "" Then
                Dim frmSQLs As New FrmsSysCnn
                If frmSQLs.ShowDialog() <> DialogResult.OK Then
                    Return False
                End If
            End If
            ReadSIniInfo()
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Follows the same pattern as Checksqldbs with the "SQLSrvName" key and FrmSQLIni. It then
    ''' adds a login test and the account query, and either failing returns False.
    ''' </summary>
    Private Function CheckDataBase() As Boolean
        Try
            Dim validstr As String
            validstr = ReadIni("SQLSrvName" & ReadIni("SelUserName", "") & g_SoftNameID, "")
            If validstr = "" Then
                Dim frmSqlIni As New FrmSQLIni()
                If frmSqlIni.ShowDialog() <> DialogResult.OK Then
                    Return False
                End If
            End If
            ReadSqlServerConnXML()

            ' WinOrSqlSer set to True selects SQL Server authentication for the login test, and
            ' False selects Windows authentication.
            If ConnSQL.WinOrSqlSer Then
                If Not SQLDMOSQLOrWindowsLogin(SQLSerOrWindowsLogin.SQLLogin) Then Return False
            Else
                If Not SQLDMOSQLOrWindowsLogin(SQLSerOrWindowsLogin.WindowsLogin) Then Return False
            End If

            If Not CheckedAcctDBTb() Then
                Return False
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' An empty ChkAcctDbsql skips the query and passes. The Finally block closes the connection on
    ''' every path, including a failed Open.
    ''' </summary>
    Public Function CheckedOraAcctDB() As Boolean
        Dim OraCnn As New OracleConnection(GetConnectionString(DataBaseType.Oracle))
        Try
            OraCnn.Open()

            If ChkAcctDbsql <> "" Then
                Dim rsAcctTable As DataTable
                rsAcctTable = SelectOraRecord(ChkAcctDbsql, OraCnn).Tables(0)
                ' Exit Try jumps past Return True to the end of the function, so a Nothing table
                ' yields the default False without a message.
                If rsAcctTable Is Nothing Then Exit Try
                If rsAcctTable.Rows.Count = 0 Then
                    MessageBox.Show(MessageString(), "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MessageBox.Show(MessageString(), "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Finally
            If Not OraCnn.State = ConnectionState.Closed Then
                OraCnn.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Runs the same account test as CheckedOraAcctDB, but through GetSelectRecord on the SQL
    ''' Server connection. When SelectRecord fails, indexing Tables(0) throws and the catch shows
    ''' the same message.
    ''' </summary>
    Public Function CheckedAcctDBTb() As Boolean
        Try
            If ChkAcctDbsql <> "" Then
                Dim rsAcctTable As DataTable
                rsAcctTable = GetSelectRecord(DataBaseType.SQL, ChkAcctDbsql).Tables(0)
                If rsAcctTable Is Nothing Then Exit Try
                If rsAcctTable.Rows.Count = 0 Then
                    MessageBox.Show(MessageString(), "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MessageBox.Show(MessageString(), "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
    End Function

    Private Function MessageString() As String
        Return "没有找到" & g_SoftName & "的账套数据库文件所在位置！" & vbCrLf & vbCrLf _
                & "可能的原因：1．没有安装" & g_SoftName & "，2．账套数据库文件位置不正确。"
    End Function

    ''' <summary>
    ''' The caller owns the connection; this method disposes only the command and the adapter. On
    ''' any error it logs, shows code 02009 and returns Nothing, so a caller that indexes Tables(0)
    ''' throws and must handle that itself.
    ''' </summary>
    Public Function SelectOraRecord(ByVal selectCommand As String, ByVal OraCon As OracleConnection) As DataSet
        Try
            Dim OraCmd As New OracleCommand
            OraCmd.Connection = OraCon
            OraCmd.CommandText = selectCommand
            OraCmd.CommandType = CommandType.Text
            Dim SelAdap As New OracleDataAdapter(OraCmd)

            Dim dsReturnValue As New DataSet
            SelAdap.Fill(dsReturnValue)
            OraCmd.Dispose()
            SelAdap.Dispose()
            SelectOraRecord = dsReturnValue
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "02009", "Oracle查询出现异常。", "")
            SelectOraRecord = Nothing
        End Try
    End Function

    Public Structure strGetDataSQL
        Dim Account As String
        Dim Item As String
        Dim ItemClass As String
        Dim Balance As String
        Dim Voucher As String
        Dim VoucherEntry As String
        Dim MultiColumnLedger As String
        Dim MultiColumn As String
        Dim QtyBal As String
        Dim SystemAcc As String
        Dim VoucherGroup As String
        Dim GLCy As String
        Dim Levenl As String
        Dim SubAcct As String
        Dim cn_Account As String
        Dim cn_Balance As String
        Dim cn_xj_yhrjz As String
    End Structure

    'SQL Server 连接字串
    Public Structure ConnSQLInfo
        Dim StrDB As String
        Dim StrServ As String
        Dim StrUser As String
        Dim StrPassword As String
        ''' <summary>
        ''' CheckDataBase reads True as SQL Server login and False as Windows login.
        ''' </summary>
        Dim WinOrSqlSer As Boolean
    End Structure

    Public Structure ConnAccessInfo
        Dim UserName As String
        Dim Password As String
    End Structure

    'Oracle连接字串
    Public Structure ConnOracleInfo
        Dim StrDbType As String
        Dim StrSvr As String
        Dim StrDB As String
        Dim StrPort As String
        Dim StrUser As String
        Dim StrPw As String
    End Structure

End Module
