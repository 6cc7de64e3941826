Imports System.IO
Imports System.Reflection
Imports UnPrint

' The jobs from the program's start, each through the program's own code, on copies of the writable configuration.
Public Class StartTests
    Implements IDisposable

    ''' <summary>
    ''' Holds the four configuration paths as they were before the constructor runs, because field
    ''' initializers run before the body of New; Dispose restores them from here in the same order.
    ''' </summary>
    Private ReadOnly saved() As String = {FInfoPath, FConnPath, FSIniPath, IniPath}
    ''' <summary>
    ''' A separate temporary folder per test instance: the GUID in "N" format is 32 hex digits
    ''' without hyphens, so instances running side by side never share copies.
    ''' </summary>
    Private ReadOnly work As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "start" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub New()
        ' Each global path now points at a copy inside work, so anything the program writes during
        ' a test changes only the copies.
        FInfoPath = Copy(saved(0)) : FConnPath = Copy(saved(1)) : FSIniPath = Copy(saved(2)) : IniPath = Copy(saved(3))
        ' Comes after the redirect, so Admin is selected in the copied configuration before the
        ' first Restart.
        WriteIni("SelUserName", "Admin")
        Restart()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Restores the paths before the folder is deleted, so nothing later still points into
        ' work.
        FInfoPath = saved(0) : FConnPath = saved(1) : FSIniPath = saved(2) : IniPath = saved(3)
        Directory.Delete(work, True)
        ' Clears the shared form references so a later test does not find this test's closed main
        ' form.
        gMainform = Nothing
        MainUI = Nothing
    End Sub

    Private Function Copy(ByVal file As String) As String
        ' The backslash is turned into a slash first so GetFileName also splits Windows-style
        ' paths under Mono, e.g. "C:\cfg\a.ini" gives "a.ini"; two sources with the same file name
        ' would collide, and File.Copy throws because it does not overwrite.
        Dim target As String = Path.Combine(work, Path.GetFileName(file.Replace("\", "/")))
        System.IO.File.Copy(file, target)
        Return target
    End Function

    ' What a restart reads: the start-up check (mdlMain.CheckSysFiles) on a fresh user set.
    Private Shared Sub Restart()
        ' A new, empty DataSet replaces the user set, so every user the check loads comes from the
        ' copied files, not from an earlier test's memory.
        rsUs = New DataSet
        CheckSysFiles()
    End Sub

    Private Shared Sub Press(ByVal f As frmUsers, ByVal tag As String)
        ' First throws if no button carries the tag; CStr turns a missing tag into an empty
        ' string, which matches nothing.
        Dim button As ToolBarButton = f.ToolBar1.Buttons.Cast(Of ToolBarButton)().First(Function(b) CStr(b.Tag) = tag)
        ' Going through OnButtonClick runs the toolbar's ButtonClick handlers just as a real click
        ' does.
        Raise(f.ToolBar1, "OnButtonClick", New ToolBarButtonClickEventArgs(button))
    End Sub

    Private Shared Function Login(ByVal f As frmStart, ByVal user As String, ByVal password As String) As Boolean
        f.cmbUser.SelectedItem = user
        f.txtPassword.Text = password
        Raise(f.btnOK, "OnClick", EventArgs.Empty)
        ' Login counts as successful only when the click closed the form with OK; a refused
        ' password leaves the result unchanged.
        Return f.DialogResult = DialogResult.OK
    End Function

    Private Shared Sub InUsers(ByVal user As String, ByVal steps As Action(Of frmUsers))
        WriteIni("SelUserName", user)
        Using f As New frmUsers
            f.Show()
            ' Every dialog is answered Yes, and the only message allowed is the delete
            ' confirmation; any other recorded dialog makes the list non-empty and fails the test.
            Assert.Empty(Dialogs.Run(Sub() steps(f), Sub(d) d.DialogResult = DialogResult.Yes).Where(Function(s) Not s.Contains("确定要删除用户")))
        End Using
    End Sub

    ' mdlMain.Main shows the login buttons (hover changes Cancel's picture), refuses a wrong password, logs Admin in, shows the menus built from the configuration, and
    ' ends on System > Exit as the menu shows it (under Mono a copy beside the maximized main panel).
    <Fact> Public Sub MainLogsInAndExits()
        ' These are set inside the dialog callback, which runs while Main is still on the stack,
        ' and are checked after it returns.
        Dim loginEnabled, buttonsShown As Boolean, dataSources As New List(Of String)
        Dim seen As List(Of String) = Dialogs.Run(AddressOf mdlMain.Main,
            Sub(d)
                If TypeOf d Is frmStart Then
                    loginEnabled = d.Enabled
                    ' Cancel's picture is kept before the hover so the next lines can compare
                    ' references.
                    Dim start As frmStart = DirectCast(d, frmStart), cancel As Image = start.btnCancel.Image
                    Raise(start.btnCancel, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 1, 1, 0))
                    ' IsNot compares references, so the hover must have assigned a different Image
                    ' object, not just left the old one in place.
                    buttonsShown = start.btnOK.Image IsNot Nothing AndAlso cancel IsNot Nothing AndAlso start.btnCancel.Image IsNot cancel
                    ' The wrong password must fail and record its message; only then does the
                    ' correct one log in, otherwise the message check below fails.
                    If Not Login(DirectCast(d, frmStart), "Admin", "wrong") Then Login(DirectCast(d, frmStart), "Admin", "admin")
                ElseIf TypeOf d Is frmMain Then
                    Dim main As frmMain = DirectCast(d, frmMain)
                    ' Each series under DataSource contributes one "series/item" entry per child
                    ' item, e.g. "示例财务软件/示例总账【SQL Server】".
                    For Each series As MenuItem In main.MenuItems.Item("DataSource").MenuItems
                        dataSources.AddRange(series.MenuItems.Cast(Of MenuItem)().Select(Function(m) series.Text & "/" & m.Text))
                    Next
                    ' ActiveMenu is the menu the form actually displays, which need not be the
                    ' same object as main.Menu.
                    Dim shown As Menu = CType(GetType(Form).GetProperty("ActiveMenu", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main), Menu)
                    ' Searches one level below each top-level menu; First throws if no item has
                    ' the exit text.
                    shown.MenuItems.Cast(Of MenuItem)().SelectMany(Function(m) m.MenuItems.Cast(Of MenuItem)()).First(Function(m) m.Text = "退出系统(&E)").PerformClick()
                Else
                    ' Every other dialog, including the exit confirmation, is answered Yes.
                    d.DialogResult = DialogResult.Yes
                End If
            End Sub)
        Assert.True(loginEnabled)
        Assert.True(buttonsShown)
        Assert.Contains(seen, Function(s) s.Contains("密码错误"))
        Assert.Contains("示例财务软件/示例总账【SQL Server】", dataSources)
        ' One data source item is expected for each row of dtSoftVer.
        Assert.Equal(dtSoftVer.Rows.Count, dataSources.Count)
        Assert.Contains(seen, Function(s) s.Contains("是否确认退出"))
        Assert.DoesNotContain(seen, Function(s) s.Contains("15004"))
        Assert.False(gMainform.Visible)
    End Sub

    ' Admin adds a user, the user changes his own password, Admin resets it with Admin's own login password, the reset is read back
    ' after a restart, Admin deletes the user.
    <Fact> Public Sub UserManagementSurvivesRestart()
        InUsers("Admin", Sub(f)
                             Press(f, "Add")
                             f.txtUser.Text = "bob" : f.txtPassWord.Text = "pw1" : f.txtPW.Text = "pw1"
                             Press(f, "Save")
                         End Sub)
        InUsers("bob", Sub(f)
                           Press(f, "SetPassword")
                           f.txtPassWord.Text = "pw1" : f.txtPW.Text = "pw2" : f.txtRePW.Text = "pw2"
                           Press(f, "Save")
                       End Sub)
        InUsers("Admin", Sub(f)
                             f.lvUsers.FindItemWithText("bob").Selected = True
                             Press(f, "SetPassword")
                             f.txtPassWord.Text = "admin" : f.txtPW.Text = "pw3" : f.txtRePW.Text = "pw3"
                             Press(f, "Save")
                         End Sub)
        ' The restart reloads users from the files, so the reset password must have been written
        ' there, not only kept in memory.
        Restart()
        Dim results As New List(Of Boolean)
        Using f As New frmStart
            f.Readied = True
            ' Single requires exactly one dialog: the refusal of the old password pw2, while pw3
            ' logs in silently.
            Assert.Contains("密码错误", Dialogs.Run(Sub() results.AddRange({Login(f, "bob", "pw2"), Login(f, "bob", "pw3")})).Single())
        End Using
        ' Results keep the order of the two attempts: pw2 refused, pw3 accepted.
        Assert.Equal("False,True", String.Join(",", results))
        InUsers("Admin", Sub(f)
                             f.lvUsers.FindItemWithText("bob").Selected = True
                             Press(f, "Del")
                         End Sub)
        Restart()
        ' After a second restart, no loaded row may still carry bob's name.
        Assert.Empty(rsUs.Tables("Users").Select("FKeyName='bob'"))
    End Sub

    ' System > Log in again, as another user, closes the open source and shows the new user.
    <Fact> Public Sub ChangeUserLogsInAnotherUser()
        ' Bob is added only to the in-memory user table, in column order name then encrypted
        ' password.
        rsUs.Tables("Users").Rows.Add("bob", Encrypt("pw", UsPwdKeys))
        Using main As New frmMain
            gMainform = main
            main.Show()
            ' Marks a source as open so the test can see the user change close it.
            DataSourceOpened = True
            ' The login dialog that ChangeUser opens is answered by logging bob in.
            Dialogs.Run(Sub() main.MenuItems.Item("ChangeUser").PerformClick(), Sub(d) Login(DirectCast(d, frmStart), "bob", "pw"))
            Assert.Equal("bob", main.sbUsers.Text)
            Assert.Equal("bob", ReadIni("SelUserName"))
            Assert.False(DataSourceOpened)
            Dialogs.Run(Sub() main.Close(), Sub(d) d.DialogResult = DialogResult.Yes)
        End Using
    End Sub

    ' Clearing the connection information of a user other than Admin removes his rows and the keys ModSysAcc wrote
    ' for each of his sources (key = prefix & user & SoftNameID), and leaves Admin's.
    <Fact> Public Sub ClearConnInfoRemovesOwnRowsAndKeys()
        ConnSQL = New ConnSQLInfo With {.StrServ = "srv", .StrUser = "sa", .StrPassword = "", .StrDB = "db"}
        ' Each entry is "user source"; writing under each combination gives bob two sources and
        ' Admin one.
        For Each userSource As String In {"Admin GL24_1", "bob GL24_1", "bob GL36_1"}
            WriteIni("SelUserName", userSource.Split(" "c)(0))
            g_SoftNameID = userSource.Split(" "c)(1)
            WriteSqlServerConnXML() : WriteSqlServerConnInfo() : WriteSIniInfo()
        Next
        ' The key is prefix, user and source joined, here "SQLSrvNameInfo2" & "bob" & "GL36_1".
        Assert.Equal("srv", ReadIni("SQLSrvNameInfo2bobGL36_1"))
        Using main As New frmMain
            ' Exactly two dialogs are expected, each answered Yes.
            Assert.Equal(2, Dialogs.Run(Sub() main.MenuItems.Item("ClearConnInfo").PerformClick(), Sub(d) d.DialogResult = DialogResult.Yes).Count)
        End Using
        For Each prefix As String In {"SQLSrvName", "SQLSrvNameInfo", "SQLSrvNameInfo2"}
            ' The concatenation is empty only if both of bob's keys are gone.
            Assert.Equal("", ReadIni(prefix & "bobGL24_1") & ReadIni(prefix & "bobGL36_1"))
            Assert.Equal("srv", ReadIni(prefix & "AdminGL24_1"))
        Next
        g_SoftNameID = "GL36_1"
        ' SelUserName is still bob from the last loop pass; Or (not OrElse) evaluates all three
        ' reads, and the result is False only if every one fails.
        Assert.False(ReadSqlServerConnXML() Or ReadSqlServerConnInfo() Or ReadSIniInfo())
        WriteIni("SelUserName", "Admin") : g_SoftNameID = "GL24_1"
        ' And (not AndAlso) also runs all three reads, so each must succeed for Admin.
        Assert.True(ReadSqlServerConnXML() And ReadSqlServerConnInfo() And ReadSIniInfo())
    End Sub

    ' Help > About, the manual (help.chm is not shipped: the program's own message), Register (no licence: refused state).
    <Fact> Public Sub HelpMenuShowsAboutManualAndLicenceState()
        Dim status As String = "", canRegister As Boolean
        Using main As New frmMain
            Dim seen As List(Of String) = Dialogs.Run(
                Sub()
                    ' The three items are clicked in order, so the records come back in the same
                    ' order.
                    For Each item As String In {"About", "HelpDoc", "Regist"}
                        main.MenuItems.Item(item).PerformClick()
                    Next
                End Sub,
                Sub(d)
                    If TypeOf d Is frmReg Then status = DirectCast(d, frmReg).labStatus.Text : canRegister = DirectCast(d, frmReg).btnCommonReg.Visible
                End Sub)
            ' The title is the part of each record before its first "|".
            Assert.Equal("关于,信息提示,软件注册", String.Join(",", seen.Select(Function(s) s.Split("|"c)(0))))
            ' The second record belongs to HelpDoc.
            Assert.Contains("帮助文件丢失", seen(1))
        End Using
        Assert.False(File.Exists(mdlReg.licFile()))
        Assert.Equal("未授权", status)
        Assert.True(canRegister)
    End Sub

    ' Every panel of the main screen shows; the calculator tile ends quietly (no calculator here), each Internet tile
    ' ends in the program's own connection message without opening anything.
    <Fact> Public Sub MainPanelsShowAndToolTilesEndInProgramHandling()
        Using main As New frmMain
            gMainform = main
            main.Show()
            ' Keys are the imgBtns item keys used to select each panel.
            Dim panels As New Dictionary(Of String, Control) From {{"Voucher", MainUI.eFVoucher}, {"Ledger", MainUI.Controls.OfType(Of sLedger)().Single()},
                {"CLLeg", MainUI.Controls.OfType(Of sCLLeg)().Single()}, {"System", MainUI.eFSystem}, {"OnLineApp", MainUI.Controls.OfType(Of OnLineApps)().Single()}}
            For Each panel As KeyValuePair(Of String, Control) In panels
                ' Selecting a panel must not open any dialog.
                Assert.Empty(Dialogs.Run(Sub() MainUI.imgBtns.Selected = MainUI.imgBtns.Item(panel.Key)))
                Assert.True(panel.Value.Visible, panel.Key)
            Next
            ' Tiles keep the order of the panel's control collection, with the calculator first.
            Dim tiles As List(Of SetSystemConfig) = panels("OnLineApp").Controls.OfType(Of SetSystemConfig)().ToList()
            Assert.Equal("系统计算器", tiles(0).ConfigName.Text)
            Assert.Empty(Dialogs.Run(Sub() Raise(tiles(0).ConfigName, "OnClick", EventArgs.Empty)))
            ' ToList gives the remaining tiles as a List, which provides ForEach.
            Dim seen As List(Of String) = Dialogs.Run(Sub() tiles.Skip(1).ToList().ForEach(Sub(t) Raise(t.ConfigName, "OnClick", EventArgs.Empty)))
            ' One connection message is expected for each of the six remaining tiles.
            Assert.Equal(6, seen.Count)
            Assert.All(seen, Sub(s) Assert.Contains("44003", s))
            Dialogs.Run(Sub() main.Close(), Sub(d) d.DialogResult = DialogResult.Yes)
        End Using
    End Sub
End Class
