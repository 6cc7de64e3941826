' Shows a SQL Server connection dialog. On load it fills the fields from settings that
' ReadSIniInfo reads into ConnSQL. On confirm it checks the fields, copies them back into ConnSQL
' and test-opens a connection; only if that works does it save the settings and close with OK. The
' saved password is shown in encrypted form and decrypted again on confirm unless the user typed a
' new one, so the password box's Modified flag decides which form its text is in. The server list
' is filled from a network scan each time the drop-down opens.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Data.OleDb

Public Class FrmsSysCnn
#Region " Windows 窗体设计器生成的代码 "

    ''' <summary>
    ''' Key passed to both Encrypt and Decrypt; the two calls must use the same key or a loaded
    ''' password will not decrypt back to its original text.
    ''' </summary>
    Private PwdKeys As String = "CHANGEME" '秘钥

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

        Try
            Me.Icon = PubModel.GetIcon()
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

#End Region

#Region "Form初始化"
    Private Sub FrmsSysCnn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            txtpassword.Modified = False
            ReadSIniInfo()

            cbserver.Text = ConnSQL.StrServ
            txtuser.Text = ConnSQL.StrUser
            txtdbname.Text = ConnSQL.StrDB
            txtpassword.Text = ConnSQL.StrPassword
            ' The box now holds the encrypted form, and btnEnter_Click relies on Modified staying
            ' False to know it must decrypt this text.
            txtpassword.Text = Encrypt(ConnSQL.StrPassword, PwdKeys)

            ' With no saved server, preselect the "(local)" entry if the list holds one;
            ' FindString returns -1 otherwise, which leaves nothing selected.
            If cbserver.Text = "" Then
                cbserver.SelectedIndex = cbserver.FindString("(local)")
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "07001", "获取配置文件失败。", "")
        End Try
    End Sub
#End Region

#Region "登录系统"
    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        Try
            If Trim(cbserver.Text) = "" Then
                Alert("请指定服务器名！")
                cbserver.Focus()
                Exit Sub
            End If
            If Trim(txtdbname.Text) = "" Then
                Alert("请输入数据库名称！")
                txtdbname.Focus()
                Exit Sub
            End If
            If Trim(txtuser.Text) = "" Then
                Alert("请输入用户名！")
                txtuser.Focus()
                Exit Sub
            End If
            ConnSQL.StrServ = cbserver.Text.Trim()
            ConnSQL.StrDB = txtdbname.Text.Trim()
            ConnSQL.StrUser = txtuser.Text.Trim()
            ConnSQL.WinOrSqlSer = True
            ConnSQL.StrPassword = ""
            ' A typed password is used as is; an untouched box still holds the encrypted text from
            ' load, so it is decrypted first, and the box is left showing the plain text.
            If txtpassword.Modified = True Then
                ConnSQL.StrPassword = txtpassword.Text
            Else
                txtpassword.Text = Decrypt(txtpassword.Text, PwdKeys)
                ConnSQL.StrPassword = txtpassword.Text
            End If
            Me.Cursor = Cursors.WaitCursor
            If CheckSQLConns() = False Then
                ' On a failed test the password is cleared so the user must enter it again;
                ' settings are not written and the dialog stays open.
                txtpassword.Text = ""
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            WriteSIniInfo()
            Me.Cursor = Cursors.Default
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "07002", "连接SQL Server服务器失败！", "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only if a connection using SQL Server authentication with the current ConnSQL
    ''' values opens within the 3-second timeout. The connection is closed at once, and any failure
    ''' shows a message and returns False.
    ''' </summary>
    Private Function CheckSQLConns() As Boolean
        Dim PubConn As SqlConnection = Nothing
        Dim TestStr As String = ""
        Try
            Dim TestBuilder As New SqlConnectionStringBuilder()
            TestBuilder.UserID = ConnSQL.StrUser
            TestBuilder.Password = ConnSQL.StrPassword
            TestBuilder.InitialCatalog = ConnSQL.StrDB
            TestBuilder.DataSource = ConnSQL.StrServ
            TestBuilder.ConnectTimeout = 3
            TestBuilder.MultipleActiveResultSets = True
            TestStr = TestBuilder.ConnectionString
            PubConn = New SqlConnection(TestStr)
            PubConn.Open()

            If Not (PubConn.State = ConnectionState.Closed) Then
                PubConn.Close()
                PubConn.Dispose()
            End If

            Return True
        Catch ex As Exception
            If Not (PubConn Is Nothing) Then
                If (PubConn.State <> ConnectionState.Closed) Then
                    PubConn.Close()
                    PubConn.Dispose()
                End If
            End If
            MessageBox.Show("无法打开登录所请求的数据库 " + ConnSQL.StrDB + "。登录失败。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' A Cancel result closes the modal dialog without saving any settings.
    ''' </summary>
    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butexit.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Each row's first column is the host and the second is the instance name. For example, host
    ''' SRV with instance SQLEXPRESS becomes "SRV\SQLEXPRESS", while a row with a null instance
    ''' shows just "SRV".
    ''' </summary>
    Private Sub cbserver_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbserver.DropDown
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim TestConn As SqlDataSourceEnumerator
            cbserver.Items.Clear()
            TestConn = SqlDataSourceEnumerator.Instance
            Dim Tbls As DataTable = TestConn.GetDataSources

            Dim Row As DataRow
            For i As Integer = 0 To Tbls.Rows.Count - 1
                Row = Tbls.Rows(i)
                If Row(1) Is DBNull.Value Then
                    cbserver.Items.Add(Row(0))
                Else
                    cbserver.Items.Add(Row(0) & "\" & Row(1))
                End If
            Next
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "06006", "无法找到SQL服务器名称。", "")
        End Try
    End Sub

    Private Sub txtuser_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtuser.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            txtpassword.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Together with txtuser_KeyDown, Enter moves focus from user to password to server.
    ''' </summary>
    Private Sub txtpassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtpassword.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            cbserver.Focus()
        End If
    End Sub
End Class
