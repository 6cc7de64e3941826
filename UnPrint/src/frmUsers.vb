''' <summary>
''' Lets the user list, add and delete accounts and change passwords, all kept in the "Users" table
''' of the shared data set rsUs. Each change is saved by writing the whole set to FInfoPath as XML
''' with schema and then passing that file to Crypt for encryption. Toolbar buttons 0 and 1 switch
''' their tags between a browse pair (Add/Del) and an edit pair (Save/Cancel), and
''' ToolBar1_ButtonClick acts on whichever tag is current. Disabling button 3 marks edit mode, which
''' the list's selection handler checks. mUsers, the logged-in name read at load, controls what
''' SetEnabled allows and whose password Save verifies.
''' </summary>
Public Class frmUsers
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The "Users" table, set by LoadUsers when rsUs is not Nothing; every lookup, removal and
    ''' insert in this form goes through it.
    ''' </summary>
    Dim mdt As DataTable
    ''' <summary>
    ''' mUsers comes from the ini key SelUserName at load; vEnab holds the last result of
    ''' SetEnabled.
    ''' </summary>
    Dim mUsers As String, vEnab As Boolean
    ''' <summary>
    ''' Set True by Add and False by SetPassword; on Save it decides whether the duplicate-name
    ''' check runs.
    ''' </summary>
    Dim Chkbutton As Boolean

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
        Try
            ' A failure to load the icon is only logged, so the form still opens.
            Me.Icon = GetIcon()
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    Private Sub frmUsers_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Any failing step is skipped and the next one still runs.
        On Error Resume Next
        ' Must run before SetEnabled, which reads mUsers.
        mUsers = ReadIni("SelUserName", "")
        SetEnabled()
        LoadUsers()
    End Sub
    Private Sub SetButtonEnabled(Enabled As Boolean)
        ToolBarButton1.Enabled = Enabled
        ToolBarButton2.Enabled = Enabled
    End Sub
    Private Sub LoadUsers()
        Dim KeyName As String, i As Integer
        Try
            ' Hiding the confirm controls resets the layout to browse/add mode, because Save
            ' treats their visibility as the sign of password mode.
            labRePw.Visible = False
            txtRePW.Visible = False
            lvUsers.Clear()
            If Not rsUs Is Nothing Then
                mdt = rsUs.Tables("Users")
                If mdt.Rows.Count > 0 Then
                    For i = 0 To mdt.Rows.Count - 1
                        KeyName = CStr(mdt.Rows(i).Item("FKeyName"))
                        lvUsers.Items.Add(New ListViewItem(KeyName, 0))
                    Next
                End If
            End If
            ' Selecting the first item raises SelectedIndexChanged, which copies its name into
            ' txtUser. With no rows, Items(0) throws and the Catch logs and reports it.
            lvUsers.Items(0).Selected = True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "26001", "加载用户出错。", "")
        End Try
    End Sub

    Private Sub ToolBar1_ButtonClick(sender As Object, e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Dim rws() As DataRow, Row As DataRow, RowS() As DataRow
        Try
            ' Buttons 0 and 1 are retagged between modes, so the same button leads to different
            ' cases.
            Select Case CStr(e.Button.Tag)
                Case "Close"
                    Close()
                Case "SetPassword"
                    Chkbutton = False
                    If txtUser.Text = "" Then
                        MsgBox("请选择一个用户", MsgBoxStyle.Information, "提示")
                        Exit Sub
                    End If
                    ' A non-admin can change only their own password: the selected name is
                    ' replaced by mUsers. ADMIN, in any case, keeps the selected name.
                    If UCase(mUsers) <> "ADMIN" Then
                        txtUser.Text = mUsers
                    End If
                    ToolBar1.Buttons(0).Tag = "Save"
                    ToolBar1.Buttons(0).ImageIndex = 2
                    ToolBar1.Buttons(0).Text = "保存"
                    ToolBar1.Buttons(1).Tag = "Cancel"
                    ToolBar1.Buttons(1).ImageIndex = 3
                    ToolBar1.Buttons(1).Text = "取消"
                    SetButtonEnabled(True)
                    Panel1.Enabled = True
                    txtUser.Enabled = False
                    ' Disabling button 3 marks edit mode until Save or Cancel enables it again.
                    ToolBar1.Buttons(3).Enabled = False
                    labRePw.Visible = True
                    txtRePW.Visible = True
                    labPw.Text = "新密码："
                    txtPW.Text = ""
                    txtPassWord.Text = ""
                    txtRePW.Text = ""
                Case "Save"
                    If Trim(txtUser.Text) = "" Then
                        Alert("请输入用户名！")
                        txtUser.Focus()
                        Exit Sub
                    End If
                    If Chkbutton Then
                        If Not rsUs Is Nothing Then
                            ' Single quotes are doubled for the Select filter, e.g. O'Neil becomes
                            ' FKeyName='O''Neil'.
                            rws = mdt.Select("FKeyName='" + Replace(txtUser.Text, "'", "''") + "'")
                            If rws.Length > 0 Then
                                Alert("用户名已存在！")
                                txtUser.Focus()
                                txtUser.SelectAll()
                                Exit Sub
                            End If
                        End If
                    End If
                    ' Both confirm controls are visible only in password mode. There the login
                    ' password must match the logged-in user's stored one and the new one (txtPW)
                    ' its repeat. In add mode the two password boxes must match.
                    If txtRePW.Visible And labRePw.Visible Then
                        ' The check is against the logged-in user mUsers, not txtUser. If mUsers
                        ' has no row, the expected password is "", so an empty entry passes.
                        rws = mdt.Select("FKeyName='" + Replace(mUsers, "'", "''") + "'")
                        If txtPassWord.Text <> If(rws.Length > 0, Decrypt(CStr(rws(0)("FKeyValue")), UsPwdKeys), "") Then
                            Alert("登录密码不对。")
                            txtPassWord.Focus()
                            txtPassWord.SelectAll()
                            Exit Sub
                        End If
                        If txtPW.Text <> txtRePW.Text Then
                            MsgBox("密码不一致", MsgBoxStyle.Information, "提示")
                            txtPW.SelectAll()
                            txtRePW.SelectAll()
                            Exit Sub
                        End If
                    Else
                        ' In add mode txtPassWord and txtPW are the two entries; only txtPW is
                        ' stored.
                        If txtPassWord.Text <> txtPW.Text Then
                            MsgBox("密码不一致", MsgBoxStyle.Information, "提示")
                            txtPassWord.SelectAll()
                            txtPW.SelectAll()
                            Exit Sub
                        End If
                    End If
                    ' Browse mode is restored before the data is written, and SetEnabled again
                    ' disables add and delete for non-admins.
                    ToolBar1.Buttons(3).Enabled = True
                    ToolBar1.Buttons(0).Tag = "Add"
                    ToolBar1.Buttons(0).ImageIndex = 0
                    ToolBar1.Buttons(0).Text = "开户"
                    ToolBar1.Buttons(1).Tag = "Del"
                    ToolBar1.Buttons(1).ImageIndex = 1
                    ToolBar1.Buttons(1).Text = "销户"
                    txtUser.Enabled = True
                    Panel1.Enabled = False
                    SetEnabled()
                    If Not rsUs Is Nothing Then
                        ' An existing row with this name is removed and a new one added, which is
                        ' how a password change replaces the stored value. In add mode, duplicates
                        ' were already rejected above.
                        RowS = mdt.Select("FKeyName='" + Replace(txtUser.Text, "'", "''") + "'")
                        If RowS.Length > 0 Then
                            Row = RowS(0)
                            mdt.Rows.Remove(Row)
                        End If
                        Row = mdt.NewRow
                        Row.BeginEdit()
                        Row("FKeyName") = txtUser.Text
                        Row("FKeyValue") = Encrypt(txtPW.Text, UsPwdKeys)
                        Row.EndEdit()
                        mdt.Rows.Add(Row)
                        ' Commits the pending row changes before the set is written out.
                        rsUs.AcceptChanges()
                        rsUs.WriteXml(FInfoPath, XmlWriteMode.WriteSchema)
                        ' SourceFileName must be set before EncryptFile, which then works on the
                        ' XML just written.
                        Crypt.SourceFileName = FInfoPath
                        Crypt.EncryptFile(InfoKeys)
                    End If
                    ' Rebuilding the list also hides the confirm controls and reselects the first
                    ' user.
                    LoadUsers()
                    labPw.Text = "密码确认："
                Case "Cancel"
                    ToolBar1.Buttons(3).Enabled = True
                    ToolBar1.Buttons(0).Tag = "Add"
                    ToolBar1.Buttons(0).ImageIndex = 0
                    ToolBar1.Buttons(0).Text = "开户"
                    ToolBar1.Buttons(1).Tag = "Del"
                    ToolBar1.Buttons(1).ImageIndex = 1
                    ToolBar1.Buttons(1).Text = "销户"
                    txtUser.Enabled = True
                    ' Nothing was written in edit mode, so clearing the boxes and reloading
                    ' discards the edit.
                    txtUser.Text = ""
                    txtPassWord.Text = ""
                    txtPW.Text = ""
                    txtRePW.Text = ""
                    labPw.Text = "密码确认："
                    Panel1.Enabled = False
                    SetEnabled()
                    LoadUsers()
                Case "Add"
                    ' The confirm controls stay hidden from LoadUsers, so Save uses the duplicate
                    ' check and the two-box comparison.
                    Chkbutton = True
                    txtUser.Text = ""
                    txtPassWord.Text = ""
                    txtPW.Text = ""
                    labPw.Text = "密码确认："
                    Panel1.Enabled = True
                    ToolBar1.Buttons(0).Tag = "Save"
                    ToolBar1.Buttons(0).ImageIndex = 2
                    ToolBar1.Buttons(0).Text = "保存"
                    ToolBar1.Buttons(1).Tag = "Cancel"
                    ToolBar1.Buttons(1).ImageIndex = 3
                    ToolBar1.Buttons(1).Text = "取消"
                    ToolBar1.Buttons(3).Enabled = False
                Case "Del"
                    If Trim(txtUser.Text) = "" Then
                        Exit Sub
                    End If
                    ' The ADMIN account, in any case, can never be deleted.
                    If UCase(txtUser.Text) <> "ADMIN" Then
                        ' Button2 (No) is the default, so pressing Enter cancels the delete.
                        If MessageBox.Show("确定要删除用户 [" + Trim(txtUser.Text) + "] 吗？", "信息提示", _
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                            Exit Sub
                        End If
                        If Not rsUs Is Nothing Then
                            rws = mdt.Select("FKeyName='" + Replace(txtUser.Text, "'", "''") + "'")
                            If rws.Length > 0 Then
                                Row = rws(0)
                                mdt.Rows.Remove(Row)
                                txtUser.Text = ""
                                txtPassWord.Text = ""
                                txtPW.Text = ""
                            End If
                            ' The set is saved and encrypted even when no row matched the name.
                            rsUs.AcceptChanges()
                            rsUs.WriteXml(FInfoPath, XmlWriteMode.WriteSchema)
                            Crypt.SourceFileName = FInfoPath
                            Crypt.EncryptFile(InfoKeys)
                        End If
                    Else
                        MsgBox("不能删除Admin用户", MsgBoxStyle.Information, "提示")
                    End If
                    ' Refreshes the list after a delete or a refusal.
                    LoadUsers()
            End Select
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "26002", "操作失败。", "")
        End Try
    End Sub

    Private Sub lvUsers_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lvUsers.SelectedIndexChanged
        Dim lvI As ListViewItem
        Try
            ' Deselecting also raises this event, with an empty selection, which is ignored.
            If lvUsers.SelectedItems.Count = 0 Then Exit Sub
            ' In edit mode a click only clears the password boxes and leaves txtUser unchanged, so
            ' the account being edited stays the same.
            If Not ToolBar1.Buttons(3).Enabled Then
                txtPW.Text = ""
                txtPassWord.Text = ""
                Exit Sub
            End If
            lvI = lvUsers.SelectedItems(0)
            txtUser.Text = lvI.Text
            txtPassWord.Text = ""
            txtPW.Text = ""
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "26003", "选取用户出错。", "")
        End Try
    End Sub
    Private Sub SetEnabled()
        ' When mUsers is empty it exits before touching the buttons, which keep their state.
        ' Otherwise "Admin" enables buttons 0 and 1 and "clerk" disables both.
        vEnab = True
        If mUsers = "" Then Exit Sub
        If UCase(mUsers) <> "ADMIN" Then
            vEnab = False
        End If
        ToolBar1.Buttons(0).Enabled = vEnab
        ToolBar1.Buttons(1).Enabled = vEnab
    End Sub
    ''' <summary>
    ''' Returns the decrypted stored password for the name in txtUser. It returns "" when the box is
    ''' blank, the name has no row, rsUs is Nothing or an error occurs.
    ''' </summary>
    Private Function GetUsers() As String
        Dim rws() As DataRow
        Try
            GetUsers = ""
            If Trim(txtUser.Text) = "" Then Exit Function
            If Not rsUs Is Nothing Then
                rws = mdt.Select("FKeyName='" + Replace(txtUser.Text, "'", "''") + "'")
                If rws.Length > 0 Then
                    GetUsers = Decrypt(CStr(rws(0)("FKeyValue")), UsPwdKeys)
                End If
            End If
            Exit Function
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            GetUsers = ""
        End Try
    End Function
End Class
