''' <summary>
''' Edits and saves the Oracle connection settings held in ConnOra. Load calls ReadOraConnInfo and
''' copies its fields into the text boxes. The OK button checks the required boxes, writes them back
''' into ConnOra and recovers the password. It then calls CheckedOraAcctDB, and only on success does
''' WriteOraConnInfo store the settings. Errors in either step are logged and shown with their own
''' message code rather than thrown.
''' </summary>
Public Class FrmOracle
    ''' <summary>
    ''' Key passed to Encrypt on load and to Decrypt on save, so an unedited password goes through
    ''' both with the same key.
    ''' </summary>
    Private PwdKeys As String = "bvFEOmIa"

    Private Sub FrmOracle_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            txtPw.Modified = False
            Call ReadOraConnInfo()
            txtDataName.Text = ConnOra.StrDB
            txtServer.Text = ConnOra.StrSvr
            txtUser.Text = ConnOra.StrUser
            txtPort.Text = ConnOra.StrPort
            txtPw.Text = ConnOra.StrPw
            ' With no database name stored, the password box keeps StrPw as read; otherwise it
            ' holds the Encrypt output.
            If Not ConnOra.StrDB = "" Then
                txtPw.Text = Encrypt(ConnOra.StrPw, PwdKeys)
            End If
        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString())
            MsgShow(ex, "27001", "获取配置文件失败。", "")
        End Try
    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        Try


            ' Boxes are checked in this order; the first blank one after trimming gets focus and
            ' stops the save, while the password may be left empty.
            If Trim(txtDataName.Text) = "" Then
                Alert("请输入数据库名称！")
                txtDataName.Focus()
                Exit Sub
            End If
            If Trim(txtPort.Text) = "" Then
                Alert("请输入数据库监听端口！")
                txtPort.Focus()
                Exit Sub
            End If
            If Trim(txtServer.Text) = "" Then
                Alert("请输入服务器地址！")
                txtServer.Focus()
                Exit Sub
            End If
            If Trim(txtUser.Text) = "" Then
                Alert("请输入用户名！")
                txtUser.Focus()
                Exit Sub
            End If
            ConnOra.StrDB = txtDataName.Text
            ConnOra.StrSvr = txtServer.Text
            ConnOra.StrUser = txtUser.Text
            ConnOra.StrPort = txtPort.Text
            ConnOra.StrPw = ""
            ' Modified is set only when the user edits the box, so typed text is used as entered,
            ' while untouched text is the form from load and goes through Decrypt.
            If txtPw.Modified Then
                ConnOra.StrPw = txtPw.Text
            Else
                ConnOra.StrPw = Decrypt(txtPw.Text, PwdKeys)
            End If
            ' ConnOra already holds the new values here; if the check fails, nothing is written
            ' and the dialog stays open.
            If Not CheckedOraAcctDB() Then
                Exit Sub
            End If
            Call WriteOraConnInfo()
            ' Setting DialogResult closes the form when it was shown as a dialog.
            DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "27002", "连接Oracle服务器失败！", "")
        End Try
        
    End Sub

    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butexit.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub txtDataName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDataName.KeyDown
        If e.KeyCode = Keys.Enter Then
            txtDataName.Focus()
        End If
    End Sub

    Private Sub txtPw_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPw.KeyDown
        If e.KeyCode = Keys.Enter Then
            txtPw.Focus()
        End If
    End Sub

    Private Sub txtPort_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPort.KeyDown
        If e.KeyCode = Keys.Enter Then
            txtPort.Focus()
        End If
    End Sub

    Private Sub txtServer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtServer.KeyDown
        If e.KeyCode = Keys.Enter Then
            txtServer.Focus()
        End If
    End Sub

    Private Sub txtUser_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUser.KeyDown
        If e.KeyCode = Keys.Enter Then
            txtUser.Focus()
        End If
    End Sub

    Private Sub txtPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPort.KeyPress
        ' Only digits and backspace (code 8) reach the port box; Char.IsNumber also passes other
        ' Unicode numeric characters.
        If Char.IsNumber(e.KeyChar) OrElse Asc(e.KeyChar) = 8 Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Try
            ' A failed icon load is only logged, so the form still opens.
            Icon = GetIcon()
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try

    End Sub

End Class
