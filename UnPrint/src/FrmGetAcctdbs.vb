' Lists backup account-set database files (*.UPD) from a configured folder, checks that each one's
' version matches the template database, and copies each file's AcctPeriod and SystemAcc rows into
' numbered tables on the main connection oOlecon. OpenBackUpData fills ListView with file names.
' GetBakDBBal copies up to 19 of those paths into the ModDTS._gdbPath slots and runs GetDTSAccess
' on a worker thread, keeping the UI responsive until that thread stops. GetDTSAccess calls
' mgetAcctPeriod once per filled slot, in slot order, then GetMdbBalance. mgetAcctPeriod reopens
' the shared _olecnn field for each file, and mSelectRecord reads through it, so that connection
' must be open before any query.
Imports System.IO
Imports System.Threading
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Public Class FrmGetAcctdbs
    Inherits System.Windows.Forms.Form

#Region ""
    ''' <summary>
    ''' Folder read from the "OpenMDBPath" setting by OpenBackUpData; every backup file path is
    ''' built as this folder, a backslash and a list item's text.
    ''' </summary>
    Dim _dbPaths As String = ""

    ''' <summary>
    ''' Connection to the backup file being read; mgetAcctPeriod points it at each file in turn, and
    ''' mSelectRecord queries through it.
    ''' </summary>
    Dim _olecnn As OleDbConnection        '连接

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' A failure to load the icon is only logged, so the form still opens.
        Try
            Icon = PubModel.GetIcon()
        Catch vbe As System.Exception
            WriteErrorLogs(vbe.ToString)
        End Try
    End Sub

    Private Sub ToolBar_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar.ButtonClick
        Try
            ' The action is chosen by the button's Tag string, not by its caption.
            Dim sTitle As String = e.Button.Tag.ToString
            Select Case sTitle
                Case "OpenAcct"
                    ' The list is reloaded only when the open dialog returns OK; any other result
                    ' leaves the list as it is.
                    Dim vfrmOpendb As New FrmOpenDB
                    If vfrmOpendb.ShowDialog = DialogResult.OK Then
                        Call OpenBackUpData()
                        Exit Sub
                    Else
                        Exit Sub
                    End If

                Case "get"
                    ' With nothing listed there is nothing to extract, so the click does nothing.
                    If ListView.Items.Count = 0 Then
                        Exit Sub
                    End If
                    Call GetBakDBBal()

                Case "Exit"
                    DialogResult = DialogResult.Cancel
                    Me.Close()
            End Select
        Catch vbe As System.Exception
            WriteErrorLogs(vbe.ToString)
            ' The error message includes the clicked button's caption, so the user can tell which
            ' action failed.
            MsgShow(vbe, "09002", e.Button.Text & "错误！", "")
        End Try
    End Sub
    Private Sub OpenBackUpData()
        Try
            ' An empty setting returns before the list is cleared, so any existing items stay
            ' visible.
            _dbPaths = ModSysAcc.ReadIni("OpenMDBPath", "")
            If _dbPaths = "" Then
                Exit Sub
            End If
            Dim _da As String = ""
            Dim sdirstr As New IO.DirectoryInfo(_dbPaths)
            If ListView.Items.Count > 0 Then
                ListView.Items.Clear()
            End If
            ' Only files directly in the folder with the .UPD extension are found; subfolders are
            ' not searched.
            Dim filetystr As IO.FileInfo() = sdirstr.GetFiles("*.UPD")
            If filetystr.Length = 0 Then
                Alert("没有找到备份账套(*.UPD)数据库文件。")
            Else
                For Each dbName As FileInfo In filetystr
                    _da = _dbPaths & "\" & dbName.Name
                    '***判断账套数据库版本号
                    If JudgeVerTable(_da, "TemplateVer") = False Then
                        Return
                    End If
                    ' Each file's version value must equal the template database's at
                    ' ModSetVal.dbTFilePath; on the first mismatch the scan stops and earlier
                    ' matching files remain listed.
                    If getVerValue(_da) <> getVerValue(ModSetVal.dbTFilePath) Then
                        MessageBox.Show("打开数据源失败；" & VbCrLf & VbCrLf & "程序与备份数据源版本不相同，请重新取数。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    Dim Lv As New ListViewItem(dbName.Name)
                    ListView.Items.Add(Lv)
                Next
            End If
        Catch vbe As System.Exception
            WriteErrorLogs(vbe.ToString)
            MsgShow(vbe, "09003", "", "")
        End Try
    End Sub

    '提取数据
    Private Sub GetBakDBBal()

        Try
            ' Only 19 path slots exist (_mdbpath plus _mdbpath1 to _mdbpath18), so with 20 or more
            ' files the method returns without extracting anything.
            If Me.ListView.Items.Count > 19 Then
                Exit Sub
            End If
            ' Item 0 always fills the base slot; getpath fills the rest.
            ModDTS._gdbPath._mdbpath = _dbPaths & "\" & ListView.Items.Item(0).Text
            Call getpath()
            Me.Cursor = Cursors.WaitCursor
            Me.ToolBar.Enabled = False
            Me.ProgressBar.Visible = True
            PubModel.SetMsgString("正在提取,请稍候...")
            DTSProgressInfo.InitProgressInfo(Me.ProgressBar)
            ' The list is disabled here on the UI thread; GetDTSAccess runs on the worker thread
            ' and shows its messages on the UI thread through Invoke.
            Me.ListView.Enabled = False
            ' The copy runs on a worker thread while this loop polls its state every 50 ms, and
            ' DoEvents keeps the form painting and the status text updating; the disabled toolbar
            ' and list stop a second run from starting meanwhile.
            Dim td1 As New System.Threading.Thread(AddressOf GetDTSAccess)
            td1.Start()
            Do While td1.ThreadState <> System.Threading.ThreadState.Stopped
                ' The status bar shows progress text only while the progress info has not reached
                ' Success.
                If DTSProgressInfo.Status <> ProgressInfoStatus.Success Then
                    PubModel.SetMsgString(DTSProgressInfo.getTextInfo("正在取数"))
                End If
                Application.DoEvents()
                System.Threading.Thread.Sleep(50)
            Loop

            ' The progress bar is detached before the form closes, so later progress updates no
            ' longer reach it.
            DTSProgressInfo.InitProgressInfo(Nothing)
            Call PubModel.SetMsgString("")
            Me.ToolBar.Enabled = True
            ' This alert and the close follow whenever the worker thread stops; failures have
            ' already been reported from the worker by then.
            Call ModSysAcc.Alert("提取数据完毕。")
            Me.Cursor = Cursors.Default
            Me.Close()

        Catch vbe As System.Exception
            ' Exceptions here are only logged; the user sees no message.
            WriteErrorLogs(vbe.ToString)

        End Try

    End Sub
    '获取路径
    Private Sub getpath()
        ' Each slot 1 to 18 reads the item at the same index; a missing item throws and leaves the
        ' slot empty, so GetDTSAccess skips it. With 3 files, slots 1 and 2 get paths and slots 3
        ' to 18 are set to "", which also clears values left from an earlier run.
        Try
            ModDTS._gdbPath._mdbpath1 = _dbPaths & "\" & ListView.Items.Item(1).Text
        Catch ex As Exception
            ModDTS._gdbPath._mdbpath1 = ""
        End Try
        Try
            ModDTS._gdbPath._mdbpath2 = _dbPaths & "\" & ListView.Items.Item(2).Text
        Catch ex As Exception
            ModDTS._gdbPath._mdbpath2 = ""
        End Try
        Try
            ModDTS._gdbPath._mdbpath3 = _dbPaths & "\" & ListView.Items.Item(3).Text
        Catch ex As Exception
            ModDTS._gdbPath._mdbpath3 = ""
        End Try
        Try
            ModDTS._gdbPath._mdbpath4 = _dbPaths & "\" & ListView.Items.Item(4).Text
        Catch ex As Exception
            ModDTS._gdbPath._mdbpath4 = ""
        End Try
        Try
            ModDTS._gdbPath._mdbpath5 = _dbPaths & "\" & ListView.Items.Item(5).Text
        Catch ex As Exception
            ModDTS._gdbPath._mdbpath5 = ""
        End Try
        Try
            ModDTS._gdbPath._mdbpath6 = _dbPaths & "\" & ListView.Items.Item(6).Text
        Catch ex As Exception
            ModDTS._gdbPath._mdbpath6 = ""
        End Try
        Try
            ModDTS._gdbPath._mdbpath7 = _dbPaths & "\" & ListView.Items.Item(7).Text
        Catch ex As Exception
            ModDTS._gdbPath._mdbpath7 = ""
        End Try
        Try
            ModDTS._gdbPath._mdbpath8 = _dbPaths & "\" & ListView.Items.Item(8).Text
        Catch ex As Exception
            ModDTS._gdbPath._mdbpath8 = ""
        End Try
        Try
            ModDTS._gdbPath._mdbpath9 = _dbPaths & "\" & ListView.Items.Item(9).Text
        Catch ex As Exception
            ModDTS._gdbPath._mdbpath9 = ""
        End Try
        Try
            ModDTS._gdbPath._mdbpath10 = _dbPaths & "\" & ListView.Items.Item(10).Text
        Catch ex As Exception
            ModDTS._gdbPath._mdbpath10 = ""
        End Try
        Try
            ModDTS._gdbPath._mdbpath11 = _dbPaths & "\" & ListView.Items.Item(11).Text
        Catch ex As Exception
            ModDTS._gdbPath._mdbpath11 = ""
        End Try
        Try
            ModDTS._gdbPath._mdbpath12 = _dbPaths & "\" & ListView.Items.Item(12).Text
        Catch ex As Exception
            ModDTS._gdbPath._mdbpath12 = ""
        End Try
        Try
            ModDTS._gdbPath._mdbpath13 = _dbPaths & "\" & ListView.Items.Item(13).Text
        Catch ex As Exception
            ModDTS._gdbPath._mdbpath13 = ""
        End Try
        Try
            ModDTS._gdbPath._mdbpath14 = _dbPaths & "\" & ListView.Items.Item(14).Text
        Catch ex As Exception
            ModDTS._gdbPath._mdbpath14 = ""
        End Try
        Try
            ModDTS._gdbPath._mdbpath15 = _dbPaths & "\" & ListView.Items.Item(15).Text
        Catch ex As Exception
            ModDTS._gdbPath._mdbpath15 = ""
        End Try
        Try
            ModDTS._gdbPath._mdbpath16 = _dbPaths & "\" & ListView.Items.Item(16).Text
        Catch ex As Exception
            ModDTS._gdbPath._mdbpath16 = ""
        End Try
        Try
            ModDTS._gdbPath._mdbpath17 = _dbPaths & "\" & ListView.Items.Item(17).Text
        Catch ex As Exception
            ModDTS._gdbPath._mdbpath17 = ""
        End Try
        Try
            ModDTS._gdbPath._mdbpath18 = _dbPaths & "\" & ListView.Items.Item(18).Text
        Catch ex As Exception
            ModDTS._gdbPath._mdbpath18 = ""
        End Try

    End Sub
    '实现SQL语句查询，返回Dataset
    Private Function mSelectRecord(ByVal selectCommand As String) As DataSet
        ' Runs the query on _olecnn, which the caller must already have opened; on any error it
        ' shows message 03007 and returns Nothing, which callers treat as failure.
        Try
            Dim oleadpt As OleDbDataAdapter   '数据适配器，
            Dim ds As DataSet    '数据集，
            Dim ssSQL As OleDbCommand

            ssSQL = New OleDbCommand
            With ssSQL
                .Connection = _olecnn
                .CommandText = selectCommand
                .CommandType = CommandType.Text
            End With

            oleadpt = New OleDbDataAdapter(ssSQL)
            ds = New DataSet
            oleadpt.Fill(ds)
            ' Fill has already loaded the rows into ds, so the command and adapter can be disposed
            ' before it is returned.
            ssSQL.Dispose()
            oleadpt.Dispose()
            Return ds
        Catch vbe As System.Exception
            WriteErrorLogs(vbe.ToString)
            MsgShow(vbe, "03007", "查询出现异常！", "")
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Runs on the worker thread. The base path is always processed into AcctPeriod1 and
    ''' SystemAcc1, and slot n (1 to 18) goes to tables numbered n+1 only when it is non-empty. The
    ''' first failure marks the data source as not opened, shows a message and stops. For example,
    ''' if slot 2 fails, tables 1 and 2 have been written, nothing more is copied and GetMdbBalance
    ''' is not called.
    ''' </summary>
    Private Sub GetDTSAccess()
        Try
            If mgetAcctPeriod(ModDTS._gdbPath._mdbpath, "AcctPeriod1", "SystemAcc1") = False Then
                DataSourceOpened = False
                ShowExtractFailed()
                Exit Sub
            End If
            If ModDTS._gdbPath._mdbpath1 <> "" Then
                If mgetAcctPeriod(ModDTS._gdbPath._mdbpath1, "AcctPeriod2", "SystemAcc2") = False Then
                    DataSourceOpened = False
                    ShowExtractFailed()
                    Exit Sub
                End If
            End If
            If ModDTS._gdbPath._mdbpath2 <> "" Then
                If mgetAcctPeriod(ModDTS._gdbPath._mdbpath2, "AcctPeriod3", "SystemAcc3") = False Then
                    DataSourceOpened = False
                    ShowExtractFailed()
                    Exit Sub
                End If
            End If
            If ModDTS._gdbPath._mdbpath3 <> "" Then
                If mgetAcctPeriod(ModDTS._gdbPath._mdbpath3, "AcctPeriod4", "SystemAcc4") = False Then
                    DataSourceOpened = False
                    ShowExtractFailed()
                    Exit Sub
                End If
            End If
            If ModDTS._gdbPath._mdbpath4 <> "" Then
                If mgetAcctPeriod(ModDTS._gdbPath._mdbpath4, "AcctPeriod5", "SystemAcc5") = False Then
                    DataSourceOpened = False
                    ShowExtractFailed()
                    Exit Sub
                End If
            End If
            If ModDTS._gdbPath._mdbpath5 <> "" Then
                If mgetAcctPeriod(ModDTS._gdbPath._mdbpath5, "AcctPeriod6", "SystemAcc6") = False Then
                    DataSourceOpened = False
                    ShowExtractFailed()
                    Exit Sub
                End If
            End If
            If ModDTS._gdbPath._mdbpath6 <> "" Then
                If mgetAcctPeriod(ModDTS._gdbPath._mdbpath6, "AcctPeriod7", "SystemAcc7") = False Then
                    DataSourceOpened = False
                    ShowExtractFailed()
                    Exit Sub
                End If
            End If
            If ModDTS._gdbPath._mdbpath7 <> "" Then
                If mgetAcctPeriod(ModDTS._gdbPath._mdbpath7, "AcctPeriod8", "SystemAcc8") = False Then
                    DataSourceOpened = False
                    ShowExtractFailed()
                    Exit Sub
                End If
            End If
            If ModDTS._gdbPath._mdbpath8 <> "" Then
                If mgetAcctPeriod(ModDTS._gdbPath._mdbpath8, "AcctPeriod9", "SystemAcc9") = False Then
                    DataSourceOpened = False
                    ShowExtractFailed()
                    Exit Sub
                End If
            End If
            If ModDTS._gdbPath._mdbpath9 <> "" Then
                If mgetAcctPeriod(ModDTS._gdbPath._mdbpath9, "AcctPeriod10", "SystemAcc10") = False Then
                    DataSourceOpened = False
                    ShowExtractFailed()
                    Exit Sub
                End If
            End If
            If ModDTS._gdbPath._mdbpath10 <> "" Then
                If mgetAcctPeriod(ModDTS._gdbPath._mdbpath10, "AcctPeriod11", "SystemAcc11") = False Then
                    DataSourceOpened = False
                    ShowExtractFailed()
                    Exit Sub
                End If
            End If
            If ModDTS._gdbPath._mdbpath11 <> "" Then
                If mgetAcctPeriod(ModDTS._gdbPath._mdbpath11, "AcctPeriod12", "SystemAcc12") = False Then
                    DataSourceOpened = False
                    ShowExtractFailed()
                    Exit Sub
                End If
            End If
            If ModDTS._gdbPath._mdbpath12 <> "" Then
                If mgetAcctPeriod(ModDTS._gdbPath._mdbpath12, "AcctPeriod13", "SystemAcc13") = False Then
                    DataSourceOpened = False
                    ShowExtractFailed()
                    Exit Sub
                End If
            End If
            If ModDTS._gdbPath._mdbpath13 <> "" Then
                If mgetAcctPeriod(ModDTS._gdbPath._mdbpath13, "AcctPeriod14", "SystemAcc14") = False Then
                    DataSourceOpened = False
                    ShowExtractFailed()
                    Exit Sub
                End If
            End If
            If ModDTS._gdbPath._mdbpath14 <> "" Then
                If mgetAcctPeriod(ModDTS._gdbPath._mdbpath14, "AcctPeriod15", "SystemAcc15") = False Then
                    DataSourceOpened = False
                    ShowExtractFailed()
                    Exit Sub
                End If
            End If
            If ModDTS._gdbPath._mdbpath15 <> "" Then
                If mgetAcctPeriod(ModDTS._gdbPath._mdbpath15, "AcctPeriod16", "SystemAcc16") = False Then
                    DataSourceOpened = False
                    ShowExtractFailed()
                    Exit Sub
                End If
            End If
            If ModDTS._gdbPath._mdbpath16 <> "" Then
                If mgetAcctPeriod(ModDTS._gdbPath._mdbpath16, "AcctPeriod17", "SystemAcc17") = False Then
                    DataSourceOpened = False
                    ShowExtractFailed()
                    Exit Sub
                End If
            End If
            If ModDTS._gdbPath._mdbpath17 <> "" Then
                If mgetAcctPeriod(ModDTS._gdbPath._mdbpath17, "AcctPeriod18", "SystemAcc18") = False Then
                    DataSourceOpened = False
                    ShowExtractFailed()
                    Exit Sub
                End If
            End If
            If ModDTS._gdbPath._mdbpath18 <> "" Then
                If mgetAcctPeriod(ModDTS._gdbPath._mdbpath18, "AcctPeriod19", "SystemAcc19") = False Then
                    DataSourceOpened = False
                    ShowExtractFailed()
                    Exit Sub
                End If
            End If

            '***取刷新账簿链接源所在库的余额
            If GetMdbBalance() = False Then
                DataSourceOpened = False
                ShowExtractFailed()
                Exit Sub
            End If
        Catch vbe As System.Exception
            WriteErrorLogs(vbe.ToString)
            ' The exception is passed to the UI thread through Invoke, because the message must
            ' not be shown from the worker thread.
            Me.Invoke(New Action(Of System.Exception)(AddressOf ShowExtractError), vbe)
        End Try
    End Sub

    ''' <summary>
    ''' When called from the worker, the method re-enters itself on the UI thread through Invoke;
    ''' the worker waits until the message box is closed.
    ''' </summary>
    Private Sub ShowExtractFailed()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf ShowExtractFailed))
            Return
        End If
        MessageBox.Show(gMainform, "提取数据未完成。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Reached only through Invoke from GetDTSAccess, so it always runs on the UI thread.
    ''' </summary>
    Private Sub ShowExtractError(ByVal vbe As System.Exception)
        MsgShow(vbe, "09008", "提取数据失败！", "")
    End Sub

    ''' <summary>
    ''' Reads one backup file's AcctPeriod and SystemAcc rows and inserts them into the given
    ''' numbered tables on oOlecon. All statements are collected first and run in one
    ''' ExecuteNonQuerys call, where -1 means failure. For example, 12 period rows and one company
    ''' row give 13 INSERT statements.
    ''' </summary>
    Private Function mgetAcctPeriod(ByVal _path As String, ByVal _accttab As String, ByVal _systab As String) As Boolean
        Try
            ' Without the target connection there is nowhere to write, so the file is not read.
            If oOlecon Is Nothing Then
                Return False
            End If
            Dim ds As DataSet
            Dim Dt As DataTable
            Dim oleSQLs As Collection
            Dim intRecCount, mnum As Integer
            ' An open connection is closed first because ADO.NET does not allow ConnectionString
            ' to be changed while the connection is open.
            If _olecnn Is Nothing = False Then
                If _olecnn.State <> ConnectionState.Closed Then
                    _olecnn.Close()
                    _olecnn.Dispose()
                End If
            Else
                _olecnn = New OleDbConnection  '连接
            End If
            ' Opens the backup file through the Jet 4.0 provider with the workgroup file
            ' dbSysTFilePath and the shared user name and password.
            _olecnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _path & _
            ";Jet OLEDB:System Database=" & dbSysTFilePath & _
            ";User ID=" & TUserName & _
            ";Password=" & TPassword & _
            ";"
            _olecnn.Open()

            ds = mSelectRecord("select * from AcctPeriod")
            If ds Is Nothing Then
                Return False
            End If
            Dt = ds.Tables(0)
            oleSQLs = New Microsoft.VisualBasic.Collection
            With oleSQLs
                For mnum = 0 To Dt.Rows.Count - 1
                    ' FYear and Period are written unquoted as numbers, and the dates as quoted
                    ' text in their default string form.
                    .Add("Insert Into " & _accttab & " (FYear,Period,StartDate,EndDate) Values (" & _
                    Dt.Rows(mnum).Item("FYear") & "," & Dt.Rows(mnum).Item("Period") & _
                    ",'" & Dt.Rows(mnum).Item("StartDate") & "','" & Dt.Rows(mnum).Item("EndDate") & "')")
                Next
            End With
            ds = mSelectRecord("select * from SystemAcc")
            If ds Is Nothing Then
                Return False
            End If
            With oleSQLs
                For intRecCount = 0 To ds.Tables(0).Rows.Count - 1
                    ' Single quotes in the company name are doubled so the name stays inside its
                    ' SQL string literal.
                    .Add("Insert Into " & _systab & " (CopmanyName) Values ('" & _
                    Replace(Convert.ToString(ds.Tables(0).Rows(intRecCount).Item("CopmanyName")), "'", "''") & "')")
                Next
            End With
            If ExecuteNonQuerys(oleSQLs, oOlecon) = -1 Then
                Return False
            Else
                Return True
            End If

        Catch vbe As System.Exception
            WriteErrorLogs(vbe.ToString)
            Return False
        Finally
            ' The source connection is closed on every exit path, including early returns and
            ' errors.
            If _olecnn Is Nothing = False Then
                _olecnn.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' The toolbar ends up enabled only when SystemAcc1 has no rows, so extraction is offered just
    ''' while no data has been copied yet. Any exception is silently ignored; if the SystemAcc1
    ''' query throws, the file list is not loaded.
    ''' </summary>
    Private Sub FrmGetAcctdbs_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            '判断是否已连接总账数据库
            If oOlecon Is Nothing = True Then
                Me.ToolBar.Enabled = False
            End If
            '判断账套是否已提取过数据
            Dim mResult As DataSet
            mResult = SelectRecord("select * from SystemAcc1")
            If mResult.Tables(0).Rows.Count = 0 Then
                Me.ToolBar.Enabled = True
            Else
                Me.ToolBar.Enabled = False
            End If

            OpenBackUpData()
        Catch ex As Exception
        End Try
    End Sub

#End Region
End Class
