Imports System.IO
Imports System.Reflection
Imports SetSystem

' The jobs of SetSystem, driven in-process on the configuration files that UnPrint ships.
' Modal dialogs are answered by a timer that finds them among the open forms.
Public Class SetSystemJobs

    Private Shared Sub WhenShown(ByVal match As Func(Of Form, Boolean), ByVal answer As Action(Of Form))
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms
                                    If f.Visible AndAlso match(f) Then
                                        tm.Stop()
                                        answer(f)
                                        Exit For
                                    End If
                                Next
                            End Sub
        tm.Start()
    End Sub

    Private Shared Sub CallHandler(ByVal target As Object, ByVal name As String)
        target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, {target, EventArgs.Empty})
    End Sub

    Private Shared Function IniValues(ByVal keyName As String) As String()
        Dim ds As New DataSet
        ds.ReadXml(Common.IniPath, XmlReadMode.ReadSchema)
        Return ds.Tables("Ini").Select("FKeyName='" & keyName & "'").Select(Function(r) CStr(r("FKeyValue"))).ToArray()
    End Function

    <Fact>
    Public Sub ChooseEditionAndScheme()
        Dim f As New frmSelectVer
        f.Show()
        Dim product As TreeNode = f.tree.Nodes(0)
        Assert.Equal({"GL24_1", "GL36_1"}, product.Nodes.Cast(Of TreeNode).Select(Function(n) n.Name).ToArray())
        Assert.Contains("（缺省方案）", f.comboScheme.Items.Cast(Of Object).Select(Function(o) CStr(o)))

        product.Expand()
        f.tree.SelectedNode = product.Nodes("GL24_1")
        f.comboScheme.Text = "（缺省方案）"
        Dim opened As Form = Nothing
        WhenShown(Function(d) TypeOf d Is FrmSQLIni, Sub(d)
                                                        opened = d
                                                        d.DialogResult = DialogResult.Cancel
                                                    End Sub)
        f.btnOk.PerformClick()
        Assert.IsType(Of FrmSQLIni)(opened)
        Assert.Equal("24", Common.g_SoftNameID)
        Assert.Equal("GL24_1", Common.g_VerID)
        Assert.Equal("（缺省方案）", Common.g_SchemeName)
    End Sub

    <Fact>
    Public Sub SaveAndDeleteScheme()
        Dim f As New frmSelectVer
        f.Show()
        f.comboScheme.SelectedIndex = 0
        WhenShown(Function(d) TypeOf d Is FrmSaveQueryScheme, Sub(d)
                                                                  CType(d, FrmSaveQueryScheme).txtSchemeName.Text = "测试方案"
                                                                  CType(d, FrmSaveQueryScheme).btnEnter.PerformClick()
                                                              End Sub)
        f.btnSaveScheme.PerformClick()
        Assert.Contains("测试方案", IniValues("FSetSchemeName"))
        Assert.Contains("测试方案", f.comboScheme.Items.Cast(Of Object).Select(Function(o) CStr(o)))

        f.comboScheme.Text = "测试方案"
        WhenShown(Function(d) d.GetType().Name = "MessageBoxForm", Sub(d) d.DialogResult = DialogResult.Yes)
        f.btnDeleteScheme.PerformClick()
        Assert.DoesNotContain("测试方案", IniValues("FSetSchemeName"))
        Assert.DoesNotContain("测试方案", f.comboScheme.Items.Cast(Of Object).Select(Function(o) CStr(o)))
        f.Close()
    End Sub

    <Fact>
    Public Sub ConfigureSqlServerConnection()
        Common.g_VerID = "GL24_1" : Common.g_SoftNameID = "24"
        Common.g_SoftName = "示例总账【SQL Server】" : Common.g_SchemeName = "（缺省方案）"
        Dim f As New FrmSQLIni
        f.Show()

        ' The server list reaches SQL Server's browser and ends in the code's own message.
        Dim msg As String = Nothing
        WhenShown(Function(d) TypeOf d Is frmMsg, Sub(d)
                                                      msg = CType(d, frmMsg).labErrorNO.Text
                                                      d.Close()
                                                  End Sub)
        CallHandler(f, "cbserver_DropDown")
        Assert.Equal("错误代码：06006", msg)

        ' The connection test reaches the missing host: message 06019, nothing saved.
        f.cbserver.Text = "(local)"
        f.Radsqlserver.Checked = True
        f.txtuser.Text = "sa"
        f.txtpassword.Text = "secret"
        f.txtpassword.Modified = True
        msg = Nothing
        WhenShown(Function(d) TypeOf d Is frmMsg, Sub(d)
                                                      msg = CType(d, frmMsg).labErrorNO.Text
                                                      d.Close()
                                                  End Sub)
        f.btnEnter.PerformClick()
        Assert.Equal("错误代码：06019", msg)
        f.Close()
    End Sub

    <Fact>
    Public Sub SavedConnectionIsWhatUnPrintReads()
        Common.g_VerID = "GL24_1" : Common.g_SoftNameID = "24"
        Common.g_SoftName = "示例总账【SQL Server】" : Common.g_SchemeName = "（缺省方案）"
        Common.ConnSQL.StrServ = "SRV1" : Common.ConnSQL.StrUser = "sa"
        Common.ConnSQL.StrPassword = "pw" : Common.ConnSQL.WinOrSqlSer = True
        Common.WriteSqlServerConnXML()

        ' UNInfo.config as UnPrint's ReadSqlServerConnXML reads it (its ModSysAcc.InfoKeys).
        Dim copy As String = Path.Combine(Path.GetTempPath(), "UNInfo.check.config")
        File.Copy(Common.FInfoPath, copy, True)
        Dim c As New Encrypto("Rijndael")
        c.SourceFileName = copy
        c.DecryptFile("RTHVBxza")
        Dim ds As New DataSet
        ds.ReadXml(copy, XmlReadMode.ReadSchema)
        Dim rows() As DataRow = ds.Tables("SQLServerIni").Select("UserName='Admin' And SoftNameID='GL24_1'")
        Assert.Single(rows)
        Assert.Equal("SRV1", CStr(rows(0)("Server")))
        Assert.True(CBool(rows(0)("Tusted")))
        Assert.Equal({"SRV1"}, IniValues("SQLSrvNameAdminGL24_1"))
        Assert.Contains("GL24_1|24|示例总账【SQL Server】|（缺省方案）", IniValues("SetServerConnect"))
    End Sub

    <Fact>
    Public Sub ConnectionOfUserNamedWithApostropheIsSavedAndRead()
        Common.g_VerID = "GL24_1" : Common.g_SoftNameID = "24"
        Common.g_SoftName = "示例总账【SQL Server】" : Common.g_SchemeName = "（缺省方案）"
        Dim before As String = Common.ReadIni("SelUserName", "")
        Dim msg As String = Nothing
        Dim answer As Action(Of Form) = Nothing
        answer = Sub(d)
                     If msg Is Nothing Then msg = CType(d, frmMsg).labErrorNO.Text
                     d.Close()
                     WhenShown(Function(m) TypeOf m Is frmMsg, answer)
                 End Sub
        WhenShown(Function(d) TypeOf d Is frmMsg, answer)
        Try
            Common.WriteIni("SelUserName", "O'Neil")
            Common.ConnSQL.StrServ = "SRV2" : Common.ConnSQL.StrUser = "sa"
            Common.ConnSQL.StrPassword = "pw" : Common.ConnSQL.WinOrSqlSer = True
            Common.WriteSqlServerConnXML()
            Common.ConnSQL.StrServ = ""
            Assert.True(Common.ReadSqlServerConnXML())
            Assert.Equal("SRV2", Common.ConnSQL.StrServ)
            Assert.Null(msg)
        Finally
            Common.WriteIni("SelUserName", before)
        End Try
    End Sub

    <Fact>
    Public Sub EncryptedFileComesBackByteForByte()
        Dim file As String = Path.Combine(Path.GetTempPath(), "bytes.check.config")
        Dim bytes() As Byte = Enumerable.Range(0, 256).Select(Function(i) CByte(i)).ToArray()
        IO.File.WriteAllBytes(file, bytes)
        Dim c As New Encrypto("Rijndael")
        c.SourceFileName = file
        c.EncryptFile("RTHVBxza")
        Assert.NotEqual(bytes, IO.File.ReadAllBytes(file))
        c.DecryptFile("RTHVBxza")
        Assert.Equal(bytes, IO.File.ReadAllBytes(file))
    End Sub

    <Fact>
    Public Sub SystemConnectionReachesMissingHost()
        Common.g_VerID = "GL36_1" : Common.g_SoftNameID = "36"
        Dim f As New FrmsSysCnn
        f.Show()
        f.cbserver.Text = "(local)"
        f.txtdbname.Text = "GLSystem"
        f.txtuser.Text = "sa"
        Dim shown As Boolean = False
        WhenShown(Function(d) d.GetType().Name = "MessageBoxForm", Sub(d)
                                                                       shown = True
                                                                       d.DialogResult = DialogResult.OK
                                                                   End Sub)
        f.btnEnter.PerformClick()
        Assert.True(shown)
        Assert.Empty(IniValues("SQLSrvNameInfo2AdminGL36_1"))
        f.Close()
    End Sub
End Class
