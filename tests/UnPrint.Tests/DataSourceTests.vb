Imports System.IO
Imports System.Reflection
Imports UnPrint

' Each data-source job through the program's own code, up to the host this machine lacks.
Public Class DataSourceTests
    Implements IDisposable

    Private ReadOnly savedIni As String = IniPath

    Public Sub New()
        IniPath = Path.GetTempFileName()
        File.Copy(savedIni, IniPath, True)
        WriteIni("SelUserName", "admin")
        ConnSQL = New ConnSQLInfo
        PubModel.gMainform = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(IniPath)
        IniPath = savedIni
    End Sub

    ' The Access path dialog stores the folder under the key CallGetDataBaseFrm reads next.
    <Fact> Public Sub FPathHandsOnTheLedgerFolder()
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "j9ledger")).FullName
        File.WriteAllText(Path.Combine(folder, "ZT001.MDB"), "")
        g_SoftNameID = "GL27_4" : g_SoftTag = 27 : g_SIniKeyName = "A9CWXTbzPath"
        Using f As New FrmFPath
            f.Show()
            f.cbaccfile.Text = folder
            Assert.Empty(Dialogs.Run(Sub() f.btnEnter.PerformClick()))
            Assert.Equal(DialogResult.OK, f.DialogResult)
        End Using
        Assert.Equal(folder, ReadIni(g_SIniKeyName))
    End Sub

    ' A SQL Server login typed in FrmSQLIni reaches SQL-DMO and ends in the program's message, the dialog still open.
    <Fact> Public Sub SqlLoginEndsInProgramMessage()
        g_SoftNameID = "GL24_1" : g_SoftTag = 24
        Using f As New FrmSQLIni
            f.Show()
            f.Radsqlserver.Checked = True
            ' "np:(local)" fails at once under Mono; a TCP address waits out SqlClient's 15 s timeout.
            f.cbserver.Text = "np:(local)" : f.txtuser.Text = "sa" : f.txtpassword.Text = "pw" : f.txtpassword.Modified = True
            Dim seen As List(Of String) = Dialogs.Run(Sub() f.btnEnter.PerformClick())
            Assert.Contains("06019", seen.Single())
            Assert.Equal(DialogResult.None, f.DialogResult)
            Assert.Equal("sa", ConnSQL.StrUser)
        End Using
    End Sub

    ' An Oracle source goes on to the conversion, not to a SQL Server test login; the conversion stops at Jet and ends in the program's message.
    <Fact> Public Sub OracleGetDataSkipsSqlServerCheck()
        g_SoftNameID = "GL30_7" : g_SoftTag = 30 : gChangeZT.ChangeZTdb = "ORA1"
        Using f As New FrmSQLG
            Dim seen As List(Of String) = Dialogs.Run(Sub() Raise(f.dgData, "OnDoubleClick", EventArgs.Empty))
            Assert.DoesNotContain(seen, Function(s) s.Contains("无法打开登录所请求的数据库"))
            Assert.Contains(seen, Function(s) s.Contains("取数未完成。"))
        End Using
    End Sub

    ' The package the conversion builds from the configured queries: source connection, pump tasks, cashier steps.
    <Fact> Public Sub ConversionBuildsPackageFromConfiguration()
        CheckSysFiles()
        Dim row As DataRow = dtSoftSql.Rows(0)
        Dim sql As ValueType = New strGetDataSQL
        For Each fi As FieldInfo In GetType(strGetDataSQL).GetFields()
            fi.SetValue(sql, CStr(row(fi.Name)))
        Next
        g_GetDataSQL = CType(sql, strGetDataSQL)
        ConnOra = New ConnOracleInfo With {.StrSvr = "oraHost", .StrPort = "1521", .StrDB = "ORCL"}
        oPackage = New DTS.Package2Class
        Assert.True(mCallCopyDataBase(DataBaseType.Oracle))
        Assert.Equal(7, oPackage.Connections.Single().ID)
        Assert.Contains("HOST=oraHost", oPackage.Connections(0).DataSource)
        Assert.Equal(16, oPackage.Tasks.Count)
        For Each t As DTS.Task In oPackage.Tasks
            Dim pump As DTS.DataPumpTask = CType(t.CustomTask, DTS.DataPumpTask)
            Assert.Equal(7, pump.SourceConnectionID)
            Assert.Equal(CStr(row(pump.DestinationObjectName)), pump.SourceSQLStatement)
        Next
        Assert.Equal({"Ccn_Balance", "Ccn_Account", "Ccn_xj_yhrjz"}, oPackage.Steps.Select(Function(s) s.Name))
    End Sub

    ' A copy step that fails (here every step: DTS is not here) makes the balance extraction report failure after its message.
    <Fact> Public Sub FailedCopyStepIsReportedAsFailure()
        CheckSysFiles()
        _gdbPath = New strdbpath With {._mdbpath = Path.Combine(Path.GetTempPath(), "bak1.UPD")}
        Dim ok As Boolean = True
        Dim seen As List(Of String) = Dialogs.Run(Sub() ok = GetMdbBalance())
        Assert.Contains("04001", seen.Single())
        Assert.False(ok)
    End Sub

    ' FrmValPw hands on the backup password; stored as BackUpDataBase does, it opens as OpenBackUpData reads it.
    <Fact> Public Sub BackupPasswordRoundTrip()
        Using f As New FrmValPw
            f.Show()
            f.txtPassWord.Text = "p1" : f.txtPW.Text = "p1"
            Assert.Empty(Dialogs.Run(Sub() f.btnEnter.PerformClick()))
        End Using
        Dim stored As String = New clsEncrypt(GLApp.PwEncryptKey).EncryptData(GLApp.BPw)
        Using f As New FrmValPw
            f.txtPassWord.Visible = False
            f.Show()
            f.txtOpenPw.Text = "p1"
            Assert.Empty(Dialogs.Run(Sub() f.btnEnter.PerformClick()))
        End Using
        Assert.Equal(GLApp.OPw, New clsEncrypt(GLApp.PwEncryptKey).DecryptData(stored))
    End Sub

    ' Closing the source from the System panel leaves its open-a-backup tile usable.
    <Fact> Public Sub PanelCloseKeepsOpenBackupTile()
        CheckSysFiles()
        Dim main As New frmMain
        PubModel.gMainform = main
        main.Show()
        DataSourceOpened = True
        Dim panel As SystemConfig = PubModel.MainUI.eFSystem
        Dim seen As List(Of String) = Dialogs.Run(Sub() Raise(panel.CloseDS.ptb, "OnClick", EventArgs.Empty),
                                                  Sub(d) d.DialogResult = DialogResult.Yes)
        Assert.Single(seen)
        Assert.False(DataSourceOpened)
        Assert.False(panel.CloseDS.Enabled)
        Assert.True(panel.OpenBakMdb.Enabled)
        Dialogs.Run(Sub() main.Close())
        PubModel.gMainform = Nothing : PubModel.MainUI = Nothing
    End Sub
End Class
