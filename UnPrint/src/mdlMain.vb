' Starts the application. It refuses a second copy launched from the same executable, shows a
' splash form while a worker thread checks and loads the encrypted configuration files, then shows
' the login form and, after OK, the main form. CheckSysFiles reports its result through
' blnCheckFiles, which Main reads only after Ready has waited for the worker thread to stop. Each
' config file is decrypted with its key before it is read and encrypted again afterwards.
' pendingKeys holds the key of the file that is still decrypted, so the Finally block can
' re-encrypt it after a failure.
Imports System.Threading

Module mdlMain
    Private StartForm As frmStart
    Private blnCheckFiles As Boolean = False

    <STAThread()>
    Public Sub Main()
        Try
            ' Application.Exit alone would return into Main, so Environment.Exit ends the second
            ' process before any form is shown.
            If IsInstanceRunning() Then
                MessageBox.Show("金蝶通用查询平台已经运行。", "提醒", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                GC.Collect()
                Application.Exit()
                System.Environment.Exit(0)
            End If

            Application.EnableVisualStyles()

            Ready()
            If blnCheckFiles = False Then
                Exit Sub
            End If

            If Not StartForm Is Nothing Then
                StartForm.Visible = False
                StartForm.Text = "金蝶通用查询平台登录"
                ' Anything other than OK from the login form ends the program without opening the
                ' main form.
                If StartForm.ShowDialog() <> DialogResult.OK Then
                    Return
                End If
                Try
                    ' Errors are ignored so that a locked or missing img.src never blocks startup.
                    If System.IO.File.Exists(AppPath() & "img.src") = True Then
                        System.IO.File.Delete(AppPath() & "img.src")
                    End If
                Catch ex As Exception
                End Try
                gMainform = New frmMain
                gMainform.ShowDialog()
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    Private Sub Ready()
        StartForm = New frmStart
        StartForm.Text = "正在启动..."
        StartForm.Info = "正在启动,请稍候..."
        StartForm.Show()
        Application.DoEvents()

        ' While the worker thread runs, this loop pumps messages every 300 ms and cycles the
        ' splash text through one to three dots. The Static counter wraps to 0 at case 0, so it
        ' keeps cycling 0, 1, 2.
        Dim t As New System.Threading.Thread(AddressOf CheckSysFiles)
        t.Start()
        While t.ThreadState <> System.Threading.ThreadState.Stopped
            Static i As Integer = 0
            Select Case i Mod 3
                Case 0
                    i = 0
                    StartForm.Info = "正在启动,请稍候."
                Case 1
                    StartForm.Info = "正在启动,请稍候.."
                Case 2
                    StartForm.Info = "正在启动,请稍候..."
            End Select
            i = i + 1
            Application.DoEvents()
            System.Threading.Thread.Sleep(300)
        End While

        ' The loop has ended, so the thread has stopped and blnCheckFiles holds its final value.
        StartForm.Readied = True
    End Sub

    ''' <summary>
    ''' Each file is loaded only if the previous file produced non-empty tables, in the order
    ''' versions, users, then update templates. Any missing file or empty table falls through to the
    ''' missing-configuration message with blnCheckFiles False.
    ''' </summary>
    Private Sub CheckSysFiles()
        Dim usersetds As New DataSet
        Dim dbTempIni As New DataSet
        Dim dbtableTpath As String, dbtempIniTpath As String
        Dim Decrypt1Keys As String, Decrypt2Keys As String
        Dim dtUsers As DataTable
        Dim pendingKeys As String = Nothing

        Try
            dbtableTpath = AppPath() & "UNSysVer.config"
            dbtempIniTpath = AppPath() & "UpDateTemp.config"
            Decrypt1Keys = "WefGvdoM"
            Decrypt2Keys = "UpTempK8"
            Crypt = New Encrypto("Rijndael")

            ' All eight configuration files must exist before anything is decrypted.
            If System.IO.File.Exists(dbTFilePath) = False Or System.IO.File.Exists(dbSysTFilePath) = False Or System.IO.File.Exists(dbtableTpath) = False _
                Or System.IO.File.Exists(FInfoPath) = False Or System.IO.File.Exists(IniPath) = False Or System.IO.File.Exists(dbtempIniTpath) = False _
                Or System.IO.File.Exists(FConnPath) = False Or System.IO.File.Exists(FSIniPath) = False Then
            Else
                Dim tdsIni As New DataSet
                ' Ini.config is read only to confirm it parses with its schema; the data is then
                ' discarded.
                tdsIni.ReadXml(IniPath, XmlReadMode.ReadSchema)
                If Not tdsIni Is Nothing Then tdsIni = Nothing
                Crypt.SourceFileName = dbtableTpath
                Crypt.DecryptFile(Decrypt1Keys)
                ' The key is recorded right after decryption and cleared right after
                ' re-encryption, so an exception between the two still re-encrypts this file in
                ' Finally.
                pendingKeys = Decrypt1Keys
                usersetds.ReadXml(dbtableTpath, XmlReadMode.ReadSchema)

                dtSoftInfo = usersetds.Tables("Softxl")
                dtSoftVer = usersetds.Tables("SoftVer")
                dtSoftSql = usersetds.Tables("SoftSQL")
                If dtSoftInfo.Rows.Count = 0 Or dtSoftVer.Rows.Count = 0 Or dtSoftSql.Rows.Count = 0 Then
                Else
                    Crypt.EncryptFile(Decrypt1Keys)
                    pendingKeys = Nothing
                    Crypt.SourceFileName = FInfoPath
                    Crypt.DecryptFile(InfoKeys)
                    pendingKeys = InfoKeys
                    rsUs.ReadXml(FInfoPath, XmlReadMode.ReadSchema)
                    dtUsers = rsUs.Tables("Users")
                    If dtUsers.Rows.Count = 0 Then
                    Else
                        Crypt.EncryptFile(InfoKeys)
                        pendingKeys = Nothing
                        Crypt.SourceFileName = dbtempIniTpath
                        Crypt.DecryptFile(Decrypt2Keys)
                        pendingKeys = Decrypt2Keys
                        dbTempIni.ReadXml(dbtempIniTpath, XmlReadMode.ReadSchema)
                        dtDBTemp = dbTempIni.Tables("DBTempIni")
                        dtAcctInfo = dbTempIni.Tables("AccInfoSQL")
                        dtUpDBSql = dbTempIni.Tables("UPDBSQL")
                        If dtDBTemp.Rows.Count = 0 Or dtAcctInfo.Rows.Count = 0 Or dtUpDBSql.Rows.Count = 0 Then
                        Else
                            Crypt.EncryptFile(Decrypt2Keys)
                            pendingKeys = Nothing
                            blnCheckFiles = True
                            Exit Sub
                        End If
                    End If
                End If
            End If
            blnCheckFiles = False
            MessageBox.Show("缺少应用程序配置文件！", "请重新安装", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        Catch ex As Exception
            WriteErrorLogs(ex.ToString())
            blnCheckFiles = False
            MsgShow(ex, "17001", "应用程序出错。", "")
        Finally
            If pendingKeys IsNot Nothing Then
                Try
                    Crypt.EncryptFile(pendingKeys)
                Catch
                End Try
            End If
            usersetds = Nothing
            dbTempIni = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Processes are matched by name and then by full executable path, so a copy run from another
    ''' folder does not count. Forward slashes in the assembly location are converted to backslashes
    ''' before the comparison.
    ''' </summary>
    Private Function IsInstanceRunning() As Boolean
        Dim current As Process = Process.GetCurrentProcess()
        Dim processes() As Process = Process.GetProcessesByName(current.ProcessName)
        For Each i As Process In processes
            If i.Id <> current.Id Then
                If System.Reflection.Assembly.GetExecutingAssembly().Location.Replace("/", "\") = i.MainModule.FileName Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function
End Module
