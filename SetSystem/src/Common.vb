Imports System.Data.SqlClient
Imports System.Text
Imports System.Security.Cryptography
Imports System.IO
Imports System.Windows.Forms
Imports System.Data
Imports System.Drawing.Imaging
''' <summary>
''' Module-level shared state and helpers: the connection profile, config file paths, error
''' reporting, plain XML settings in Ini.config, encrypted connection files, DES string encryption
''' and a SQL Server connection test.
''' </summary>
Module Common
    Public msgTitle As String = "信息提示"
    ''' <summary>
    ''' Holds one SQL Server connection profile. The Read functions fill it from the decrypted
    ''' config files, and the Write functions and SQLDMOSQLOrWindowsLogin read it back.
    ''' </summary>
    Public Structure ConnSQLInfo
        Public StrDB As String
        Public StrServ As String
        Public StrUser As String
        Public StrPassword As String
        Public WinOrSqlSer As Boolean
    End Structure
    ''' <summary>
    ''' There is a single shared instance, so the last Read call wins. WriteSqlServerConnXML and
    ''' WriteSIniInfo save whatever values it holds when they run, so callers must fill it first.
    ''' </summary>
    Public ConnSQL As ConnSQLInfo
    ''' <summary>
    ''' Each connection-file Read or Write call replaces this with a new Rijndael Encrypto pointed
    ''' at that call's file, so it only carries state for the call in progress.
    ''' </summary>
    Public Crypt As Encrypto
    ''' <summary>
    ''' These are the keys handed to Crypt for FInfoPath and FSIniPath. Each file is always
    ''' decrypted and re-encrypted with its own key, so the two must not be swapped.
    ''' </summary>
    Public InfoKeys As String = "RTHVBxza"
    Public SIniKeys As String = "AsxcvZHu"
    ''' <summary>
    ''' These paths are computed once, when the module initialises, from AppPath. The UNInfo and
    ''' UNSIni files go through Crypt before being read, while Ini.config is read directly as XML.
    ''' </summary>
    Public FInfoPath As String = AppPath() & "UNInfo.config"
    Public FConnPath As String = AppPath() & "UNConn.config"
    Public FSIniPath As String = AppPath() & "UNSIni.config"
    Public IniPath As String = AppPath() & "Ini.config"
    ''' <summary>
    ''' g_VerID is part of every row filter on the connection tables. Together with the other three
    ''' globals it forms the SetServerConnect value, so it must be set before any connection Read or
    ''' Write call.
    ''' </summary>
    Public g_SoftNameID As String = ""
    Public g_VerID As String = ""
    Public g_SoftName As String = ""
    Public g_SchemeName As String = ""

    Public Enum SQLSerOrWindowsLogin As Short
        SQLLogin = 0    '账号密码验证登录
        WindowsLogin = 1   'Windows验证登录
    End Enum

    '显示消息
    Public Sub MsgShow(ByRef ex As Exception, ByVal NO As String, Optional ByVal info As String = "", Optional ByVal title As String = "")
        Try
            If title = "" Then
                title = msgTitle
            End If
            ' The dialog is shown modally, so the caller waits until the user closes it. The form
            ' is then disposed and a full garbage collection with finalizers is forced.
            Dim myForm As frmMsg = New frmMsg(ex, NO, info, title)
            myForm.ShowDialog()
            myForm.Dispose()
            myForm = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        Catch ex1 As Exception
            ' This fallback runs if the custom dialog itself fails, so an error is still reported
            ' through the standard message box.
            MessageBox.Show(ex1.ToString, msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Public Function AppPath() As String
        Try
            Dim aPath As String = AppDomain.CurrentDomain.BaseDirectory
            ' Forward slashes are normalised so the path can be joined with backslash-style file
            ' names, e.g. "C:/App" becomes "C:\App".
            aPath = Replace(aPath, "/", "\")
            ' A trailing backslash is guaranteed so callers can append a file name directly, e.g.
            ' "C:\App" becomes "C:\App\" and "C:\App\" stays unchanged.
            aPath = IIf(Microsoft.VisualBasic.Right(aPath, 1) = "\", aPath, aPath & "\")
            Return aPath
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "01001", "文件路径错误！")
            Return ""
        End Try
    End Function


    '写入日志
    Public Sub WriteErrorLogs(ByVal _ex As String)
        Try
            Dim FileInfo As String
            ' Each log entry is a timestamp line, the message, then a blank line separating it
            ' from the next entry.
            Dim Str As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & System.Environment.NewLine
            Str = Str & _ex & System.Environment.NewLine
            Str = Str & System.Environment.NewLine

            FileInfo = AppPath() & "Log.txt"
            ' The file is appended to when present; otherwise it is created empty first and then
            ' written.
            If File.Exists(FileInfo) Then
                File.AppendAllText(FileInfo, Str)
            Else
                Dim myFile As FileStream = File.Create(FileInfo)
                myFile.Close()
                File.WriteAllText(FileInfo, Str)
            End If
        Catch ex As Exception
            ' Logging failures only go to the debugger output, so this method never throws and
            ' never opens a dialog for its caller.
            System.Diagnostics.Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' 读INI
    ''' </summary>
    ''' <param name="KeyName">KeyName</param>
    ''' <param name="DefaultValue">DefaultValue</param>
    ''' <returns>string</returns>
    Public Function ReadIni(ByVal KeyName As String, Optional ByVal DefaultValue As String = "") As String
        Try
            Dim ds As New DataSet
            ' ReadSchema expects the schema to be embedded in Ini.config, which is how WriteIni
            ' and DeleteIni save it.
            ds.ReadXml(IniPath, XmlReadMode.ReadSchema)
            If ds Is Nothing = False Then
                Dim dt As DataTable = ds.Tables("Ini")
                ' Single quotes are doubled for the DataTable.Select expression, e.g. O'Neil
                ' becomes FKeyName='O''Neil'.
                Dim drs() As DataRow = dt.Select("FKeyName='" & Replace(KeyName, "'", "''") & "'")
                If drs.Length > 0 Then
                    ' Only the first matching row is used; with no match the caller's DefaultValue
                    ' is returned unchanged.
                    DefaultValue = drs(0)("FKeyValue")
                End If
                ds.Dispose()
            End If
            Return DefaultValue
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06015", "获取配置文件信息错误。")
            ' On any error this returns an empty string, not DefaultValue, after logging and
            ' showing a message.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' ReadSqlServerConnXML
    ''' </summary>
    ''' <returns>bool</returns>
    Public Function ReadSqlServerConnXML() As Boolean
        ' Tracks whether FInfoPath is currently in its decrypted state, so the Finally block
        ' re-encrypts it exactly once whichever path leaves the function.
        Dim bDecrypted As Boolean = False
        Try
            ' A missing file returns False and leaves ConnSQL untouched.
            If Not File.Exists(FInfoPath) Then
                Exit Function
            End If
            Crypt = New Encrypto("Rijndael")
            Crypt.SourceFileName = FInfoPath
            ' The file is decrypted in place, because ReadXml below reads the same path.
            Crypt.DecryptFile(InfoKeys)
            bDecrypted = True
            Dim ds As New DataSet
            ds.ReadXml(FInfoPath, XmlReadMode.ReadSchema)
            Dim dt As DataTable = ds.Tables("SQLServerIni")
            If dt Is Nothing Then
                Exit Function
            End If
            ' The row is chosen by the SelUserName setting from Ini.config, defaulting to "Admin",
            ' combined with g_VerID.
            Dim UserName As String = ReadIni("SelUserName", "")
            If UserName = "" Then
                UserName = "Admin"
            End If
            Dim drs() As DataRow = dt.Select("UserName='" & UserName.Replace("'", "''") & "' And SoftNameID='" & g_VerID & "'")
            If drs Is Nothing Then
                Exit Function
            End If
            ' With no matching row, ConnSQL gets local-server defaults and the function returns
            ' False. The file is re-encrypted here and the flag cleared so Finally does not
            ' encrypt it a second time.
            If drs.Length = 0 Then
                ConnSQL.StrServ = "(local)"
                ConnSQL.StrUser = ""
                ConnSQL.StrPassword = ""
                ConnSQL.WinOrSqlSer = False
                Crypt.EncryptFile(InfoKeys)
                bDecrypted = False
                Return False
            End If
            ' Every matching row is visited in turn, so when several match, the values of the last
            ' one remain in ConnSQL.
            For i As Integer = 0 To drs.Length - 1
                ConnSQL.StrServ = drs(i).Item("Server")
                ConnSQL.StrUser = drs(i).Item("User")
                ConnSQL.StrPassword = drs(i).Item("Password")
                ' The column name "Tusted" must match what WriteSqlServerConnXML writes.
                ConnSQL.WinOrSqlSer = drs(i)("Tusted")
            Next
            Crypt.EncryptFile(InfoKeys)
            bDecrypted = False
            If ds Is Nothing = False Then
                ds = Nothing
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06013", "获取连接配置文件信息错误。")
            Return False
        Finally
            ' This also covers the early exits, such as a missing SQLServerIni table, that happen
            ' after decryption, so the file is not left decrypted.
            If bDecrypted Then Crypt.EncryptFile(InfoKeys)
        End Try
    End Function
    Public Function Encrypt(ByVal pToEncrypt As String, ByVal sKey As String) As String
        Try
            ' Key and IV are the same bytes. DES needs exactly 8 bytes, so sKey must be 8 ASCII
            ' characters; otherwise setting Key throws and an empty string is returned.
            Dim csp As New DESCryptoServiceProvider
            ' Encoding.Default is the system ANSI code page; Decrypt uses the same encoding so
            ' text round-trips on the same machine.
            Dim inputByteArray() As Byte = Encoding.Default.GetBytes(pToEncrypt)
            csp.Key = Encoding.ASCII.GetBytes(sKey)
            csp.IV = Encoding.ASCII.GetBytes(sKey)
            Dim ms As New MemoryStream
            Dim cs As New CryptoStream(ms, csp.CreateEncryptor(), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' This flushes the padded final block, so the output length is a multiple of 8, e.g. 3
            ' input bytes give 8 cipher bytes and 8 input bytes give 16.
            cs.FlushFinalBlock()
            Dim ret As New StringBuilder
            For Each b As Byte In ms.ToArray()
                ' Each byte becomes two uppercase hex digits, so 8 cipher bytes give a
                ' 16-character string that Decrypt parses back.
                ret.AppendFormat("{0:X2}", b)
            Next
            Return ret.ToString
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06007", "加密失败！")
            Return ""
        End Try
    End Function
    Public Function Decrypt(ByVal pToDecrypt As String, ByVal sKey As String) As String
        Try
            Dim csp As New DESCryptoServiceProvider
            ' Empty input returns an empty string without raising an error dialog.
            If pToDecrypt.Length = 0 Then
                Return ""
            End If
            Dim dl As Int32
            Dim dind As Int32
            ' Gives the last array index, e.g. 16 hex characters give dl = 7, an 8-byte array
            ' filled from indices 0 to 7.
            dl = (pToDecrypt.Length / 2) - 1

            Dim inputByteArray(dl) As Byte
            For dind = 0 To dl
                ' Each pair of hex digits is parsed in base 16, e.g. "3F" becomes 63.
                Dim lon As Integer = Convert.ToInt32(pToDecrypt.Substring(dind * 2, 2), 16)
                inputByteArray(dind) = lon
            Next
            csp.Key = Encoding.ASCII.GetBytes(sKey)
            csp.IV = Encoding.ASCII.GetBytes(sKey)
            Dim ms As New MemoryStream
            Dim cs As New CryptoStream(ms, csp.CreateDecryptor(), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Return Encoding.Default.GetString(ms.ToArray)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06008", "解密失败！")
            Return ""
        End Try
    End Function

    Public Function SQLDMOSQLOrWindowsLogin(ByVal LoginMode As SQLSerOrWindowsLogin) As Boolean
        Try
            ' The SQLDMO COM object is used only to check that a connection with the current
            ' ConnSQL values can be opened; it is closed straight afterwards.
            Dim oSqlServer As SQLDMO.SQLServer = New SQLDMO.SQLServerClass

            Select Case LoginMode
                Case SQLSerOrWindowsLogin.SQLLogin
                    ' SQL login uses the stored user name and password from ConnSQL.
                    oSqlServer.Connect(ConnSQL.StrServ, ConnSQL.StrUser, ConnSQL.StrPassword)
                    '获取账号密码
                Case SQLSerOrWindowsLogin.WindowsLogin
                    ' Secure login uses the current Windows identity, so only the server name is
                    ' passed.
                    oSqlServer.LoginSecure = True '自动获取windows账号密码
                    oSqlServer.Connect(ConnSQL.StrServ)
            End Select


            ' Reaching here means Connect succeeded. Any connect failure jumps to Catch, which
            ' shows a message and returns False.
            If Not oSqlServer Is Nothing Then
                oSqlServer.Close()
                oSqlServer = Nothing
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06019", "连接SQL Server失败。")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Write SqlServerConn XML
    ''' </summary>
    Public Sub WriteSqlServerConnXML()
        Dim bDecrypted As Boolean = False
        Try
            ' Only an existing file is updated; this routine never creates FInfoPath.
            If Not File.Exists(FInfoPath) Then
                Exit Sub
            End If
            Dim ds As New DataSet
            Crypt = New Encrypto("Rijndael")
            Crypt.SourceFileName = FInfoPath
            Crypt.DecryptFile(InfoKeys)
            bDecrypted = True
            ds.ReadXml(FInfoPath, XmlReadMode.ReadSchema)
            Dim dt As DataTable = ds.Tables("SQLServerIni")
            ' The SQLServerIni table must already exist in the file; if it doesn't, the routine
            ' exits and Finally re-encrypts the file.
            If dt Is Nothing Then
                Exit Sub
            End If
            Dim UserName As String = ReadIni("SelUserName", "")
            If UserName = "" Then
                UserName = "Admin"
            End If
            Dim drs() As DataRow = dt.Select("UserName='" & UserName.Replace("'", "''") & "' And SoftNameID='" & g_VerID & "'")
            If drs Is Nothing Then
                Exit Sub
            End If
            Dim drtmp As DataRow
            ' Only the first matching row is removed before the new one is added, so any further
            ' duplicates for the same user and version stay in the file.
            If drs.Length > 0 Then
                drtmp = drs(0)
                dt.Rows.Remove(drtmp)
            End If
            drtmp = dt.NewRow()
            drtmp.BeginEdit()
            drtmp("UserName") = UserName
            drtmp("SoftNameID") = g_VerID
            drtmp("Server") = ConnSQL.StrServ
            drtmp("User") = ConnSQL.StrUser
            drtmp("Password") = ConnSQL.StrPassword
            drtmp("Tusted") = ConnSQL.WinOrSqlSer
            drtmp.EndEdit()
            dt.Rows.Add(drtmp)
            ' The schema is written inline so the next ReadXml with ReadSchema restores the
            ' columns.
            ds.AcceptChanges()
            ds.WriteXml(FInfoPath, XmlWriteMode.WriteSchema)
            ' The file is re-encrypted before the Ini.config updates, so a failure in WriteIni
            ' leaves it encrypted.
            Crypt.EncryptFile(InfoKeys)
            bDecrypted = False
            ' The key joins the prefix, user and version, e.g. user "Admin" with g_VerID "V1"
            ' gives "SQLSrvNameAdminV1".
            WriteIni("SQLSrvName" & UserName & g_VerID, ConnSQL.StrServ)

            ' With _fbool True, WriteIni matches on both key and value, so a different value adds
            ' another SetServerConnect row instead of replacing the existing one.
            WriteIni("SetServerConnect", g_VerID & "|" & g_SoftNameID & "|" & g_SoftName & "|" & g_SchemeName, True)

            If Not ds Is Nothing Then
                ds = Nothing
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06014", "写入连接配置文件信息错误。")
        Finally
            If bDecrypted Then Crypt.EncryptFile(InfoKeys)
        End Try
    End Sub
    ''' <summary>
    ''' 删除INI的信息
    ''' </summary>
    ''' <param name="KeyName">KeyName</param>
    ''' <param name="KeyValue">KeyValue</param>
    ''' <returns>Boolean</returns>
    Public Function DeleteIni(ByVal KeyName As String, ByVal KeyValue As String, Optional ByVal _fbool As Boolean = False) As Boolean
        Try
            If IniPath = "" Then
                Return False
            End If
            Dim ds As New DataSet
            ds.ReadXml(IniPath, XmlReadMode.ReadSchema)
            If ds Is Nothing = False Then
                Dim dt As DataTable = ds.Tables("Ini")
                Dim CodTmp As String = "FKeyName='" & Replace(KeyName, "'", "''") & "'"
                ' With _fbool the filter also requires FKeyValue to match, so only that exact
                ' key/value pair is targeted.
                If _fbool Then
                    CodTmp = "FKeyName='" & Replace(KeyName, "'", "''") & "' And FKeyValue='" & Replace(KeyValue, "'", "''") & "'"
                End If
                Dim drs() As DataRow = dt.Select(CodTmp)
                Dim drTmp As DataRow
                ' Only the first matching row is removed.
                If drs.Length > 0 Then
                    drTmp = drs(0)
                    dt.Rows.Remove(drTmp)
                End If
                ' The file is rewritten even when nothing matched, and True is still returned for
                ' a missing key.
                ds.AcceptChanges()
                ds.WriteXml(IniPath, XmlWriteMode.WriteSchema)
                ds.Dispose()
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            ' Errors are only logged here; unlike WriteIni, no dialog is shown.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 写入INI的信息
    ''' </summary>
    ''' <param name="KeyName">KeyName</param>
    ''' <param name="KeyValue">KeyValue</param>
    ''' <returns>Boolean</returns>
    Public Function WriteIni(ByVal KeyName As String, ByVal KeyValue As String, Optional ByVal _fbool As Boolean = False) As Boolean
        Try
            If IniPath = "" Then
                Return False
            End If
            Dim ds As New DataSet
            ds.ReadXml(IniPath, XmlReadMode.ReadSchema)
            If ds Is Nothing = False Then
                Dim dt As DataTable = ds.Tables("Ini")
                Dim CodTmp As String = "FKeyName='" & Replace(KeyName, "'", "''") & "'"
                If _fbool Then
                    CodTmp = "FKeyName='" & Replace(KeyName, "'", "''") & "' And FKeyValue='" & Replace(KeyValue, "'", "''") & "'"
                End If
                Dim drs() As DataRow = dt.Select(CodTmp)
                Dim drTmp As DataRow
                ' This is replace-or-add: the first matching row is removed and a fresh row with
                ' the new value is appended, e.g. key "A" = "1" becomes "A" = "2".
                If drs.Length > 0 Then
                    drTmp = drs(0)
                    dt.Rows.Remove(drTmp)
                End If
                drTmp = dt.NewRow()
                drTmp.BeginEdit()
                drTmp.Item("FKeyName") = KeyName
                drTmp.Item("FKeyValue") = KeyValue
                drTmp.EndEdit()
                dt.Rows.Add(drTmp)
                ds.AcceptChanges()
                ds.WriteXml(IniPath, XmlWriteMode.WriteSchema)
                ds.Dispose()
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06016", "写入配置文件信息错误。")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' ReadSIniInfo
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Function ReadSIniInfo() As Boolean
        ' Follows the same decrypt, read and re-encrypt pattern as ReadSqlServerConnXML, but uses
        ' FSIniPath, SIniKeys and the SQLConfig table, which also carries a database name.
        Dim bDecrypted As Boolean = False
        Try
            If Not File.Exists(FSIniPath) Then
                Exit Function
            End If
            Crypt = New Encrypto("Rijndael")
            Crypt.SourceFileName = FSIniPath
            Crypt.DecryptFile(SIniKeys)
            bDecrypted = True
            Dim ds As New DataSet
            ds.ReadXml(FSIniPath, XmlReadMode.ReadSchema)
            Dim dt As DataTable = ds.Tables("SQLConfig")
            If dt Is Nothing Then
                Exit Function
            End If
            Dim UserName As String = ReadIni("SelUserName", "")
            If UserName = "" Then
                UserName = "Admin"
            End If
            Dim drs() As DataRow = dt.Select("UserName='" & UserName.Replace("'", "''") & "' And SoftNameID='" & g_VerID & "'")
            If drs Is Nothing Then
                Exit Function
            End If
            ' The no-match defaults differ from ReadSqlServerConnXML: the database is cleared and
            ' WinOrSqlSer is set to True.
            If drs.Length = 0 Then
                ConnSQL.StrServ = "(local)"
                ConnSQL.StrDB = ""
                ConnSQL.StrUser = ""
                ConnSQL.StrPassword = ""
                ConnSQL.WinOrSqlSer = True
                Crypt.EncryptFile(SIniKeys)
                bDecrypted = False
                Return False
            End If
            For i As Integer = 0 To drs.Length - 1
                ConnSQL.StrServ = drs(i).Item("Server")
                ConnSQL.StrDB = drs(i).Item("dbname")
                ConnSQL.StrUser = drs(i).Item("User")
                ConnSQL.StrPassword = drs(i).Item("Password")
                ' WinOrSqlSer is set to True whatever the row contains, because this table has no
                ' flag column.
                ConnSQL.WinOrSqlSer = True
            Next
            Crypt.EncryptFile(SIniKeys)
            bDecrypted = False
            If ds Is Nothing = False Then
                ds = Nothing
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06013", "获取连接配置文件信息错误。")
            Return False
        Finally
            If bDecrypted Then Crypt.EncryptFile(SIniKeys)
        End Try
    End Function
    ''' <summary>
    ''' WriteSIniInfo
    ''' </summary>
    Public Sub WriteSIniInfo()
        ' Mirrors WriteSqlServerConnXML for FSIniPath, saving dbname but no flag column.
        Dim bDecrypted As Boolean = False
        Try
            If Not File.Exists(FSIniPath) Then
                Exit Sub
            End If
            Dim ds As New DataSet
            Crypt = New Encrypto("Rijndael")
            Crypt.SourceFileName = FSIniPath
            Crypt.DecryptFile(SIniKeys)
            bDecrypted = True
            ds.ReadXml(FSIniPath, XmlReadMode.ReadSchema)
            Dim dt As DataTable = ds.Tables("SQLConfig")
            If dt Is Nothing Then
                Exit Sub
            End If
            Dim UserName As String = ReadIni("SelUserName", "")
            If UserName = "" Then
                UserName = "Admin"
            End If
            Dim drs() As DataRow = dt.Select("UserName='" & UserName.Replace("'", "''") & "' And SoftNameID='" & g_VerID & "'")
            If drs Is Nothing Then
                Exit Sub
            End If
            Dim drtmp As DataRow
            If drs.Length > 0 Then
                drtmp = drs(0)
                dt.Rows.Remove(drtmp)
            End If
            drtmp = dt.NewRow()
            drtmp.BeginEdit()
            drtmp("UserName") = UserName
            drtmp("SoftNameID") = g_VerID
            drtmp("Server") = ConnSQL.StrServ
            drtmp("dbname") = ConnSQL.StrDB
            drtmp("User") = ConnSQL.StrUser
            drtmp("Password") = ConnSQL.StrPassword
            drtmp.EndEdit()
            dt.Rows.Add(drtmp)
            ds.AcceptChanges()
            ds.WriteXml(FSIniPath, XmlWriteMode.WriteSchema)
            Crypt.EncryptFile(SIniKeys)
            bDecrypted = False
            ' The "SQLSrvNameInfo2" prefix keeps this key separate from the SQLSrvName key, e.g.
            ' "SQLSrvNameInfo2AdminV1".
            WriteIni("SQLSrvNameInfo2" & UserName & g_VerID, ConnSQL.StrServ)
            WriteIni("SetServerConnect", g_VerID & "|" & g_SoftNameID & "|" & g_SoftName & "|" & g_SchemeName, True)
            If Not ds Is Nothing Then
                ds = Nothing
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06014", "写入连接配置文件信息错误。")
        Finally
            If bDecrypted Then Crypt.EncryptFile(SIniKeys)
        End Try
    End Sub

    Public Sub Alert(ByVal strMsg As String)
        Try
            ' A line break is appended to the message before it is shown.
            strMsg = strMsg + vbCrLf

            MessageBox.Show(strMsg, msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ' Failures here are only logged, so Alert never throws to its caller.
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub
End Module
