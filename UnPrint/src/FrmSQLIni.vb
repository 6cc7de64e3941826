' Shows a dialog for choosing a SQL Server and a login mode. On load it fills its fields from the
' saved connection settings in ConnSQL, and it writes them back only after a test login succeeds.
' FChkSQLConn picks which pair of read and write routines is used, so it must be set before the
' form loads. The saved password is shown encrypted with PwdKeys and is decrypted again on
' confirm, unless the user typed a new one. The dialog closes with OK on success or with Cancel
' from the exit button.
Imports UnPrint.PubModel
Imports UnPrint.ModSysAcc
Imports UnPrint.ModSetVal
Partial Public Class FrmSQLIni
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Key passed both to Encrypt on load and to Decrypt on confirm, so the password shown in the
    ''' box can be turned back into the saved one.
    ''' </summary>
    Dim PwdKeys As String = "CHANGEME"

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器所必需的
        InitializeComponent()
        Try
            ' A failure to load the icon is only logged, so the dialog still opens.
            Me.Icon = PubModel.GetIcon
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' True selects the XML read and write routines, False the other pair. Load and btnEnter_Click
    ''' both test it, so settings are saved to the store they were read from.
    ''' </summary>
    Dim ChkSQLConn As Boolean = True

    Public Property FChkSQLConn() As Boolean
        Get
            FChkSQLConn = ChkSQLConn
        End Get
        Set(ByVal Value As Boolean)
            ChkSQLConn = Value
        End Set
    End Property

    Private Sub FrmSQLIni_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Cleared so that btnEnter_Click treats the box as still holding encrypted text unless
            ' the user edits it.
            txtpassword.Modified = False
            If ChkSQLConn = True Then ReadSqlServerConnXML() Else ReadSqlServerConnInfo() '读取临时的配置文件到全局变量里
            Cbdatatype_SelectedIndexChanged(sender, e)
            cbserver.Text = ConnSQL.StrServ
            txtuser.Text = ConnSQL.StrUser
            txtpassword.Text = ConnSQL.StrPassword
            ' Only in SQL login mode is the password put back, and then as ciphertext. Checking
            ' Radwindows instead runs its handler, which empties the user and password boxes.
            If ConnSQL.WinOrSqlSer = True Then
                Radsqlserver.Checked = True
                txtpassword.Text = ModSysAcc.Encrypt(ConnSQL.StrPassword, PwdKeys)
            Else
                Radwindows.Checked = True
            End If
            ' With no saved server, a listed "(local)" entry is preselected. FindString gives -1
            ' when there is none, which leaves the selection empty.
            If cbserver.Text = "" Then
                cbserver.SelectedIndex = cbserver.FindString("(local)")
            End If

        Catch exp As Exception
            WriteErrorLogs(exp.ToString)
            MsgShow(exp, "07001", "获取配置文件失败。", "")
        End Try
    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        Try
            If Trim(cbserver.Text) = "" Then
                Alert("请指定服务器名！")
                cbserver.Focus()
                Exit Sub
            End If
            ConnSQL.StrServ = cbserver.Text
            ConnSQL.StrUser = txtuser.Text
            ConnSQL.StrPassword = ""
            ' Modified means a new password was typed or the box was already decrypted; otherwise
            ' the box still holds the encrypted text from Load and must be decrypted first.
            If txtpassword.Modified = True Then
                ConnSQL.StrPassword = txtpassword.Text
            Else
                txtpassword.Text = ModSysAcc.Decrypt(txtpassword.Text, PwdKeys)
                txtpassword.Modified = True
                ConnSQL.StrPassword = txtpassword.Text
            End If

            If Radsqlserver.Checked = True Then '如果是混合模式用户登陆
                '用户登陆验证
                If Trim(txtuser.Text) = "" Then
                    Alert("请输入用户名！")
                    txtuser.Focus()
                    Exit Sub
                Else
                    ConnSQL.WinOrSqlSer = True
                    Cursor = Cursors.WaitCursor
                    ' If the SQL login fails, the password box is emptied and the dialog stays
                    ' open with nothing saved.
                    If Not SQLDMOSQLOrWindowsLogin(SQLSerOrWindowsLogin.SQLLogin) Then
                        txtpassword.Text = ""
                        Cursor = Cursors.Default
                        Exit Sub
                    End If
                End If
            Else
                ConnSQL.WinOrSqlSer = False
                If Not SQLDMOSQLOrWindowsLogin(SQLSerOrWindowsLogin.WindowsLogin) Then
                    Cursor = Cursors.Default
                    Exit Sub
                End If
            End If
            ' Reached only after the login test has passed.
            If ChkSQLConn = True Then WriteSqlServerConnXML() Else WriteSqlServerConnInfo()
            Cursor = Cursors.Default
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Cursor = Cursors.Default
            MsgShow(ex, "07002", "连接SQL Server服务器失败！", "")
        End Try
    End Sub

    Private Sub Radwindows_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radwindows.CheckedChanged
        If Radwindows.Checked Then
            txtuser.Enabled = False
            txtpassword.Enabled = False
            labUsr.Enabled = False
            labPad.Enabled = False
            txtpassword.Text = ""
            txtuser.Text = ""
            cbserver.Focus()
            cbserver.SelectAll()
        End If
    End Sub

    Private Sub Radsqlserver_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radsqlserver.CheckedChanged
        If Radsqlserver.Checked Then
            txtuser.Enabled = True
            txtpassword.Enabled = True
            labUsr.Enabled = True
            labPad.Enabled = True
            txtuser.Focus()
        End If
    End Sub

    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butexit.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub Cbdatatype_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbdatatype.SelectedIndexChanged
        ' Whatever entry is picked, the type is set back to "Microsoft SQL Server".
        cbdatatype.SelectedItem = "Microsoft SQL Server"
    End Sub

    '获取服务器名
    Private Sub cbserver_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbserver.DropDown
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The list is rebuilt on each drop-down, so the network enumeration runs every time
            ' the list opens.
            cbserver.Items.Clear()
            Dim instance As Data.Sql.SqlDataSourceEnumerator = Data.Sql.SqlDataSourceEnumerator.Instance
            Dim table As Data.DataTable = instance.GetDataSources()

            Dim row As DataRow
            For i As Integer = 0 To table.Rows.Count - 1
                row = table.Rows(i)
                ' Column 1 holds the instance name, which is null for a default instance. Host
                ' HOST with instance SQLEXPRESS becomes HOST\SQLEXPRESS, while a default instance
                ' is listed as just HOST.
                If row(1) Is DBNull.Value Then
                    cbserver.Items.Add(row(0))
                Else
                    cbserver.Items.Add(row(0) & "\" & row(1))
                End If
            Next
            Me.Cursor = Cursors.Default
        Catch objException As Exception
            WriteErrorLogs(objException.ToString)
            Me.Cursor = Cursors.Default
            MsgShow(objException, "06006", "无法找到SQL服务器名称。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Pressing Enter moves the focus from user to password, then to server, then to data type.
    ''' </summary>
    Private Sub txtuser_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtuser.KeyDown
        If e.KeyCode = Keys.Enter Then
            txtpassword.Focus()
        End If
    End Sub

    Private Sub txtpassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtpassword.KeyDown
        If e.KeyCode = Keys.Enter Then
            cbserver.Focus()
        End If
    End Sub

    Private Sub cbserver_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbserver.KeyDown
        If e.KeyCode = Keys.Enter Then
            cbdatatype.Focus()
        End If
    End Sub

End Class
