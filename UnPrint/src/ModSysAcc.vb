Imports System.Text
Imports System.IO
Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Data.OracleClient
Imports System.Data.OleDb
Imports System.Security
Imports System.Security.Cryptography
''' <summary>
''' Keeps shared connection settings and helpers: it builds connection strings from the global
''' ConnSQL, ConnOra and ConnAccess values, runs SELECT queries into a DataSet, turns strings into
''' DES-encrypted hex and back, sizes DataGrid columns, and loads or saves connection settings kept
''' in encrypted XML files. Each read or write of settings follows one order: decrypt the file with
''' Encrypto, read it as an XML DataSet, pick the row for the SelUserName ini entry and
''' ModSetVal.g_SoftNameID, copy values between that row and ConnSQL or ConnOra, then encrypt the
''' file again. A bDecrypted flag lets Finally encrypt the file again after any early exit or error.
''' GetConnectionString and GetSelectRecord read only the globals, so those globals must be filled
''' before they are called. The plain XML ini at IniPath, handled by ReadIni, GetdrIni and WriteIni,
''' is a separate name/value store that names the selected user and records the last server saved
''' per user.
''' </summary>
Module ModSysAcc
    '//应收款连接款套的公共模块,函数,变量
    Public rsUs As New DataSet
    Public dtSoftInfo As DataTable
    Public dtSoftVer As DataTable
    Public dtSoftSql As DataTable
    Public dtDBTemp As DataTable
    Public dtAcctInfo As DataTable
    Public dtUpDBSql As DataTable
    ''' <summary>
    ''' Passed as the key string to Encrypt, Decrypt or Encrypto; each connection file below always
    ''' uses the same key for both decrypting and encrypting.
    ''' </summary>
    Public UsPwdKeys As String = "sAWdfYUb"
    ''' <summary>
    ''' Key used with Encrypto for the file at FInfoPath, both for the OraIni table and for the
    ''' SQLServerIni table.
    ''' </summary>
    Public InfoKeys As String = "RTHVBxza"
    ''' <summary>
    ''' Key used with Encrypto for the file at FConnPath.
    ''' </summary>
    Public ConnKeys As String = "JguirAsZ"
    ''' <summary>
    ''' Key used with Encrypto for the file at FSIniPath, which holds the SQLConfig table.
    ''' </summary>
    Public SIniKeys As String = "AsxcvZHu"
    Public gChangeZT As ChangeZTStruct
    ''' <summary>
    ''' Shared Encrypto instance; each settings reader or writer replaces it with a new Rijndael
    ''' instance bound to its own file, and its Finally block reuses it to encrypt the file again.
    ''' </summary>
    Public Crypt As Encrypto
    '转帐对方账结构体
    Public Structure ChangeZTStruct
        Public ChangeZTdb As String
        Public ChangeZTYear As String
        Public Comp_code As String
        Public Copy_code As String
    End Structure
    '连接字符串
    Public Function GetConnectionString(ByVal dbType As DataBaseType) As String
        ' A dbType value that has no Case, such as NPwdAccess being absent from nothing but any
        ' future value, falls through and returns the empty string set here.
        Try
            GetConnectionString = ""
            Select Case dbType
                Case DataBaseType.SQL
                    ' WinOrSqlSer True selects SQL Server login with user and password. False
                    ' selects Windows integrated security, so the ReadSqlServer defaults
                    ' (WinOrSqlSer False, server "(local)") give a trusted local connection. Only
                    ' the SQL-login form sets a 3-second connect timeout.
                    If ConnSQL.WinOrSqlSer = True Then
                        GetConnectionString = "uid=" & ConnSQL.StrUser & ";pwd=" & ConnSQL.StrPassword & " ;initial catalog=" & _
                        DBSysAcc & ";data source=" & ConnSQL.StrServ & ";Connect Timeout=3;MultipleActiveResultSets=true;"
                    Else
                        GetConnectionString = "Server=" & ConnSQL.StrServ & ";Database=" & DBSysAcc & _
                                      ";Trusted_Connection=True;MultipleActiveResultSets=true;"
                    End If
                Case DataBaseType.Access
                    GetConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & SysAccPath
                ' Uses the workgroup system database together with the ConnAccess user and
                ' password, while PwdAccess uses only a database password on the same file.
                Case DataBaseType.SysAccess
                    GetConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FilePath.dbFilePath & _
                                          ";Jet OLEDB:System Database=" & FilePath.dbSysFilePath & ";User ID=" & ConnAccess.UserName & ";Password=" & ConnAccess.Password & ";"
                Case DataBaseType.NPwdAccess
                    GetConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbDesFilePath & _
                                          ";Jet OLEDB:System Database=" & dbSysTFilePath & ";User ID=" & TUserName & ";Password=" & TPassword & ";"
                Case DataBaseType.PwdAccess
                    GetConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FilePath.dbFilePath & _
                                          ";Jet OLEDB:DataBase Password=" & ConnAccess.Password & ";"
                ' Builds a full TNS descriptor inline, so no tnsnames entry is needed.
                ' ConnOra.StrPort defaults to 1521 when ReadOraConnInfo finds no matching row.
                Case DataBaseType.Oracle
                    GetConnectionString = "Password=" & ConnOra.StrPw & ";Persist Security Info=True;User ID=" & _
                                          ConnOra.StrUser & ";Data Source=(DESCRIPTION=(CID=GTU_APP)(ADDRESS_LIST=(ADDRESS=" & _
                                          "(PROTOCOL=TCP)(HOST=" & ConnOra.StrSvr & ")(PORT=" & ConnOra.StrPort & ")))(CONNECT_DATA=" & _
                                          "(SID=" & ConnOra.StrDB & ")(SERVER=DEDICATED)));"
            End Select
            Return GetConnectionString
        Catch ex As Exception
            ' Any exception is logged and turned into an empty string, so callers get "" rather
            ' than an exception.
            WriteErrorLogs(ex.ToString)
            Return ""
        End Try
    End Function
    '警告信息
    Public Sub Alert(ByVal strMsg As String)
        Try
            Beep()
            ' Adds a trailing line break before the text is shown in a modal box owned by
            ' gMainform.
            strMsg = strMsg & vbCrLf
            MessageBox.Show(gMainform, strMsg, "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub
    ''get select record 获取数据库查询记录
    Public Function GetSelectRecord(ByVal dbType As DataBaseType, ByVal strSql As String) As DataSet
        Dim dsReturn As New DataSet
        ' Only SQL and the three Access kinds are handled. Oracle, NPwdAccess and any other value
        ' return the empty DataSet with no tables.
        Select Case dbType
            Case DataBaseType.SQL
                Dim SqlCon As New SqlClient.SqlConnection(GetConnectionString(DataBaseType.SQL))
                ' There is no Catch here: open or query errors reach the caller, and Finally only
                ' makes sure the connection is closed.
                Try
                    SqlCon.Open()
                    Dim adpSelect As New SqlDataAdapter(strSql, SqlCon)
                    ' Fill names the result tables Table, Table1 and so on, one for each result
                    ' set the SQL returns.
                    adpSelect.Fill(dsReturn)
                Finally
                    If SqlCon.State <> ConnectionState.Closed Then
                        SqlCon.Close()
                    End If
                End Try
            Case DataBaseType.SysAccess, DataBaseType.PwdAccess, DataBaseType.Access
                ' Unlike the SQL branch, the connection string follows the given dbType, so all
                ' three Access kinds share this code.
                Dim OleCon As New OleDbConnection(GetConnectionString(dbType))
                Try
                    OleCon.Open()
                    Dim adpSelect As New OleDbDataAdapter(strSql, OleCon)
                    adpSelect.Fill(dsReturn)
                Finally
                    If OleCon.State <> ConnectionState.Closed Then
                        OleCon.Close()
                    End If
                End Try
        End Select
        Return dsReturn
    End Function
    '加密
    Public Function Encrypt(ByVal pToEncrypt As String, ByVal sKey As String) As String
        '待加密密码
        Dim csEncrypt As CryptoStream
        Dim des As DESCryptoServiceProvider
        Dim inputByteArray() As Byte
        Dim ms As MemoryStream
        Dim sb As StringBuilder
        Dim b As Byte
        Try
            des = New DESCryptoServiceProvider
            '把字符串放入byte数组
            inputByteArray = System.Text.Encoding.Default.GetBytes(pToEncrypt)
            '建立加密对象的密钥和偏移量
            '原文使用ASCIIEncoding.ASCII方法的GetBytes方法
            des.Key = ASCIIEncoding.ASCII.GetBytes(sKey)
            des.IV = ASCIIEncoding.ASCII.GetBytes(sKey)
            ms = New MemoryStream
            '写二进制数组到加密流
            '(把内存流中的内容全部写入)
            csEncrypt = New CryptoStream(ms, des.CreateEncryptor, _
            CryptoStreamMode.Write)
            csEncrypt.Write(inputByteArray, 0, inputByteArray.Length)
            ' FlushFinalBlock writes the padded last block. With the default PKCS7 padding, 5
            ' input bytes give one 8-byte block and 8 input bytes give two.
            csEncrypt.FlushFinalBlock()
            '建立输出字符串
            sb = New StringBuilder
            For Each b In ms.ToArray
                ' Each cipher byte becomes two upper-case hex digits (byte 10 gives "0A"), so one
                ' 8-byte block becomes 16 characters and two blocks become 32.
                sb.AppendFormat("{0:X2}", b)
            Next
            Encrypt = sb.ToString
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            ' On failure the error is logged, shown with code 06007, and an empty string is
            ' returned.
            MsgShow(ex, "06007", "加密失败！", "")
            Encrypt = ""
        End Try
    End Function

    ''' <summary>
    ''' Reverses Encrypt: it reads the hex string in pairs, decrypts with the same key string used
    ''' as both key and IV, and decodes the result with the ANSI code page. Any failure is logged,
    ''' shown with code 06008, and returns "".
    ''' </summary>
    Public Function Decrypt(ByVal pToDecrypt As String, ByVal sKey As String) As String
        '待解密密码
        Dim cryptoStream As CryptoStream
        Dim des As DESCryptoServiceProvider
        Dim bytIn As Integer
        Dim outputByteArray() As Byte
        Dim intCounter As Integer
        Dim ms As MemoryStream
        Try
            des = New DESCryptoServiceProvider
            '把字符串放入byte数组
            If pToDecrypt.Length = 0 Then
                Return ""
            Else
                ' VB's "/" gives a Double, so "0A1B" (length 4) sizes the array to indexes 0..1.
                ' An odd length or a byte count that is not a multiple of 8 makes Substring or
                ' FlushFinalBlock throw, which ends in the Catch.
                ReDim outputByteArray((pToDecrypt.Length / 2) - 1)
            End If
            For intCounter = 0 To (pToDecrypt.Length / 2) - 1
                ' Parses each pair of characters as base 16, so "0A" gives 10 and "FF" gives 255.
                bytIn = Convert.ToInt32(pToDecrypt.Substring(intCounter * 2, 2), 16)
                outputByteArray(intCounter) = CType(bytIn, Byte)
            Next
            '建立加密对象的密钥和偏移量，此值重要，不能修改
            '原文使用ASCIIEncoding.ASCII方法的GetBytes方法 
            des.Key = ASCIIEncoding.ASCII.GetBytes(sKey)
            des.IV = ASCIIEncoding.ASCII.GetBytes(sKey)
            ms = New MemoryStream
            '写二进制数组到加密流
            '(把内存流中的内容全部写入)
            cryptoStream = New CryptoStream(ms, des.CreateDecryptor, _
            CryptoStreamMode.Write)
            cryptoStream.Write(outputByteArray, 0, outputByteArray.Length)
            ' Padding is checked here, so a key other than the one used to encrypt usually throws
            ' at this point.
            cryptoStream.FlushFinalBlock()
            Decrypt = System.Text.Encoding.Default.GetString(ms.ToArray)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06008", "解密失败！", "")
            Decrypt = ""
        End Try
    End Function
    ''' <summary>
    ''' Meant for a MouseDown-style handler. It hit-tests the click point and, only when it lands on
    ''' a cell, makes that cell current and highlights its whole row. Clicks on headers or empty
    ''' space do nothing.
    ''' </summary>
    Public Sub GetOneCol(ByVal MyDataGrid As DataGrid, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim pt As New Point(e.X, e.Y)
            Dim myHit As DataGrid.HitTestInfo = MyDataGrid.HitTest(pt)
            If myHit.Type = DataGrid.HitTestType.Cell Then
                MyDataGrid.CurrentCell = New DataGridCell(myHit.Row, myHit.Column)
                MyDataGrid.Select(myHit.Row)
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06009", "选取网格失败！", "")
        End Try
    End Sub
    '调整列宽
    Private Sub AutoSizeCol(ByRef col As Integer, ByRef TableName As String, ByRef MyDataGrid As DataGrid)
        Try
            Dim maxwidth As Single = 0
            Dim i As Integer
            Dim gfx As System.Drawing.Graphics
            Dim t_width As SizeF
            Dim test_format As System.Drawing.StringFormat
            Dim total_rows As Integer = CType(MyDataGrid.DataSource, System.Data.DataTable).Rows.Count
            gfx = System.Drawing.Graphics.FromHwnd(MyDataGrid.Handle)
            test_format = New StringFormat(StringFormat.GenericTypographic)
            ' Measures every row's cell text for this column with a layout width of 500, so very
            ' long text wraps instead of widening past that limit.
            For i = 0 To total_rows - 1
                t_width = gfx.MeasureString(MyDataGrid.Item(i, col).ToString, MyDataGrid.Font, 500, test_format)
                If t_width.Width > maxwidth Then maxwidth = t_width.Width
            Next i
            gfx.Dispose()
            gfx = Nothing
            ' Adds 35 of padding to the widest text. A widest width of 120.4 gives 155.4, stored
            ' as 155 in the integer Width. An empty table gives 35.
            MyDataGrid.TableStyles(TableName).GridColumnStyles(col).Width = maxwidth + 35
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06010", "自动调整网格列宽失败。", "")
        End Try
    End Sub

    '自动调整所有列宽
    Public Function AutoSizeTable(ByVal TableName As String, ByVal MyDataGrid As DataGrid) As Boolean
        Try
            Dim c As Integer
            Dim tCols As Integer
            tCols = CType(MyDataGrid.DataSource, System.Data.DataTable).Columns.Count
            For c = 0 To tCols - 1
                AutoSizeCol(c, TableName, MyDataGrid)
            Next
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06011", "自动调整网格列宽失败！", "")
            Return False
        End Try
    End Function
    '读取oracle连接信息
    Public Function ReadOraConnInfo() As Boolean
        ' Marks that the file is currently decrypted, so Finally encrypts it again after an early
        ' Exit Try or an exception.
        Dim bDecrypted As Boolean = False
        Try
            Crypt = New Encrypto("Rijndael")
            Crypt.SourceFileName = FInfoPath
            ' The next line reads FInfoPath as XML, so DecryptFile must leave plain XML at that
            ' path until EncryptFile runs.
            Crypt.DecryptFile(InfoKeys)
            bDecrypted = True
            Dim ds As New System.Data.DataSet
            ds.ReadXml(FInfoPath, XmlReadMode.ReadSchema)
            Dim OraDt As DataTable = ds.Tables("OraIni")
            ' These early exits (no OraIni table, no selected user, no software ID) leave ConnOra
            ' unchanged. Finally then encrypts the file, and the function returns the default
            ' False.
            If OraDt Is Nothing Then Exit Try
            Dim sUserName As String = ReadIni("SelUserName")
            If sUserName = "" Then Exit Try
            If ModSetVal.g_SoftNameID = "" Then Exit Try
            ' Single quotes in the user name are doubled for the DataTable filter, so a'b becomes
            ' 'a''b'. g_SoftNameID is inserted as it is.
            Dim dr() As DataRow = OraDt.Select("FUserName='" & Replace(sUserName, "'", "''") & "' And SoftNameID='" & ModSetVal.g_SoftNameID & "'")
            If dr Is Nothing Then Exit Try
            ' No saved row resets ConnOra to blank values with port 1521 and returns False, so
            ' callers can tell there is no stored Oracle setup.
            If dr.Length = 0 Then
                ConnOra.StrDB = ""
                ConnOra.StrDbType = "ORACLE"
                ConnOra.StrPort = 1521
                ConnOra.StrSvr = ""
                ConnOra.StrUser = ""
                ConnOra.StrPw = ""
                Crypt.EncryptFile(InfoKeys)
                bDecrypted = False
                Return False
            End If
            ' If several rows match, the last one wins, because each pass overwrites the same
            ' globals.
            For i = 0 To dr.Length - 1
                ConnOra.StrDB = dr(i).Item("FDBName")
                ConnOra.StrDbType = dr(i).Item("FOraType")
                ConnOra.StrPort = dr(i).Item("FPort")
                ConnOra.StrSvr = dr(i).Item("FServer")
                ConnOra.StrUser = dr(i).Item("FUser")
                ConnOra.StrPw = dr(i).Item("FPw")
            Next
            ' Encrypts the file and clears the flag first, so Finally does not encrypt it a second
            ' time.
            Crypt.EncryptFile(InfoKeys)
            bDecrypted = False
            If ds IsNot Nothing Then
                ds = Nothing
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06017", "获取连接配置文件信息错误。", "")
            Return False
        Finally
            If bDecrypted Then Crypt.EncryptFile(InfoKeys)
        End Try
    End Function
    '写入oracle连接信息到配置文件中
    Public Sub WriteOraConnInfo()
        Dim bDecrypted As Boolean = False
        Try
            Dim newConn As System.Data.DataRow
            Dim ds As New System.Data.DataSet
            Crypt = New Encrypto("Rijndael")
            Crypt.SourceFileName = FInfoPath
            Crypt.DecryptFile(InfoKeys)
            bDecrypted = True
            ds.ReadXml(FInfoPath, XmlReadMode.ReadSchema)
            Dim OraDt As DataTable = ds.Tables("OraIni")
            If OraDt Is Nothing Then Exit Try
            Dim sUserName As String = ReadIni("SelUserName")
            If sUserName = "" Then Exit Try
            If ModSetVal.g_SoftNameID = "" Then Exit Try

            Dim dr() As DataRow = OraDt.Select("FUserName='" & Replace(sUserName, "'", "''") & "' And SoftNameID='" & ModSetVal.g_SoftNameID & "'")
            If dr Is Nothing Then Exit Try
            ' Only the first match is removed. A missing row simply means a new row is added.
            If dr.Length > 0 Then
                newConn = dr(0)
                OraDt.Rows.Remove(newConn)
            End If
            newConn = OraDt.NewRow
            newConn.BeginEdit()
            newConn.Item("FUserName") = sUserName
            newConn.Item("FUserName") = sUserName
            newConn.Item("SoftNameID") = ModSetVal.g_SoftNameID
            newConn.Item("FDBName") = ConnOra.StrDB
            newConn.Item("FOraType") = ConnOra.StrDbType
            ' Column types come from the schema stored in the file, so these values must convert
            ' to those types or the assignment throws.
            newConn.Item("FPort") = ConnOra.StrPort
            newConn.Item("FServer") = ConnOra.StrSvr
            newConn.Item("FUser") = ConnOra.StrUser
            newConn.Item("FPw") = ConnOra.StrPw
            newConn.EndEdit()
            OraDt.Rows.Add(newConn)
            ds.AcceptChanges()
            ' Writing over the decrypted plain file keeps the encrypted-at-rest order: write plain
            ' XML, then encrypt at once.
            ds.WriteXml(FInfoPath, XmlWriteMode.WriteSchema)
            Crypt.EncryptFile(InfoKeys)
            bDecrypted = False
            ' Runs after the file is encrypted again, and records the database name in the ini
            ' under "OraDBName" plus the user name.
            WriteIni("OraDBName" & sUserName, ConnOra.StrDB)
            If ds IsNot Nothing Then
                ds = Nothing
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06018", "写入连接配置文件信息错误。", "")
        Finally
            If bDecrypted Then Crypt.EncryptFile(InfoKeys)
        End Try
    End Sub
    '用sqlDMO连接sql server
    Public Function SQLDMOSQLOrWindowsLogin(ByVal LoginMode As SQLSerOrWindowsLogin) As Boolean
        Try
            Dim SQLServer As New SQLDMO.SQLServer
            Select Case LoginMode
                Case SQLSerOrWindowsLogin.SQLLogin
                    SQLServer.Connect(ConnSQL.StrServ, ConnSQL.StrUser, ConnSQL.StrPassword)
                Case SQLSerOrWindowsLogin.WindowsLogin
                    ' LoginSecure makes SQLDMO use the current Windows account, so only the server
                    ' name is passed.
                    SQLServer.LoginSecure = True
                    SQLServer.Connect(ConnSQL.StrServ)
            End Select
            If Not SQLServer Is Nothing Then
                SQLServer.Close()
                SQLServer = Nothing
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06019", "连接SQL Server失败。", "")
            Return False
        End Try
    End Function
    '读取Sqlserver连接信息
    Public Function ReadSqlServerConnXML() As Boolean
        Dim bDecrypted As Boolean = False
        Try
            If Not System.IO.File.Exists(FInfoPath) Then Exit Try
            Crypt = New Encrypto("Rijndael")
            Crypt.SourceFileName = FInfoPath
            Crypt.DecryptFile(InfoKeys)
            bDecrypted = True
            Dim ds As New System.Data.DataSet
            ds.ReadXml(FInfoPath, XmlReadMode.ReadSchema)
            Dim OraDt As DataTable = ds.Tables("SQLServerIni")
            If OraDt Is Nothing Then Exit Try
            Dim sUserName As String = ReadIni("SelUserName")
            If sUserName = "" Then Exit Try
            If ModSetVal.g_SoftNameID = "" Then Exit Try
            Dim dr() As DataRow = OraDt.Select("UserName='" & Replace(sUserName, "'", "''") & "' And SoftNameID='" & ModSetVal.g_SoftNameID & "'")
            If dr Is Nothing Then Exit Try
            ' Defaults to "(local)" with WinOrSqlSer False, which GetConnectionString turns into a
            ' trusted Windows connection.
            If dr.Length = 0 Then
                ConnSQL.StrServ = "(local)"
                ConnSQL.StrUser = ""
                ConnSQL.StrPassword = ""
                ConnSQL.WinOrSqlSer = False
                Crypt.EncryptFile(InfoKeys)
                bDecrypted = False
                Return False
            End If
            For i = 0 To dr.Length - 1
                ConnSQL.StrServ = dr(i).Item("Server")
                ConnSQL.StrUser = dr(i).Item("User")
                ConnSQL.StrPassword = dr(i).Item("Password")
                ' Reads the column named "Tusted" as spelled in the file, converted to Boolean.
                ' The writers use the same spelling.
                ConnSQL.WinOrSqlSer = dr(i).Item("Tusted")
            Next
            Crypt.EncryptFile(InfoKeys)
            bDecrypted = False
            If ds IsNot Nothing Then
                ds = Nothing
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06013", "获取连接配置文件信息错误。", "")
            Return False
        Finally
            If bDecrypted Then Crypt.EncryptFile(InfoKeys)
        End Try
    End Function

    ''' <summary>
    ''' Works like ReadSqlServerConnXML but on the SQLConfig table in the FSIniPath file with
    ''' SIniKeys. It also loads the database name into ConnSQL.StrDB and always sets SQL-login mode.
    ''' </summary>
    Public Function ReadSIniInfo() As Boolean
        Dim bDecrypted As Boolean = False
        Try
            If Not System.IO.File.Exists(FSIniPath) Then Exit Try
            Crypt = New Encrypto("Rijndael")
            Crypt.SourceFileName = FSIniPath
            Crypt.DecryptFile(SIniKeys)
            bDecrypted = True
            Dim ds As New System.Data.DataSet
            ds.ReadXml(FSIniPath, XmlReadMode.ReadSchema)
            Dim OraDt As DataTable = ds.Tables("SQLConfig")
            If OraDt Is Nothing Then Exit Try
            Dim sUserName As String = ReadIni("SelUserName")
            If sUserName = "" Then Exit Try
            If ModSetVal.g_SoftNameID = "" Then Exit Try
            Dim dr() As DataRow = OraDt.Select("UserName='" & Replace(sUserName, "'", "''") & "' And SoftNameID='" & ModSetVal.g_SoftNameID & "'")
            If dr Is Nothing Then Exit Try
            If dr.Length = 0 Then
                ConnSQL.StrServ = "(local)"
                ConnSQL.StrDB = ""
                ConnSQL.StrUser = ""
                ConnSQL.StrPassword = ""
                ' Unlike the other readers, the default here keeps SQL Server login (WinOrSqlSer
                ' True) with an empty user and password.
                ConnSQL.WinOrSqlSer = True
                Crypt.EncryptFile(SIniKeys)
                bDecrypted = False
                Return False
            End If
            For i = 0 To dr.Length - 1
                ConnSQL.StrServ = dr(i).Item("Server")
                ConnSQL.StrDB = dr(i).Item("dbname")
                ConnSQL.StrUser = dr(i).Item("User")
                ConnSQL.StrPassword = dr(i).Item("Password")
                ' The file stores no login mode, so a loaded row always means SQL Server login.
                ConnSQL.WinOrSqlSer = True
            Next
            Crypt.EncryptFile(SIniKeys)
            bDecrypted = False
            If ds IsNot Nothing Then
                ds = Nothing
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06013", "获取连接配置文件信息错误。", "")
            Return False
        Finally
            If bDecrypted Then Crypt.EncryptFile(SIniKeys)
        End Try
    End Function
    '读取sqlserver连接信息
    Public Function ReadSqlServerConnInfo() As Boolean
        Dim bDecrypted As Boolean = False
        Try
            If Not System.IO.File.Exists(FConnPath) Then Exit Try
            Crypt = New Encrypto("Rijndael")
            Crypt.SourceFileName = FConnPath
            Crypt.DecryptFile(ConnKeys)
            bDecrypted = True
            Dim ds As New System.Data.DataSet
            ds.ReadXml(FConnPath, XmlReadMode.ReadSchema)
            Dim OraDt As DataTable = ds.Tables("SQLServerIni")
            If OraDt Is Nothing Then Exit Try
            Dim sUserName As String = ReadIni("SelUserName")
            If sUserName = "" Then Exit Try
            If ModSetVal.g_SoftNameID = "" Then Exit Try
            Dim dr() As DataRow = OraDt.Select("UserName='" & Replace(sUserName, "'", "''") & "' And SoftNameID='" & ModSetVal.g_SoftNameID & "'")
            If dr Is Nothing Then Exit Try
            If dr.Length = 0 Then
                ConnSQL.StrServ = "(local)"
                ConnSQL.StrUser = ""
                ConnSQL.StrPassword = ""
                ConnSQL.WinOrSqlSer = False
                Crypt.EncryptFile(ConnKeys)
                bDecrypted = False
                Return False
            End If
            For i = 0 To dr.Length - 1
                ConnSQL.StrServ = dr(i).Item("Server")
                ConnSQL.StrUser = dr(i).Item("User")
                ConnSQL.StrPassword = dr(i).Item("Password")
                ConnSQL.WinOrSqlSer = dr(i).Item("Tusted")
            Next
            Crypt.EncryptFile(ConnKeys)
            bDecrypted = False
            If ds IsNot Nothing Then
                ds = Nothing
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06013", "获取连接配置文件信息错误。", "")
            Return False
        Finally
            If bDecrypted Then Crypt.EncryptFile(ConnKeys)
        End Try
    End Function
    '写入sqlserver连接信息到配置文件中
    Public Sub WriteSqlServerConnXML()
        Dim bDecrypted As Boolean = False
        Try
            If Not System.IO.File.Exists(FInfoPath) Then Exit Try
            Dim newConn As System.Data.DataRow
            Dim ds As New System.Data.DataSet
            Crypt = New Encrypto("Rijndael")
            Crypt.SourceFileName = FInfoPath
            Crypt.DecryptFile(InfoKeys)
            bDecrypted = True
            ds.ReadXml(FInfoPath, XmlReadMode.ReadSchema)
            Dim OraDt As DataTable = ds.Tables("SQLServerIni")
            If OraDt Is Nothing Then Exit Try
            Dim sUserName As String = ReadIni("SelUserName")
            If sUserName = "" Then Exit Try
            If ModSetVal.g_SoftNameID = "" Then Exit Try

            ' Same quoting as the readers, so the row found here is the one ReadSqlServerConnXML
            ' will load.
            Dim dr() As DataRow = OraDt.Select("UserName='" & Replace(sUserName, "'", "''") & "' And SoftNameID='" & ModSetVal.g_SoftNameID & "'")
            If dr Is Nothing Then Exit Try
            If dr.Length > 0 Then
                newConn = dr(0)
                OraDt.Rows.Remove(newConn)
            End If
            newConn = OraDt.NewRow
            newConn.BeginEdit()
            newConn.Item("UserName") = sUserName
            newConn.Item("SoftNameID") = ModSetVal.g_SoftNameID
            newConn.Item("Server") = ConnSQL.StrServ
            newConn.Item("User") = ConnSQL.StrUser
            newConn.Item("Password") = ConnSQL.StrPassword
            newConn.Item("Tusted") = ConnSQL.WinOrSqlSer
            newConn.EndEdit()
            OraDt.Rows.Add(newConn)
            ds.AcceptChanges()
            ds.WriteXml(FInfoPath, XmlWriteMode.WriteSchema)
            Crypt.EncryptFile(InfoKeys)
            bDecrypted = False
            ' The ini key joins the prefix, user and software ID. User "admin" with software ID
            ' "01" gives "SQLSrvNameadmin01".
            WriteIni("SQLSrvName" & sUserName & ModSetVal.g_SoftNameID, ConnSQL.StrServ)
            If ds IsNot Nothing Then
                ds = Nothing
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06014", "写入连接配置文件信息错误。", "")
        Finally
            If bDecrypted Then Crypt.EncryptFile(InfoKeys)
        End Try
    End Sub

    ''' <summary>
    ''' Upserts the ConnSQL server, database, user and password into SQLConfig in the FSIniPath file
    ''' with SIniKeys. The login mode is not stored, because ReadSIniInfo always assumes SQL login.
    ''' </summary>
    Public Sub WriteSIniInfo()
        Dim bDecrypted As Boolean = False
        Try
            If Not System.IO.File.Exists(FSIniPath) Then Exit Try
            Dim newConn As System.Data.DataRow
            Dim ds As New System.Data.DataSet
            Crypt = New Encrypto("Rijndael")
            Crypt.SourceFileName = FSIniPath
            Crypt.DecryptFile(SIniKeys)
            bDecrypted = True
            ds.ReadXml(FSIniPath, XmlReadMode.ReadSchema)
            Dim OraDt As DataTable = ds.Tables("SQLConfig")
            If OraDt Is Nothing Then Exit Try
            Dim sUserName As String = ReadIni("SelUserName")
            If sUserName = "" Then Exit Try
            If ModSetVal.g_SoftNameID = "" Then Exit Try

            Dim dr() As DataRow = OraDt.Select("UserName='" & Replace(sUserName, "'", "''") & "' And SoftNameID='" & ModSetVal.g_SoftNameID & "'")
            If dr Is Nothing Then Exit Try
            If dr.Length > 0 Then
                newConn = dr(0)
                OraDt.Rows.Remove(newConn)
            End If
            newConn = OraDt.NewRow
            newConn.BeginEdit()
            newConn.Item("UserName") = sUserName
            newConn.Item("SoftNameID") = ModSetVal.g_SoftNameID
            newConn.Item("Server") = ConnSQL.StrServ
            newConn.Item("dbname") = ConnSQL.StrDB
            newConn.Item("User") = ConnSQL.StrUser
            newConn.Item("Password") = ConnSQL.StrPassword
            newConn.EndEdit()
            OraDt.Rows.Add(newConn)
            ds.AcceptChanges()
            ds.WriteXml(FSIniPath, XmlWriteMode.WriteSchema)
            Crypt.EncryptFile(SIniKeys)
            bDecrypted = False
            ' Uses the "SQLSrvNameInfo2" prefix, so this server name does not overwrite the ones
            ' recorded by WriteSqlServerConnXML or WriteSqlServerConnInfo.
            WriteIni("SQLSrvNameInfo2" & sUserName & ModSetVal.g_SoftNameID, ConnSQL.StrServ)
            If ds IsNot Nothing Then
                ds = Nothing
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06014", "写入连接配置文件信息错误。", "")
        Finally
            If bDecrypted Then Crypt.EncryptFile(SIniKeys)
        End Try
    End Sub
    '写入sqlserver连接信息到配置文件中
    Public Sub WriteSqlServerConnInfo()
        Dim bDecrypted As Boolean = False
        Try
            If Not System.IO.File.Exists(FConnPath) Then Exit Try
            Dim newConn As System.Data.DataRow
            Dim ds As New System.Data.DataSet
            Crypt = New Encrypto("Rijndael")
            Crypt.SourceFileName = FConnPath
            Crypt.DecryptFile(ConnKeys)
            bDecrypted = True
            ds.ReadXml(FConnPath, XmlReadMode.ReadSchema)
            Dim OraDt As DataTable = ds.Tables("SQLServerIni")
            If OraDt Is Nothing Then Exit Try
            Dim sUserName As String = ReadIni("SelUserName")
            If sUserName = "" Then Exit Try
            If ModSetVal.g_SoftNameID = "" Then Exit Try

            Dim dr() As DataRow = OraDt.Select("UserName='" & Replace(sUserName, "'", "''") & "' And SoftNameID='" & ModSetVal.g_SoftNameID & "'")
            If dr Is Nothing Then Exit Try
            If dr.Length > 0 Then
                newConn = dr(0)
                OraDt.Rows.Remove(newConn)
            End If
            newConn = OraDt.NewRow
            newConn.BeginEdit()
            newConn.Item("UserName") = sUserName
            newConn.Item("SoftNameID") = ModSetVal.g_SoftNameID
            newConn.Item("Server") = ConnSQL.StrServ
            newConn.Item("User") = ConnSQL.StrUser
            newConn.Item("Password") = ConnSQL.StrPassword
            newConn.Item("Tusted") = ConnSQL.WinOrSqlSer
            newConn.EndEdit()
            OraDt.Rows.Add(newConn)
            ds.AcceptChanges()
            ds.WriteXml(FConnPath, XmlWriteMode.WriteSchema)
            Crypt.EncryptFile(ConnKeys)
            bDecrypted = False
            ' Uses the "SQLSrvNameInfo" prefix. For user "admin" and ID "01" the key is
            ' "SQLSrvNameInfoadmin01".
            WriteIni("SQLSrvNameInfo" & sUserName & ModSetVal.g_SoftNameID, ConnSQL.StrServ)
            If ds IsNot Nothing Then
                ds = Nothing
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06014", "写入连接配置文件信息错误。", "")
        Finally
            If bDecrypted Then Crypt.EncryptFile(ConnKeys)
        End Try
    End Sub
    '读取配置文件指定信息
    Public Function ReadIni(ByVal KeyName As String, Optional ByVal DefaultValue As String = "") As String
        Try
            Dim ds As New System.Data.DataSet
            ds.ReadXml(IniPath, XmlReadMode.ReadSchema)
            If Not ds Is Nothing Then
                Dim dt As System.Data.DataTable = ds.Tables("Ini")
                Dim dr() As System.Data.DataRow
                ' Single quotes are doubled so a key such as a'b matches as a filter literal.
                dr = dt.Select("FKeyName='" & Replace(KeyName, "'", "''") & "'")
                If dr.Length > 0 Then
                    DefaultValue = dr(0).Item("FKeyValue")
                End If
                ds.Dispose()
            End If
            Return DefaultValue
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06015", "获取配置文件信息错误。", "")
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Returns every Ini row whose FKeyName matches, or Nothing on an empty IniPath or any error.
    ''' No message is shown, so callers must tell Nothing apart from an empty array.
    ''' </summary>
    Public Function GetdrIni(ByVal _KeyName As String) As DataRow()
        Try
            If IniPath = "" Then Return Nothing
            Dim ds As New System.Data.DataSet
            ds.ReadXml(IniPath, XmlReadMode.ReadSchema)
            If ds Is Nothing Then Return Nothing
            Dim dt As System.Data.DataTable = ds.Tables("Ini")
            Dim dr() As System.Data.DataRow = dt.Select("FKeyName='" & Replace(_KeyName, "'", "''") & "'")
            Return dr
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    '写入配置文件指定信息
    Public Function WriteIni(ByVal KeyName As String, ByVal KeyValue As String, Optional ByVal _filter As String = "") As Boolean
        Try
            If IniPath = "" Then Return False
            Dim Ds As New System.Data.DataSet
            Ds.ReadXml(IniPath, XmlReadMode.ReadSchema)
            If Not Ds Is Nothing Then
                Dim dt As System.Data.DataTable = Ds.Tables("Ini")
                Dim newrow As System.Data.DataRow
                Dim dr() As System.Data.DataRow
                Dim str_filter As String = "FKeyName='" & Replace(KeyName, "'", "''") & "'"
                ' A non-empty _filter makes the match need both name and value. A row with the
                ' same name but another value is then kept, and a second row with that name is
                ' added; ReadIni later returns only the first such row.
                If _filter <> "" Then
                    str_filter = "FKeyName='" & Replace(KeyName, "'", "''") & "' And FKeyValue='" & Replace(KeyValue, "'", "''") & "'"
                End If
                dr = dt.Select(str_filter)
                If dr.Length > 0 Then
                    newrow = dr(0)
                    dt.Rows.Remove(newrow)
                End If
                newrow = dt.NewRow
                newrow.BeginEdit()
                newrow.Item("FKeyName") = KeyName
                newrow.Item("FKeyValue") = KeyValue
                newrow.EndEdit()
                dt.Rows.Add(newrow)
                Ds.AcceptChanges()
                ' The whole DataSet, schema included, is written back, so every other key in the
                ' file is kept as it was read.
                Ds.WriteXml(IniPath, XmlWriteMode.WriteSchema)
                Ds.Dispose()
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06016", "写入配置文件信息错误。", "")
            Return False
        End Try
    End Function
End Module
