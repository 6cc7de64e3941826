' Lets the user pick a SQL Server and a login mode, test the connection, and save the settings
' through Common. Load reads the saved settings into the controls; the Enter button copies them
' back into Common.ConnSQL, tests them, and writes the configuration only if the test passes. The
' password box holds either the encrypted stored password or plain text the user typed, and its
' Modified flag tells the two apart. The radio handlers enable or clear the user and password
' boxes, and the Enter key moves focus from box to box.
#Region "Imports"
Imports System
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports SQLDMO
#End Region

#Region "namespace SetSystem"
Partial Public Class FrmSQLIni
    Inherits System.Windows.Forms.Form

#Region "自定义变量"
    ''' <summary>
    ''' Key passed to both Common.Encrypt in Load and Common.Decrypt in btnEnter_Click, so the same
    ''' value must serve both ways for the stored password to round-trip.
    ''' </summary>
    Private PwdKeys As String = "geTWQmoz"
#End Region

#Region " Windows 窗体设计器生成的代码 "

    ''' <summary>
    ''' InitializeComponent must run before any handler, because the Handles clauses need the
    ''' designer-created controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器要求的调用。
        InitializeComponent()

    End Sub

#End Region

#Region "加载数据库"
    Private Sub FrmSQLIni_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Cleared so a click on Enter without typing treats the box as still holding the
            ' stored password.
            txtpassword.Modified = False
            Common.ReadSqlServerConnXML()
            ' Forces the data type combo to "Microsoft SQL Server" before the saved values are
            ' shown.
            Me.Cbdatatype_SelectedIndexChanged(sender, e)
            Me.cbserver.Text = Common.ConnSQL.StrServ
            Me.txtuser.Text = Common.ConnSQL.StrUser
            Me.txtpassword.Text = Common.ConnSQL.StrPassword
            If Common.ConnSQL.WinOrSqlSer Then
                ' Checking the radio fires Radsqlserver_CheckedChanged, which enables the user and
                ' password boxes.
                Radsqlserver.Checked = True
                Me.txtpassword.Text = Common.Encrypt(Common.ConnSQL.StrPassword, PwdKeys)
            Else
                ' When the check state changes, Radwindows_CheckedChanged runs and clears the user
                ' and password boxes.
                Radwindows.Checked = True
            End If
            If cbserver.Text = "" Then
                ' FindString matches by prefix and returns -1 when no item starts with "(local)",
                ' which leaves the combo unselected.
                cbserver.SelectedIndex = cbserver.FindString("(local)")
            End If
        Catch ex As Exception
            Common.WriteErrorLogs(ex.ToString)
            Common.MsgShow(ex, "07001", "获取配置文件失败。", "")
        End Try
    End Sub
#End Region

#Region "连接数据库"
    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        Try
            If Trim(cbserver.Text) = "" Then
                Common.Alert("请指定服务器名！")
                cbserver.Focus()
                Exit Sub
            End If
            Common.ConnSQL.StrServ = cbserver.Text
            Common.ConnSQL.StrUser = txtuser.Text
            ' Reset so a value left from an earlier attempt can't survive.
            Common.ConnSQL.StrPassword = ""
            ' Modified is set by user typing or once the box has been decrypted below. Otherwise
            ' the box still holds the encrypted text set in Load.
            If txtpassword.Modified Then
                Common.ConnSQL.StrPassword = txtpassword.Text
            Else
                txtpassword.Text = Common.Decrypt(txtpassword.Text, PwdKeys)
                ' Marking the box as modified stops a second click, after a failed test, from
                ' decrypting text that is already plain.
                txtpassword.Modified = True
                Common.ConnSQL.StrPassword = txtpassword.Text
            End If
            If Radsqlserver.Checked Then
                If Trim(txtuser.Text) = "" Then
                    Common.Alert("请输入用户名！")
                    txtuser.Focus()
                    Exit Sub
                End If
                ' Common.ConnSQL is filled before the test call, which itself takes only the login
                ' mode.
                Common.ConnSQL.WinOrSqlSer = True
                Me.Cursor = Cursors.WaitCursor
                '测试连接SQL是否有效
                If Not Common.SQLDMOSQLOrWindowsLogin(Common.SQLSerOrWindowsLogin.SQLLogin) Then
                    ' After a failed SQL login the password box is emptied, and Modified stays
                    ' set, so the next try sends what the user types.
                    txtpassword.Text = ""
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            Else
                Common.ConnSQL.WinOrSqlSer = False
                '测试连接SQL是否有效
                If Not Common.SQLDMOSQLOrWindowsLogin(Common.SQLSerOrWindowsLogin.WindowsLogin) Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If
            ' The configuration is written only after the connection test passes; each early exit
            ' above leaves it unchanged.
            Common.WriteSqlServerConnXML()
            Common.Alert("设置成功！")
            Me.Cursor = Cursors.Default
            ' Setting DialogResult closes the form when it is shown modally.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            Common.WriteErrorLogs(ex.ToString)
            Me.Cursor = Cursors.Default
            Common.MsgShow(ex, "07002", "连接SQL Server服务器失败！", "")
        End Try
    End Sub
#End Region

#Region "Windows身份验证"
    Private Sub Radwindows_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radwindows.CheckedChanged
        If Radwindows.Checked Then
            txtuser.Enabled = False
            txtpassword.Enabled = False
            labUsr.Enabled = False
            labPad.Enabled = False
            ' Switching to Windows login discards any typed or stored credentials.
            txtpassword.Text = ""
            txtuser.Text = ""
            cbserver.Focus()
            cbserver.SelectAll()
        End If
    End Sub
#End Region

#Region "SQL Service 身份验证"
    Private Sub Radsqlserver_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radsqlserver.CheckedChanged
        If Radsqlserver.Checked Then
            txtuser.Enabled = True
            txtpassword.Enabled = True
            labUsr.Enabled = True
            labPad.Enabled = True
            txtuser.Focus()
        End If
    End Sub
#End Region

#Region "退出"
    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butexit.Click
        ' Closes a modally shown form and writes nothing.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
#End Region

#Region "选择SQL Server"
    Private Sub Cbdatatype_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbdatatype.SelectedIndexChanged
        ' Any change of selection snaps back to this item, so it is the only data type in effect.
        cbdatatype.SelectedItem = "Microsoft SQL Server"
    End Sub
#End Region

#Region "搜索SQL Server"
    Private Sub cbserver_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbserver.DropDown
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim Dtb As DataTable
            Dim Dtr As DataRow
            ' The list is rebuilt on each drop-down, so servers found earlier don't build up.
            cbserver.Items.Clear()
            Dim Sds As SqlDataSourceEnumerator = SqlDataSourceEnumerator.Instance
            ' Column 0 is the server name and column 1 the instance name.
            Dtb = Sds.GetDataSources
            For i As Integer = 0 To Dtb.Rows.Count - 1
                Dtr = Dtb.Rows(i)
                If Dtr.Item(1) Is DBNull.Value Then
                    cbserver.Items.Add(Dtr.Item(0))
                Else
                    ' A named instance is shown as server\instance, for example host DB1 with
                    ' instance SQLEXPRESS gives DB1\SQLEXPRESS.
                    cbserver.Items.Add(Dtr.Item(0) & "\" & Dtr.Item(1))
                End If
            Next i
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Common.WriteErrorLogs(ex.ToString)
            Common.MsgShow(ex, "06006", "无法找到SQL服务器名称。", "")
        End Try
    End Sub
#End Region

#Region "用户名"
    Private Sub txtuser_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtuser.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter moves focus along the chain user, then password, then server, then data type.
            Me.txtpassword.Focus()
        End If
    End Sub
#End Region

#Region "密码"
    Private Sub txtpassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtpassword.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.cbserver.Focus()
        End If
    End Sub
#End Region

#Region "数据源"
    Private Sub cbserver_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbserver.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.cbdatatype.Focus()
        End If
    End Sub
#End Region

End Class
#End Region
