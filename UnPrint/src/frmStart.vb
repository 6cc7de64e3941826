' Runs first as a startup splash that shows progress text, then becomes the login dialog once the
' Readied property is set to True. User names come from the "Users" table of rsUs and fill the
' combo box, with the last chosen name read back from the ini file. On OK, the stored "FKeyValue"
' for the chosen name is decrypted with UsPwdKeys and compared with the typed password. A match
' shows the main form, saves the selection and closes the dialog with OK. The button pictures are
' swapped from embedded resources as the mouse moves over and presses them.
Imports System.Math
Imports System.Drawing.Imaging
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Reflection
Imports System

Public Class frmStart
    ''' <summary>
    ''' Holds the Users table so that btnOK_Click can look up the chosen name without going back to
    ''' rsUs.
    ''' </summary>
    Private mdtUs As DataTable
    ''' <summary>
    ''' The name read from the ini file at load, kept so a successful login writes the file only
    ''' when the selection changed.
    ''' </summary>
    Private SelUser As String
    Public WriteOnly Property Info() As String
        Set(ByVal value As String)
            Me.labInfo.Text = value
        End Set
    End Property
    ''' <summary>
    ''' Only True has an effect. The login panel stays hidden until startup reports it is ready,
    ''' and the user list is filled then, once the users have been read.
    ''' </summary>
    Public WriteOnly Property Readied() As Boolean
        Set(ByVal value As Boolean)
            If value Then
                Me.labInfo.Visible = False
                Me.pnlLogin.Visible = True
                ' Load has usually run already by this point, so calling it again reloads the list
                ' now that rsUs is filled; the Clear at its start keeps names from being added
                ' twice.
                frmStart_Load(Me, EventArgs.Empty)
            End If
        End Set
    End Property
    Public Sub New()
        '此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        ' Failures loading the icon or splash picture are logged so the form is still built
        ' without them.
        Try
            Me.Icon = PubModel.GetIcon  '图标
            Me.pctStart.Image = PubModel.GetImgSource(PubModel.ImgName.Start)
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
        End Try
        With Me.labInfo
            .AutoSize = True
            .ForeColor = Color.FromArgb(0, 81, 151)
            .Text = "正在启动，请稍侯...."
        End With
    End Sub

    ' Mono's ShowDialog also disables a form shown before (the splash), so the login dialog enables itself.
    Private Sub frmStart_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then Me.Enabled = True
    End Sub

    Private Sub frmStart_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        '按selusername参数置上用户名的默认值：
        Dim i As Integer
        Try
            ' Clearing first makes repeated calls from Readied safe.
            Me.cmbUser.Items.Clear()
            ' Without the dataset or its table the combo box stays empty, and login cannot succeed
            ' until data exists.
            If rsUs Is Nothing Then Exit Sub
            mdtUs = rsUs.Tables("Users")
            If mdtUs Is Nothing Then Exit Sub
            For i = 0 To mdtUs.Rows.Count - 1
                Me.cmbUser.Items.Add(mdtUs.Rows(i).Item("FKeyName"))
            Next
            If Me.cmbUser.Items.Count > 0 Then
                SelUser = ReadIni("SelUserName", "")
                If SelUser = "" Then
                    Me.cmbUser.SelectedIndex = 0
                Else
                    ' FindString matches a case-insensitive prefix and returns -1 when nothing
                    ' matches, which leaves no selection. For example, a saved "adm" selects the
                    ' first name that starts with "adm".
                    Me.cmbUser.SelectedIndex = Me.cmbUser.FindString(SelUser)
                End If
            End If
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    Private Sub btnOK_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseDown
        imageChange("OKdown", "btnOK")
    End Sub

    Private Sub btnOK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.MouseLeave
        imageChange("OKusually", "btnOK")
    End Sub

    Private Sub btnOK_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseMove
        imageChange("OKmove", "btnOK")
        Me.btnOK.Cursor = Cursors.Hand
    End Sub

    Private Sub btnOK_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseUp
        imageChange("OKusually", "btnOK")
    End Sub

    Private Sub btnCancel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseDown
        imageChange("Canceldown", "btnCancel")
    End Sub


    Private Sub btnCancel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.MouseLeave
        imageChange("Cancelusually", "btnCancel")
    End Sub
    Private Sub btnCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseMove
        imageChange("Cancelmove", "btnCancel")
        Me.btnCancel.Cursor = Cursors.Hand
    End Sub
    Private Sub btnCancel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseUp
        imageChange("Cancelusually", "btnCancel")
    End Sub
    Private Sub frmLogin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Errors in this key handler are ignored so that a keystroke never raises an exception.
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            ' Enter anywhere on the form acts like clicking OK. The KeyEventArgs is passed on as
            ' plain EventArgs.
            btnOK_Click(sender, e)
        End If
    End Sub

    Private Sub imageChange(ByVal str As String, ByVal whichButton As String)
        Try
            Dim thisExe As System.Reflection.Assembly
            thisExe = System.Reflection.Assembly.GetExecutingAssembly()

            Dim bm As Bitmap
            Dim s As String
            ' Resource names are the assembly name plus the file name, for example the assembly
            ' name followed by ".button1.jpg".
            s = thisExe.GetName.Name
            bm = Nothing

            ' Any other state string leaves bm as Nothing, which clears the button picture.
            If str = "OKusually" Then
                bm = New Bitmap(thisExe.GetManifestResourceStream(s & ".button1.jpg"))
            ElseIf str = "OKmove" Then
                bm = New Bitmap(thisExe.GetManifestResourceStream(s & ".button2.jpg"))
            ElseIf str = "OKdown" Then
                bm = New Bitmap(thisExe.GetManifestResourceStream(s & ".button3.jpg"))
            ElseIf str = "Cancelusually" Then
                bm = New Bitmap(thisExe.GetManifestResourceStream(s & ".buttonCancel1.jpg"))
            ElseIf str = "Cancelmove" Then
                bm = New Bitmap(thisExe.GetManifestResourceStream(s & ".buttonCancel2.jpg"))
            ElseIf str = "Canceldown" Then
                bm = New Bitmap(thisExe.GetManifestResourceStream(s & ".buttonCancel3.jpg"))
            End If
            Dim oldImage As Image
            If whichButton = "btnOK" Then
                oldImage = Me.btnOK.Image
                Me.btnOK.Image = bm
            Else
                oldImage = Me.btnCancel.Image
                Me.btnCancel.Image = bm
            End If
            ' The old bitmap is disposed only after the new one is assigned, so the button never
            ' holds a disposed image and old GDI handles are released on each hover.
            If oldImage IsNot Nothing Then oldImage.Dispose()
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
        End Try
    End Sub
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            If Me.cmbUser.Text = "" Then
                ModSysAcc.Alert("请选择用户！")
                Exit Sub
            End If
            Dim strPassword As String = String.Empty
            If Not rsUs Is Nothing Then
                ' Single quotes are doubled for the Select filter, so a name like O'Neil becomes
                ' 'O''Neil' and does not end the literal early.
                Dim dr() As DataRow = mdtUs.Select("FKeyName='" & Me.cmbUser.Text.Replace("'", "''") & "'")
                If dr.Length > 0 Then
                    ' When no row matches, strPassword stays empty.
                    strPassword = Decrypt(dr(0).Item("FKeyValue"), UsPwdKeys)
                End If
                ' A password is demanded only when the stored one has non-blank text, but the
                ' comparison below is exact and untrimmed.
                If Trim(strPassword) <> "" Then      '口令不为空
                    If Me.txtPassword.Text = "" Then
                        ModSysAcc.Alert("请输入密码。")
                        Me.txtPassword.Focus()
                        Me.txtPassword.SelectAll()
                        Exit Sub
                    End If
                End If
                ' An empty stored password matches an empty text box.
                If strPassword = Me.txtPassword.Text Then
                    '判断主窗体是否实例化
                    If Not PubModel.gMainform Is Nothing Then
                        ' The main form is shown before this dialog closes, and its status bar
                        ' shows the logged-in name.
                        PubModel.gMainform.Show()
                        PubModel.gMainform.sbUsers.Text = Me.cmbUser.Text
                    End If
                    ' SelUser is compared with the trimmed text, but the untrimmed text is what
                    ' gets written.
                    If SelUser <> Trim(Me.cmbUser.Text) Then
                        WriteIni("SelUserName", Me.cmbUser.Text, "")
                    End If
                    ' Setting DialogResult closes the modal dialog and reports success to the
                    ' caller.
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                Else
                    ModSysAcc.Alert("密码错误。")
                    Me.txtPassword.Focus()
                    Me.txtPassword.SelectAll()
                End If
            End If
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub cmbUser_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbUser.KeyPress
        On Error Resume Next
        ' Character 13 is Enter. Pressing it in the user box moves focus to the password box.
        If Asc(e.KeyChar) = 13 Then
            Me.txtPassword.Focus()
        End If
    End Sub

    Private Sub txtPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPassword.KeyPress
        On Error Resume Next
        If Asc(e.KeyChar) = 13 Then
            ' Enter in the password box submits the login through the same path as clicking OK.
            btnOK_Click(btnOK, New EventArgs)
        End If
    End Sub
    Private Sub labLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles labLink.Click
        '打开企业版本网页
        Try
            ' Opens the address with the system's default handler. A failure, such as no browser
            ' being available, is only logged.
            Call System.Diagnostics.Process.Start("http://www.pelnoro.com")
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
        End Try
    End Sub

End Class
