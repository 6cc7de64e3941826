' Lists the account sets of an external accounting system and imports the one the user picks. On
' first activation a worker thread prepares the connection while the UI thread polls it.
' LoadDataBaseGL then fills the grid: for tag 4 it uses a fixed query on an Access system
' database, and otherwise it uses SQL text stored in dtAcctInfo, run against SQL Server or Oracle.
' Selecting a row fills gChangeZT, which the double-click, toolbar and menu paths all read. Those
' paths check the connection and then run the import on a second worker thread, whose success is
' reported back through CheckGetSqlDataBase and DataSourceOpened.
Imports System.Data.OleDb
Imports System.Data.OracleClient
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Public Class FrmSQLG
    ''' <summary>
    ''' Set True on load and on a successful import, False on any import failure; GetSQLSerDataBase
    ''' reads it after the worker stops to decide between closing the form and continuing.
    ''' </summary>
    Private CheckGetSqlDataBase As Boolean
    ''' <summary>
    ''' Caption shown on the grid once real account sets are loaded; built in Load.
    ''' </summary>
    Private StrSoftCap As String = String.Empty
    ''' <summary>
    ''' Prefix taken from DBSysAcc before its first "_"; getChangeZT joins it to the grid's column
    ''' 2, e.g. prefix "ABC" and "001" give "ABC_001".
    ''' </summary>
    Private dbName As String = String.Empty
    ''' <summary>
    ''' Makes Activated start the threaded load only on the first activation.
    ''' </summary>
    Private m_FirstLoading As Boolean = True
    ''' <summary>
    ''' False while an import runs, so menu clicks are ignored until it ends.
    ''' </summary>
    Private mIsMenuItem As Boolean = True

    Public Sub New()
        MyBase.New()
        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        Try
            ' A failure to load the icon is only logged; the form still opens.
            Me.Icon = GetIcon()
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub
#Region "用户定义代码"
#Region "Form事件"

    ''' <summary>
    ''' Activated also rebuilds the menu each time unless the tag is 36 or 37 or the toolbar is
    ''' disabled; the toolbar stays disabled during the first load, so the menu appears once that
    ''' load ends.
    ''' </summary>
    Private Sub FrmSQLG_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Try
            If m_FirstLoading Then
                m_FirstLoading = False
                TheardLoadDataGL()
            End If
            Select Case g_SoftTag
                Case 36, 37
                Case Else
                    If Me.ToolBar.Enabled Then LoadMenuItem()
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Load runs before the first Activated, so the grid first shows the local IniAcctInfo list
    ''' until real account sets are loaded.
    ''' </summary>
    Private Sub FrmSQLG_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ProgressBar.Visible = False
            GroupBox.Visible = True
            ToolBar.Enabled = True
            DataSourceOpened = False
            CheckGetSqlDataBase = True
            GroupBox.Text = g_SoftName
            Text = "数据源：" + g_SoftName
            StrSoftCap = GetGLSoftNames() + "软件下账套"
            SetDataGridFormat()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Runs GetSysAcctFilePath on a worker thread and polls it every 50 ms with DoEvents so the
    ''' form stays responsive. If CheckSqlConn turns false during the wait, it stops waiting and
    ''' returns without loading, and the worker is left running.
    ''' </summary>
    Private Sub TheardLoadDataGL()

        Me.Cursor = Cursors.WaitCursor

        Dim StrCaption As String = String.Empty
        ' g_SoftNameID needs at least one "_"; the piece after the first one picks the branch,
        ' e.g. "X_7" gives the Oracle caption and "X_3" the SQL Server one.
        Dim mSoftID As String = g_SoftNameID.Split("_"c)(1)
        If mSoftID = CStr(7) Then
            StrCaption = "正在连接Oracle,请稍候..."
        Else
            StrCaption = "正在连接SQL Server,请稍候..."
        End If
        ' Disabling the toolbar here also stops Activated from rebuilding the menu mid-load.
        Me.ToolBar.Enabled = False

        Dim mThread As New System.Threading.Thread(AddressOf GetSysAcctFilePath)
        mThread.Start()
        '线程执行中...

        While mThread.ThreadState <> Threading.ThreadState.Stopped
            If Not CheckSqlConn Then
                '如线程未反馈执行状态，可能由于其他原因在此等待 
                Me.Cursor = Cursors.Default
                SetMsgString("")
                Me.ToolBar.Enabled = True
                Exit Sub
            End If
            SetMsgString(StrCaption)
            Application.DoEvents()
            System.Threading.Thread.Sleep(50)
        End While
        SetMsgString("")
        Me.ToolBar.Enabled = True
        ' Checked again after the worker stops, because it may have failed on its last step.
        If Not CheckSqlConn Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' LoadDataBaseGL restores the cursor on its own success path.
        LoadDataBaseGL()

    End Sub

#Region "菜单消息"
    ''' <summary>
    ''' Declared WithEvents so clicks on any added item reach MenuItems_Click through its Click
    ''' event.
    ''' </summary>
    Private WithEvents MenuItems As MenuItemArray
    ''' <summary>
    ''' Items are created by key first and nested under "Activat" afterwards. Tags 4, 25 and 26 get
    ''' no "SetConn1" item. GetDataMenu is cleared before adding, so repeated activations do not
    ''' duplicate the menu.
    ''' </summary>
    Private Sub LoadMenuItem()
        Try
            MenuItems = New MenuItemArray
            With MenuItems
                .Add("Activat", "功能(&S)")
                .Add("SetConn", "配置")
                Select Case g_SoftTag
                    Case 4, 25, 26

                    Case Else
                        .Add("SetConn1", "数据层配置")
                End Select

                .Add("Refresh", "刷新(&R)")
                .Add("Getdb", "取数(&G)")
                .Add("Exit", "退出(&E)")
            End With
            With MenuItems("Activat").MenuItems
                .Add(MenuItems("SetConn"))
                Select Case g_SoftTag
                    Case 4, 25, 26

                    Case Else
                        .Add(MenuItems("SetConn1"))
                End Select

                .Add("-")
                .Add(MenuItems("Refresh"))
                .Add(MenuItems("Getdb"))
                .Add(MenuItems("Exit"))

            End With

            Me.GetDataMenu.MenuItems.Clear()
            Me.GetDataMenu.MenuItems.Add(MenuItems("Activat"))
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors the toolbar handler. "SetConn1" opens FrmSQLIni with FChkSQLConn off and does not
    ''' reload the list. "Getdb" captures the current row and then runs the double-click import
    ''' path.
    ''' </summary>
    Private Sub MenuItems_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItems.Click
        Try
            Dim mnuSender As UMenuItem = CType(sender, UMenuItem)
            If mnuSender Is Nothing Then Exit Sub
            If Not mIsMenuItem Then Exit Sub
            Select Case mnuSender.Name
                Case "SetConn"

                    Select Case g_SoftTag
                        Case 4
                            Dim FrmFPath As New FrmFPath
                            If FrmFPath.ShowDialog <> DialogResult.OK Then Exit Sub
                        Case 25, 26
                            Dim FrmOracle As New FrmOracle
                            If FrmOracle.ShowDialog <> DialogResult.OK Then Exit Sub
                        Case Else
                            Dim FrmSQLIni As New FrmSQLIni
                            If FrmSQLIni.ShowDialog <> DialogResult.OK Then Exit Sub
                    End Select
                    ' Reached only after a config dialog returns OK; any other result leaves the
                    ' grid as it was.
                    LoadDataBaseGL()
                Case "SetConn1"
                    Dim FrmSQLIni As New FrmSQLIni
                    FrmSQLIni.FChkSQLConn = False
                    If FrmSQLIni.ShowDialog <> DialogResult.OK Then Exit Sub
                Case "Refresh"
                    TheardLoadDataGL()
                Case "Getdb"
                    getChangeZT()
                    dgData_DoubleClick(sender, e)
                Case "Exit"
                    Me.DialogResult = DialogResult.Cancel
                    Me.Close()
            End Select
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try

    End Sub
#End Region
    ''' <summary>
    ''' Dispatches on the button Tag, and the string match is case-sensitive ("refresh" here,
    ''' "Refresh" in the menu). Tags 36 and 37 get FrmsSysCnn only here, because Activated builds no
    ''' menu for them.
    ''' </summary>
    Private Sub ToolBar_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar.ButtonClick

        Try
            Select Case e.Button.Tag.ToString
                Case "SetConn"

                    Select Case g_SoftTag
                        Case 4
                            Dim FrmFPath As New FrmFPath
                            If FrmFPath.ShowDialog <> DialogResult.OK Then Exit Sub
                        Case 25, 26
                            Dim FrmOracle As New FrmOracle
                            If FrmOracle.ShowDialog <> DialogResult.OK Then Exit Sub
                        Case 36, 37
                            Dim mFrmsSysCnn As New FrmsSysCnn
                            If mFrmsSysCnn.ShowDialog <> DialogResult.OK Then Exit Sub
                        Case Else
                            Dim FrmSQLIni As New FrmSQLIni
                            If FrmSQLIni.ShowDialog <> DialogResult.OK Then Exit Sub
                    End Select
                    LoadDataBaseGL()
                Case "DatabaseDTS"
                    getChangeZT()
                    dgData_DoubleClick(sender, e)
                Case "refresh"
                    TheardLoadDataGL()
                Case "Exit"
                    Me.DialogResult = DialogResult.Cancel
                    Me.Close()
            End Select
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            ' The error text names the button that failed.
            MsgShow(ex, "08001", e.Button.Text + "错误！", "")
        End Try

    End Sub
    Private Sub dgData_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgData.MouseUp
        GetOneCol(dgData, e)
    End Sub
    ''' <summary>
    ''' Both a cell change and a click re-read the selection, so gChangeZT always follows the
    ''' current row.
    ''' </summary>
    Private Sub dgData_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgData.CurrentCellChanged, dgData.Click
        getChangeZT()
    End Sub
    ''' <summary>
    ''' Fills the grid with the account sets. Every early Exit Sub leaves the grid as it was, and
    ''' Finally disposes both datasets. Any exception, including a stored SQL with too few pieces,
    ''' is reported as 08003.
    ''' </summary>
    Private Sub LoadAccset(ByRef msrcTable As String, ByRef iindex As Integer, ByRef mDataBaseName As String)
        Dim ds1 As New DataSet
        Dim oDs As New DataSet
        Try
            If g_SoftTag = 4 Then
                ' SysAccPath changes only when the INI entry is non-empty; otherwise its earlier
                ' value stays.
                Dim mPath As String = ReadIni(g_SIniSysKeyNa, "")
                If mPath <> "" Then SysAccPath = mPath + "\UFSYSTEM.MDB"
                Dim mYACNO As New Data.OleDb.OleDbConnection(GetConnectionString(DataBaseType.Access))
                mYACNO.Open()
                Dim OleAda As Data.OleDb.OleDbDataAdapter = Nothing
                ' Column order matters: other methods read by index, with 0 = id, 1 = year, 2 =
                ' name, 3 = unit, 5 = currency and 6 = folder.
                Dim strSQL As String = "select distinct " & _
                " ua_period.cacc_id as 编号," & _
                " ua_period.iYear as 年度," & _
                " ua_account.cAcc_Name as 账套名称," & _
                " ua_account.cUnitName as 核算单位名称," & _
                " ua_account.cAcc_Master as 财务主管," & _
                " ua_account.cCurCode as 本位币," & _
                " ua_account.cAcc_Path as 数据库文件夹" & _
                " from ua_account left join ua_period on ua_account.cacc_id=ua_period.cacc_id" & _
                " order by ua_period.cacc_id"
                OleAda = New Data.OleDb.OleDbDataAdapter(strSQL, mYACNO)
                OleAda.Fill(oDs, msrcTable)
                If mYACNO.State <> Data.ConnectionState.Closed Then
                    mYACNO.Close()
                End If
            Else
                Dim mSqlstr As String = String.Empty
                ' Created for both remote branches but opened only for SQL Server; Using disposes
                ' it on every Exit Sub inside.
                Using tmpSqlCon As New SqlConnection(GetConnectionString(DataBaseType.SQL))
                If dtDBTemp Is Nothing Then Exit Sub
                ' Lookup chain: the dtDBTemp row for this SoftID gives AccInfoID, and the
                ' dtAcctInfo row for that id gives sSQL. An empty or missing link at any step
                ' exits silently.
                Dim FArr() As DataRow = dtDBTemp.Select("SoftID='" & g_SoftTag & "'")
                If FArr Is Nothing Then Exit Sub
                If FArr.Length = 0 Then Exit Sub
                Dim AccInfoID As Integer = CInt(FArr(0)("AccInfoID"))
                If AccInfoID = 0 Then Exit Sub
                Dim FArr2() As DataRow = dtAcctInfo.Select("AccInfoID='" & AccInfoID & "'")
                If FArr2 Is Nothing OrElse FArr2.Length = 0 Then Exit Sub
                Dim stmpSql As String = CStr(FArr2(0)("sSQL"))
                If stmpSql = "" Then Exit Sub
                ' sSQL holds ':'-separated statements with "lt;" and "gt;" standing for '<' and
                ' '>'. When there are several pieces, each gets a ':' appended, so "A:B" becomes
                ' "A:B:" and splits back to "A", "B" and "".
                Dim sSQLArr() As String = stmpSql.Split(":"c)
                For i As Integer = 0 To sSQLArr.Length - 1
                    Dim stmp As String = sSQLArr(i).ToString
                    While (InStr(stmp, "lt;") > 0)
                        stmp = stmp.Replace("lt;", "<")
                    End While
                    While (InStr(stmp, "gt;") > 0)
                        stmp = stmp.Replace("gt;", ">")
                    End While
                    If sSQLArr.Length > 1 Then
                        stmp += ":"
                    End If
                    mSqlstr = mSqlstr + stmp
                Next
                Dim mSoftID As String = g_SoftNameID.Split("_"c)(1)
                ' The Oracle branch runs only the first statement.
                If mSoftID = CStr(7) Then
                    Using OraConn As New OracleConnection(GetConnectionString(DataBaseType.Oracle))

                    OraConn.Open()
                    Dim OraImp As New System.Data.OracleClient.OracleDataAdapter(mSqlstr.Split(":"c)(0), OraConn)
                    OraImp.Fill(oDs, msrcTable)
                    If OraConn.State <> Data.ConnectionState.Closed Then
                        OraConn.Close()
                    End If
                    End Using
                Else
                    tmpSqlCon.Open()
                    ' Multi-statement layout: piece 0 is run as setup; piece 1 returns rows with a
                    ' cdbname column; piece 2 is a template run once per row; piece 3 fills the
                    ' grid. Fewer than four pieces throws.
                    If sSQLArr.Length > 1 Then
                        Dim SQLArr() As String = mSqlstr.Split(":"c)

                        Dim SqlCmmd1 As New SqlClient.SqlCommand(SQLArr(0).ToString, tmpSqlCon)
                        SqlCmmd1.ExecuteNonQuery()

                        Dim sqlad As New SqlClient.SqlDataAdapter(SQLArr(1).ToString, tmpSqlCon)
                        sqlad.Fill(ds1)
                        If ds1 Is Nothing Then Exit Sub
                        If ds1.Tables(0).Rows.Count > 0 Then
                            For i As Integer = 0 To ds1.Tables(0).Rows.Count - 1
                                ' The replacement order matters. With prefix "ABC" and cdbname
                                ' "001", "DBNAME_;" becomes "[ABC_001]" first. Every ';' left
                                ' after that becomes "001". Last, a bare "DBNAME" becomes "ABC".
                                ' Replacing ';' first would destroy the "DBNAME_;" token.
                                Dim sDBname As String = SQLArr(2)
                                While (InStr(sDBname, "DBNAME_;") > 0)
                                    sDBname = sDBname.Replace("DBNAME_;", "[" & mDataBaseName & "_" & ds1.Tables(0).Rows(i)("cdbname") & "]")
                                End While
                                While (InStr(sDBname, ";") > 0)
                                    sDBname = sDBname.Replace(";", "" & ds1.Tables(0).Rows(i)("cdbname") & "")
                                End While
                                While (InStr(sDBname, "DBNAME") > 0)
                                    sDBname = sDBname.Replace("DBNAME", "" & mDataBaseName & "")
                                End While

                                Dim SqlCmmd As New SqlClient.SqlCommand(sDBname, tmpSqlCon)
                                SqlCmmd.ExecuteNonQuery()
                            Next i
                        End If
                        sqlad = New SqlClient.SqlDataAdapter(SQLArr(3).ToString, tmpSqlCon)
                        sqlad.Fill(oDs, msrcTable)
                    Else
                        Dim SQLArr() As String = mSqlstr.Split(":"c)
                        Dim SqlAda As New SqlClient.SqlDataAdapter(SQLArr(0).ToString, tmpSqlCon)
                        SqlAda.Fill(oDs, msrcTable)
                    End If
                    If tmpSqlCon.State <> Data.ConnectionState.Closed Then
                        tmpSqlCon.Close()
                    End If
                End If
                End Using
            End If
            ' The grid stays disabled unless rows arrive. An empty result shows the local list
            ' instead, and getChangeZT then yields no selection.
            dgData.Enabled = False
            If oDs Is Nothing Then Exit Sub
            If oDs.Tables(0).Rows.Count = 0 Then
                SetDataGridFormat()
                Exit Sub
            End If
            dgData.Enabled = True
            ' A style mapped to msrcTable replaces any earlier style, so the columns bind to this
            ' table's names.
            Dim DataGridTableStyle1 As New DataGridTableStyle
            DataGridTableStyle1.MappingName = msrcTable
            dgData.TableStyles.Clear()
            dgData.TableStyles.Add(DataGridTableStyle1)
            dgData.CaptionText = StrSoftCap
            dgData.DataSource = oDs.Tables(msrcTable)
            If Not AutoSizeTable(msrcTable, dgData) Then Exit Sub
        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "08003", "获取" + g_SoftName + "账套信息失败。", "")
        Finally
            ds1.Dispose()
            oDs.Dispose()
        End Try
    End Sub
    '读取账套信息
    Public Sub LoadDataBaseGL()
        ' When ChkAcctDbsql is set, the account database is verified first: Oracle for software id
        ' 7, SQL Server otherwise. A failed check shows the local list, disabled.
        Try
            Me.Cursor = Cursors.WaitCursor
            ' dbName changes only when DBSysAcc contains "_"; otherwise the previous prefix stays.
            Dim sArr() As String = DBSysAcc.Split("_"c)
            If sArr.Length > 1 Then dbName = sArr(0).ToString
            If ChkAcctDbsql <> "" Then
                Dim mSoftID As String = g_SoftNameID.Split("_"c)(1)
                If mSoftID = CStr(7) Then
                    If Not CheckedOraAcctDB() Then
                        Me.Cursor = Cursors.Default
                        SetDataGridFormat()
                        dgData.Enabled = False
                        Exit Sub
                    End If
                Else
                    If Not CheckedAcctDBTb() Then
                        Me.Cursor = Cursors.Default
                        SetDataGridFormat()
                        dgData.Enabled = False
                        Exit Sub
                    End If
                End If
            End If
            LoadAccset(gsrcTable, g_SoftTag, dbName)
            ' Selecting row 0 gives getChangeZT a current cell, so toolbar and menu import work
            ' without a click.
            If dgData.Enabled Then
                dgData.CurrentCell = New DataGridCell(0, 0)
                dgData.Select(0)
            End If
            Me.Cursor = Cursors.Default
        Catch ex As System.Exception

            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "08004", "读取账套信息失败！", "")
        End Try

    End Sub
    ''' <summary>
    ''' Needs a selection from getChangeZT. Tags 36 and 37 reload the INI connection info. Other
    ''' tags reload SQL Server info and verify the login mode, but only when an INI server entry
    ''' exists for the selected user. The import starts only after these checks pass.
    ''' </summary>
    Private Sub dgData_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgData.DoubleClick
        Try
            If gChangeZT.ChangeZTdb = "" Then Exit Sub
            Select Case g_SoftTag
                Case 36, 37
                    ' The INI key is a prefix, the selected user name and g_SoftNameID joined
                    ' together, so each user and product keeps its own server entry.
                    Dim mServerStr As String = ReadIni("SQLSrvNameInfo2" + ReadIni("SelUserName", "") + g_SoftNameID, "")
                    If mServerStr <> "" Then
                        ReadSIniInfo()
                    End If
                Case Else
                    Dim mServerStr As String = ReadIni("SQLSrvNameInfo" + ReadIni("SelUserName", "") + g_SoftNameID, "")
                    If mServerStr <> "" Then
                        ReadSqlServerConnInfo()
                        ' True selects SQL login, matching the uid/pwd branch in FCheckSQLConnIni.
                        If ConnSQL.WinOrSqlSer Then
                            If Not SQLDMOSQLOrWindowsLogin(SQLSerOrWindowsLogin.SQLLogin) Then
                                Exit Sub
                            End If
                        Else
                            If Not SQLDMOSQLOrWindowsLogin(SQLSerOrWindowsLogin.WindowsLogin) Then
                                Exit Sub
                            End If
                        End If
                    End If
            End Select
            ' Tag 4 targets a file path and Oracle ("_7") uses ConnOra, so neither gets a SQL test connection.
            If g_SoftTag <> 4 AndAlso g_SoftNameID.Split("_"c)(1) <> CStr(7) AndAlso Not FCheckSQLConnIni() Then Exit Sub
            GetSQLSerDataBase()
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Opens and closes a test connection to the selected database. Only the SQL-login string sets
    ''' a 10-second timeout. Any failure shows a warning naming the database and returns False.
    ''' </summary>
    Private Function FCheckSQLConnIni() As Boolean
        Dim mSqlConn As SqlConnection = Nothing
        Dim mstr As String = ""
        Try
            mstr = ""
            If ConnSQL.WinOrSqlSer Then
                ' The SQL-login form passes user and password; the other form uses integrated
                ' security.
                mstr = "uid=" & ConnSQL.StrUser & ";pwd=" & ConnSQL.StrPassword & " ;initial catalog=" & gChangeZT.ChangeZTdb & ";data source=" & ConnSQL.StrServ & ";Connect Timeout=10;;MultipleActiveResultSets=true;"
            Else
                mstr = "Server=" & ConnSQL.StrServ & ";Database=" & gChangeZT.ChangeZTdb & ";Trusted_Connection=True;;MultipleActiveResultSets=true;"

            End If
            mSqlConn = New SqlConnection(mstr)
            mSqlConn.Open()
            If mSqlConn.State <> Data.ConnectionState.Closed Then
                mSqlConn.Close()
                mSqlConn.Dispose()
            End If
            Return True
        Catch ex As Exception
            If mSqlConn IsNot Nothing AndAlso mSqlConn.State <> Data.ConnectionState.Closed Then
                mSqlConn.Close()
                mSqlConn.Dispose()
            End If
            Dim mStr1 As String
            mStr1 = "无法打开登录所请求的数据库 " + gChangeZT.ChangeZTdb + "。登录失败。"
            MessageBox.Show(mStr1, "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Clears gChangeZT first, so a disabled grid or an exception leaves it empty, which the import
    ''' paths read as no selection. Tag 4 turns the row into
    ''' "&lt;folder&gt;\ZT&lt;id&gt;\&lt;year&gt;\Ufdata.mdb". Tags 36 and 37 take the database from
    ''' ConnSQL and the codes and year from columns 0–2.
    ''' </summary>
    Private Sub getChangeZT()

        Try
            gChangeZT.ChangeZTdb = String.Empty
            If Not dgData.Enabled Then Exit Sub
            Dim lSelectRow As Integer = dgData.CurrentCell.RowNumber
            gChangeZT.ChangeZTdb = dgData.Item(lSelectRow, 2)
            If dbName <> "" Then gChangeZT.ChangeZTdb = dbName & "_" & dgData.Item(lSelectRow, 2)
            Select Case g_SoftTag
                Case 4
                    gChangeZT.ChangeZTdb = dgData.Item(dgData.CurrentCell.RowNumber, 6) & "\ZT" & dgData.Item(dgData.CurrentCell.RowNumber, 0) & "\" & dgData.Item(dgData.CurrentCell.RowNumber, 1) & "\Ufdata.mdb"
                Case 1, 24, 25, 26
                    gChangeZT.ChangeZTYear = dgData.Item(lSelectRow, 1).ToString.Trim
                Case 36, 37
                    gChangeZT.ChangeZTdb = ConnSQL.StrDB
                    gChangeZT.Comp_code = dgData.Item(lSelectRow, 0)
                    gChangeZT.Copy_code = dgData.Item(lSelectRow, 1)
                    gChangeZT.ChangeZTYear = dgData.Item(lSelectRow, 2)
            End Select
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "08002", "选择取数账套错误！", "")
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the STA worker thread that GetSQLSerDataBase starts, so the folder dialog can open.
    ''' Every GoTo EndSub marks failure and shows "取数未完成". An exception clears only
    ''' CheckGetSqlDataBase.
    ''' </summary>
    Private Sub DTSGetTempDataBase()
        Try
            getChangeZT()
            If g_SoftTag = 4 Then
                ' Tag 4 path rules: a saved INI path is used as is. Otherwise the path comes from
                ' the grid row; if that file is missing the user picks a folder. Whichever path
                ' works is saved to INI for next time.
                Dim mpath As String = ReadIni(g_SIniKeyName, "")
                Dim ymppath As String
                If mpath = "" Then
                    ymppath = dgData.Item(dgData.CurrentCell.RowNumber, 6) & "\ZT" & dgData.Item(dgData.CurrentCell.RowNumber, 0) & "\" & dgData.Item(dgData.CurrentCell.RowNumber, 1)
                    gChangeZT.ChangeZTdb = ymppath + "\Ufdata.mdb"
                    If Not System.IO.File.Exists(gChangeZT.ChangeZTdb) Then
                        Dim FolderBrowser As New FolderBrowserDialog
                        FolderBrowser.Description = "用友U8数据库文件路径：" & mpath
                        FolderBrowser.ShowNewFolderButton = False
                        If mpath <> "" Then FolderBrowser.SelectedPath = mpath
                        If FolderBrowser.ShowDialog <> DialogResult.OK Then GoTo EndSub
                        gChangeZT.ChangeZTdb = FolderBrowser.SelectedPath + "\Ufdata.mdb"
                        If Not System.IO.File.Exists(gChangeZT.ChangeZTdb) Then
                            MessageBox.Show("没有找到" & g_SoftName & "的数据库文件所在位置！", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            GoTo EndSub
                        Else
                            If Not WriteIni(g_SIniKeyName, FolderBrowser.SelectedPath, "") Then GoTo EndSub
                            If Not FolderBrowser Is Nothing Then FolderBrowser.Dispose()
                        End If
                    Else
                        If Not WriteIni(g_SIniKeyName, ymppath, "") Then GoTo EndSub
                    End If
                Else
                    gChangeZT.ChangeZTdb = mpath + "\UFDATA.MDB"
                End If

            End If
            ' The grid is disabled for the whole import; GetSQLSerDataBase re-enables it.
            dgData.Enabled = False
            If Not GetDataBase() Then
                GoTo EndSub
            End If
            Select Case g_SoftTag
                Case 3, 35
                    ' Marks the base-currency row in the imported data. The currency code comes
                    ' from column 6 for tags 3 and 35 and from column 5 for tag 4.
                    ExecuteAccess("update GLCy set isBWB=-1 where CurrencyID='" & SqlText(dgData.Item(dgData.CurrentCell.RowNumber, 6)) & "'", True)
                Case 4
                    ExecuteAccess("update GLCy set isBWB=-1 where CurrencyID='" & SqlText(dgData.Item(dgData.CurrentCell.RowNumber, 5)) & "'", True)
            End Select
            ' The account row is saved before UpdateTempDatabase, so it is recorded even if that
            ' update fails.
            SaveAsSysParam()
            If Not UpdateTempDatabase() Then
                GoTo EndSub
            End If
            ' Read by GetSQLSerDataBase once the thread stops.
            DataSourceOpened = True
            CheckGetSqlDataBase = True
            Exit Sub
' The shared failure exit for every GoTo above.
EndSub:
            DataSourceOpened = False
            CheckGetSqlDataBase = False
            MessageBox.Show(gMainform, "取数未完成。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)
            CheckGetSqlDataBase = False
            MsgShow(ex, "08006", "取数失败！", "")
        End Try

    End Sub
    ''' <summary>
    ''' UI-side driver of the import. It locks the toolbar and menu, runs DTSGetTempDataBase, and
    ''' shows progress every 50 ms. On failure it closes the form. On success it fills the main
    ''' form's status fields; if FiltrateVouch finds no vouchers, the form stays open for another
    ''' choice. Otherwise it records the marker, switches the main menu and closes.
    ''' </summary>
    Private Sub GetSQLSerDataBase()

        Try
            Me.Cursor = Cursors.WaitCursor
            ProgressBar.Visible = True
            mIsMenuItem = False
            ToolBar.Enabled = False
            ' The worker may set this to switch the message from fetching to updating.
            ChkUpdateTemp = False
            SetMsgString("正在取数,请稍候...")
            ' Lets the worker thread touch this form's controls without a cross-thread exception.
            Control.CheckForIllegalCrossThreadCalls = False
            ' The progress bar is lent to DTSProgressInfo for this run and released with Nothing
            ' afterwards.
            DTSProgressInfo.InitProgressInfo(Me.ProgressBar)
            Dim tCBTarget As New System.Threading.Thread(AddressOf DTSGetTempDataBase)
            tCBTarget.SetApartmentState(Threading.ApartmentState.STA)
            tCBTarget.Start()
            '线程执行中...
            While tCBTarget.ThreadState <> Threading.ThreadState.Stopped
                If Not DTSProgressInfo.Status = ProgressInfoStatus.Success Then
                    If ChkUpdateTemp Then
                        SetMsgString(DTSProgressInfo.getTextInfo("正在更新数据"))
                    Else
                        SetMsgString(DTSProgressInfo.getTextInfo("正在取数"))
                    End If
                End If
                Application.DoEvents()
                System.Threading.Thread.Sleep(50)
            End While
            DTSProgressInfo.InitProgressInfo(Nothing)
            '--------------------业务处理过程 (结束)
            SetMsgString("")
            ToolBar.Enabled = True
            If Not CheckGetSqlDataBase Then
                Me.Cursor = Cursors.Default
                Me.Close()
                Exit Sub
            End If
            With gMainform
                ' Company name comes from column 3 and year from column 1 of the still-selected
                ' row.
                .CopmanyName.Text = Trim(CStr(dgData.Item(dgData.CurrentCell.RowNumber, 3)))
                .AcctYear.Text = Trim(CStr(dgData.Item(dgData.CurrentCell.RowNumber, 1)))
                .DataSource.Text = Me.Text
                .AcctDateTime.Text = GLApp.glGetSysParam(SysParam.glFDate)
            End With
            ProgressBar.Visible = False
            mIsMenuItem = True
            ' Leaves the form open with the grid and menu re-enabled so another account set can be
            ' chosen.
            If Not gMainform.FiltrateVouch(True) Then
                MessageBox.Show("取数未完成；" & vbNewLine & vbNewLine & "因该账套无凭证数据，请选择另一账套。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Cursor = Cursors.Default
                dgData.Enabled = True
                ProgressBar.Value = 0
                Exit Sub
            End If

            Dim mSign As String = String.Empty
            ' Appends gSoftMI unless the last three characters already equal it, e.g. "AB_7" with
            ' "XYZ" gives "AB_7XYZ", while "AB_7XYZ" stays as it is.
            If Strings.Right(g_SoftNameID, 3) = gSoftMI Then
                mSign = g_SoftNameID
            Else
                mSign = g_SoftNameID & gSoftMI
            End If

            WriteIni("gSoftMI", mSign, "gSoftMI")
            gMainform.ChangeMenuState(MenuState.OpenDataSource)
            Me.Cursor = Cursors.Default
            Alert("取数已完成！")
            dgData.Enabled = True
            Me.Close()
        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "08007", "取数失败！", "")
        End Try
    End Sub
    ''' <summary>
    ''' Inserts a positional row into systemacc: four grid values, the form caption, the current
    ''' time and the tag. Tags 36 and 37 use columns 1–3 with column 3 repeated; other tags use
    ''' columns 0–3. The statement depends on systemacc's column order.
    ''' </summary>
    Private Sub SaveAsSysParam()
        Try
            ' The row number is kept as a string and converted back implicitly when indexing.
            Dim mNum As String = dgData.CurrentCell.RowNumber
            Dim strSQL1 As String = ""
            Select Case g_SoftTag
                Case 36, 37
                    strSQL1 = "insert into systemacc  Values ('" & SqlText(dgData.Item(mNum, 1)) & "','" & SqlText(dgData.Item(mNum, 2)) & "', " _
                    & "'" & SqlText(dgData.Item(mNum, 3)) & "','" & SqlText(dgData.Item(mNum, 3)) & "','" & CStr(Me.Text) & "','" & Date.Now & "'," & g_SoftTag & ")"
                Case Else
                    strSQL1 = "insert into systemacc  Values ('" & SqlText(dgData.Item(mNum, 0)) & "','" & SqlText(dgData.Item(mNum, 1)) & "', " _
                    & "'" & SqlText(dgData.Item(mNum, 2)) & "','" & SqlText(dgData.Item(mNum, 3)) & "','" & CStr(Me.Text) & "','" & Date.Now & "'," & g_SoftTag & ")"
            End Select
            ExecuteAccess(strSQL1, True)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "08008", "保存账套参数失败。", "")

        End Try

    End Sub
    ''' <summary>
    ''' Concatenating with "" turns Nothing into an empty string, and doubling quotes keeps literals
    ''' intact, e.g. a'b becomes a''b.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Dim s As String = CStr("" & value)
        Return s.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Binds the grid to the local IniAcctInfo table in the secured Jet database. It is shown on
    ''' load and whenever no remote account sets are available.
    ''' </summary>
    Private Sub SetDataGridFormat()
        Try
            Dim ds1 As New DataSet
            Dim tmpYaconn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & dbTFilePath & ";" & "Jet OLEDB:System Database=" & dbSysTFilePath & ";" & "User ID=" & TUserName & ";Password=" & TPassword & ";")
            tmpYaconn.Open()
            Dim adx As OleDbDataAdapter = Nothing
            Dim strSQL As String
            strSQL = "select AcctID as 编号 ,AcctYear as 年度,cdbName as 账套名称,cacc_Name as 核算单位名称 from IniAcctInfo"
            adx = New OleDbDataAdapter(strSQL, tmpYaconn)
            adx.Fill(ds1, "IniAcctInfo")
            If tmpYaconn.State <> ConnectionState.Closed Then
                tmpYaconn.Close()
            End If
            dgData.DataSource = ds1.Tables("IniAcctInfo")
            If Not ds1 Is Nothing Then ds1.Dispose()
        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "08009", "初始化网格失败。", "")
        End Try
    End Sub
#End Region
#End Region
End Class
