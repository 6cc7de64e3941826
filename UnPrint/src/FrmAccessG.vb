' Lists the account-set database files found in a folder read from the INI file, with each file's
' year and company in the list view, and then imports the chosen set on a worker thread.
' LoadGLSoftInfo picks a file pattern and a query by g_SoftTag, and it sets the shared FilePath
' and ConnAccess values before each query. GetSoftAccess repeats that setup for the selected file,
' starts GetDTSAccess and pumps UI messages until the thread stops. The worker reports through
' CheckGetAccessDataBase and DataSourceOpened. GetSoftAccess then reads these to either close the
' form or copy the year, company and date into the main form.
Imports dao
Public Class FrmAccessG
    Dim SqlStr As String
    ''' <summary>
    ''' Written by the worker thread in GetDTSAccess. False makes GetSoftAccess close the form
    ''' without updating the main form.
    ''' </summary>
    Dim CheckGetAccessDataBase As Boolean
    ''' <summary>
    ''' Folder read from the INI file by LoadGLSoftInfo. GetSoftAccess joins it with the selected
    ''' item's text, so the list and this path must come from the same load.
    ''' </summary>
    Dim FPath As String = String.Empty

    Sub New()
        InitializeComponent()
        Try
            ' An icon failure is only logged, so the form still opens.
            Me.Icon = GetIcon()
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try

    End Sub

    Private Sub FrmAccessG_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '-----禁止通过点击窗体右上方的叉号，窗体能正常关闭
        If ToolBar.Enabled Then
            e.Cancel = False
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub FrmAccessG_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ProgressBar.Visible = False
        GroupBoxA.Visible = True
        DataSourceOpened = False
        ' Starts True so that only a failure recorded by the worker stops the main form from being
        ' updated.
        CheckGetAccessDataBase = True
        ToolBar.Enabled = True
        GroupBoxA.Text = g_SoftName
        Me.Text = "数据源：" & g_SoftName
        LoadGLSoftInfo()
    End Sub

    Private Sub ToolBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar.ButtonClick
        Dim objFrmFPath As FrmFPath
        Try
            ' Buttons are told apart by their Tag. The folder-dialog case reloads the list only
            ' when FrmFPath returns OK.
            Select Case e.Button.Tag.ToString
                Case "ConnKISA"
                    objFrmFPath = New FrmFPath
                    If objFrmFPath.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Exit Sub
                    Call LoadGLSoftInfo()
                Case "DatabaseDTS"
                    ' Reuses the double-click handler so that the same empty-list, no-selection
                    ' and disabled-list checks apply.
                    Call ListView_DoubleClick(sender, e)
                Case "refresh"
                    Call LoadGLSoftInfo()
                Case "Exit"
                    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                    Me.Close()
            End Select
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "09002", e.Button.Text & "错误！", "")
        End Try
    End Sub

    '------加载财务软件的账套信息-----
    Public Sub LoadGLSoftInfo()
        Dim objDs As DataSet
        Dim objFileInfo As System.IO.FileInfo
        Dim objFileInfoArray() As System.IO.FileInfo
        Dim objDirInfo As System.IO.DirectoryInfo
        Dim ListViewItem As ListViewItem
        Dim X As Integer

        Dim strSql As String
        Try
            '----加载文件-----
            FPath = ReadIni(g_SIniKeyName, "")
            ' With no folder configured it returns before the list is cleared, so the previous
            ' items stay visible.
            If FPath = "" Then Exit Sub
            objDirInfo = New System.IO.DirectoryInfo(FPath)

            If ListView.Items.Count > 0 Then ListView.Items.Clear()

            ' Each tag value has its own file pattern and query. Any other tag lists nothing but
            ' still updates the captions below.
            Select Case g_SoftTag
                Case 2, 14    'KS-EAS
                    objFileInfoArray = objDirInfo.GetFiles("*.ais")
                    If objFileInfoArray.Length = 0 Then
                        Alert("没有找到" & g_SoftName & "的账套(*.AIS)数据库文件。")
                        Exit Sub
                    End If

                    For Each objFileInfo In objFileInfoArray
                        ListViewItem = New ListViewItem(objFileInfo.Name)
                        '------连接EAS系统库------
                        FilePath.dbSysFilePath = AppPath() & "System.mda"
                        FilePath.dbFilePath = FPath & "\" & objFileInfo.Name '文件名路径 
                        ConnAccess.UserName = "morningstar"
                        ConnAccess.Password = "<EAS_DB_PASSWORD>"

                        strSql = "select FDBName,FCurrYear,FCompany  from GLPref"
                        objDs = GetSelectRecord(DataBaseType.SysAccess, strSql)
                        ' A failed query ends the loop, so files after this one in the array are
                        ' not listed.
                        If objDs Is Nothing Then
                            Exit For
                        End If

                        Dim objTable As DataTable
                        objTable = objDs.Tables(0)

                        ' Each row adds a year sub-item and a company sub-item. With two rows the
                        ' item gets four sub-items after the name, but GetSoftAccess reads only
                        ' sub-items 1 and 2. A file whose GLPref table is empty is not listed.
                        If objTable.Rows.Count > 0 Then
                            For X = 0 To objTable.Rows.Count - 1    'X年度
                                ListViewItem.SubItems.Add(VIsDBNulls(objTable.Rows(X)("FCurrYear"), 0))
                                ListViewItem.SubItems.Add(VIsDBNulls(objTable.Rows(X)("FCompany"), 0))
                            Next
                            ListView.Items.Add(ListViewItem)
                        End If
                        objTable = Nothing
                    Next
                Case 15  '广源世纪
                    objFileInfoArray = objDirInfo.GetFiles("*.GDB")
                    If objFileInfoArray.Length = 0 Then
                        Alert("没有找到" & g_SoftName & "的账套(*.GDB)数据库文件。")
                        Exit Sub
                    End If

                    For Each objFileInfo In objFileInfoArray
                        ListViewItem = New ListViewItem(objFileInfo.Name)
                        FilePath.dbFilePath = FPath & "\" & objFileInfo.Name '文件名路径 
                        SysAccPath = FilePath.dbFilePath
                        ConnAccess.Password = "<GDB_DB_PASSWORD>"

                        ' The subquery takes the year of the voucher with the highest lngVoucherID
                        ' and returns it as FStartYear beside each Business user name.
                        strSql = "Select (SELECT top 1 intYear From Voucher Order By lngVoucherID Desc)as FStartYear,strUserName From Business"
                        ' Tries the password-protected connection type first and falls back to
                        ' plain Access. If both fail, this file is skipped and the loop goes on to
                        ' the next one.
                        objDs = GetSelectRecord(DataBaseType.PwdAccess, strSql)
                        If objDs Is Nothing Then
                            objDs = GetSelectRecord(DataBaseType.Access, strSql)
                            If objDs Is Nothing Then Continue For
                        End If
                        Dim objTable As DataTable
                        objTable = objDs.Tables(0)

                        If objTable.Rows.Count > 0 Then
                            For X = 0 To objTable.Rows.Count - 1    '账套
                                ListViewItem.SubItems.Add(VIsDBNulls(objTable.Rows(X)("FStartYear"), 0))
                                ListViewItem.SubItems.Add(VIsDBNulls(objTable.Rows(X)("strUserName"), 0))
                            Next
                            ListView.Items.Add(ListViewItem)
                        End If
                        objTable = Nothing
                    Next
                Case 27
                    objFileInfoArray = objDirInfo.GetFiles("ZT*.MDB")
                    If objFileInfoArray.Length = 0 Then
                        Alert("没有找到" & g_SoftName & "的账套数据库文件。")
                        Exit Sub
                    End If

                    For Each objFileInfo In objFileInfoArray
                        FilePath.dbFilePath = FPath & "\" & objFileInfo.Name  '系统账套路径 
                        SysAccPath = FilePath.dbFilePath
                        ListViewItem = New ListViewItem(objFileInfo.Name)

                        ' The table name is the TZ prefix from get_tbName plus "_ZTSDXX". Row 0
                        ' fills the year column and row 1 fills the company column. If only one
                        ' row comes back, the company column is left empty.
                        objDs = GetSelectRecord(DataBaseType.Access, "SELECT TOP 2 XXZ FROM " & get_tbName(SysAccPath) & "_ZTSDXX WHERE XXDM in('DWMC','DQKJN')")
                        ' As in the first branch, a failed query ends the loop for the remaining
                        ' files.
                        If objDs Is Nothing Then
                            Exit For
                        End If

                        If objDs.Tables(0).Rows.Count > 0 Then
                            ListViewItem.SubItems.Add(VIsDBNulls(objDs.Tables(0).Rows(0).Item("XXZ"), 0))
                            If objDs.Tables(0).Rows.Count > 1 Then
                                ListViewItem.SubItems.Add(VIsDBNulls(objDs.Tables(0).Rows(1).Item("XXZ"), 0))
                            Else
                                ListViewItem.SubItems.Add("")
                            End If

                            ListView.Items.Add(ListViewItem)
                        End If
                    Next
            End Select
            If Not objDirInfo Is Nothing Then objDirInfo = Nothing
            GroupBoxA.Text = g_SoftName
            Me.Text = "数据源：" & g_SoftName
            ' Selecting the first item lets the toolbar import button work without a click in the
            ' list.
            If ListView.Items.Count > 0 Then
                ListView.Items(0).Selected = True
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "09003", "没有找到" & g_SoftName & "的账套数据库文件。", "")
        End Try
    End Sub


    '------获取账套的TZ表名-----
    Private Function get_tbName(ByVal mFilePath As String) As String
        Dim mDb As DAO.Database
        Dim strSql As String
        Dim mRs As DAO.Recordset
        Try
            ' Starts empty so that every early exit returns an empty name.
            get_tbName = String.Empty
            mDb = getDAOConnDB(mFilePath)
            If mDb Is Nothing Then get_tbName = String.Empty : Exit Function

            ' Reads the Access system catalog for local tables (Type 1, Flags 0) whose names start
            ' with TZ. It keeps the last one in descending name order.
            strSql = "SELECT top 1 Name FROM MSysObjects where Flags=0 and Type=1 and Name like 'TZ*' order by Name desc"
            mRs = mDb.OpenRecordset(strSql)
            If Not mRs Is Nothing Then
                If mRs.RecordCount > 0 Then
                    get_tbName = VIsDBNulls(mRs.Fields("Name").Value, 0)
                End If
                ' The recordset and database are closed here only when a recordset came back.
                mRs.Close()
                mDb.Close()
            End If
            '--返回账套名
            If get_tbName <> "" Then
                ' Keeps the text before the first underscore. For example, TZ01_ABC gives TZ01,
                ' which LoadGLSoftInfo and GetSoftAccess use as the table prefix.
                get_tbName = get_tbName.Split("_")(0)
            End If
            Return get_tbName
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            ' On error the database is closed if it was opened, and an empty name is returned.
            If Not mDb Is Nothing Then mDb.Close()
            Return ""
        End Try
    End Function

    '-----双击开始对账-----
    Private Sub ListView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView.DoubleClick
        Try
            If ListView.Items.Count = 0 Then Exit Sub
            If ListView.SelectedItems.Count = 0 Then
                MessageBox.Show("请在网格中选取一个账套。", "温馨提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' The worker disables the list while importing, so a double-click during that time
            ' does nothing.
            If Not ListView.Enabled Then Exit Sub

            Call GetSoftAccess()

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    Private Sub GetSoftAccess()
        Dim objThread As System.Threading.Thread
        Dim X As Integer
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Disabling the toolbar blocks further button clicks and, through FormClosing, blocks
            ' closing the window until the import ends.
            ToolBar.Enabled = False

            ' The list item text is the file name, so this rebuilds the full path of the chosen
            ' set.
            FilePath.dbFilePath = FPath & "\" & ListView.SelectedItems(0).Text

            Select Case g_SoftTag
                Case 2, 14  'EAS
                    FilePath.dbSysFilePath = AppPath() & "System.mda"
                    ConnAccess.UserName = "morningstar"
                    ConnAccess.Password = "<EAS_DB_PASSWORD>"
                Case 15 '广源世纪
                    SysAccPath = FilePath.dbFilePath
                    ConnAccess.Password = "<GDB_DB_PASSWORD>"
                Case 27
                    SysAccPath = FilePath.dbFilePath
                    ' For tag 27, the TZ prefix of the chosen file is stored for later use outside
                    ' this form.
                    gChangeZT.ChangeZTdb = Me.get_tbName(SysAccPath)
            End Select

            '是否更新临时库
            ChkUpdateTemp = False
            '-----显示状态条-----
            ProgressBar.Visible = True
            SetMsgString("正在取数,请稍候...")
            DTSProgressInfo.InitProgressInfo(ProgressBar)
            ' Lets the worker thread touch controls such as ListView.Enabled while this thread
            ' waits.
            System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False

            objThread = New System.Threading.Thread(AddressOf GetDTSAccess)
            objThread.Start()

            ' Polls every 50 ms and pumps messages so the progress bar and status text repaint
            ' while the worker runs. The status text switches to the update message when
            ' ChkUpdateTemp is True.
            While objThread.ThreadState <> System.Threading.ThreadState.Stopped
                If DTSProgressInfo.Status <> ProgressInfoStatus.Success Then
                    If ChkUpdateTemp Then
                        SetMsgString(DTSProgressInfo.getTextInfo("正在更新数据"))
                    Else
                        SetMsgString(DTSProgressInfo.getTextInfo("正在取数"))
                    End If
                End If
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(50)
            End While
            ' Detaches the progress reporting from this form's bar once the worker has stopped.
            DTSProgressInfo.InitProgressInfo(Nothing)

            If ListView.SelectedItems.Count > 0 Then
                For X = 0 To ListView.SelectedItems.Count - 1
                    ' Sub-items 1 and 2 are the year and company added by LoadGLSoftInfo. If
                    ' several items are selected, the last one's values remain.
                    gMainform.AcctYear.Text = ListView.SelectedItems(X).SubItems(1).Text
                    gMainform.CopmanyName.Text = ListView.SelectedItems(X).SubItems(2).Text
                Next
            End If


            SetMsgString("")
            ToolBar.Enabled = True
            ' A failure recorded by the worker closes the form without touching the main form's
            ' data source fields.
            If Not CheckGetAccessDataBase Then
                Me.Cursor = Cursors.Default
                Me.Close()
                Exit Sub
            End If
            gMainform.DataSource.Text = Me.Text
            gMainform.AcctDateTime.Text = glGetSysParam(SysParam.glFDate)

            ProgressBar.Visible = False
            '是否有凭证数据检查
            If Not gMainform.FiltrateVouch(True) Then
                MessageBox.Show("取数未完成；" & vbCrLf & vbCrLf & _
                                "因该账套无凭证数据，请选择另一账套。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Cursor = Cursors.Default
                ListView.Enabled = True
                ProgressBar.Value = 0
                Exit Sub
            End If
            '新增到软甲库里

            Dim sgSoftMI As String = String.Empty
            ' Appends gSoftMI to g_SoftNameID unless the ID already ends with it. For example, ID
            ' ABC with gSoftMI XYZ is saved as ABCXYZ, while ABCXYZ is saved unchanged.
            If Microsoft.VisualBasic.Strings.Right(g_SoftNameID, 3) = gSoftMI Then
                sgSoftMI = g_SoftNameID
            Else
                sgSoftMI = g_SoftNameID & gSoftMI
            End If
            WriteIni("gSoftMI", sgSoftMI, "gSoftMI")

            gMainform.ChangeMenuState(MenuState.OpenDataSource)

            Alert("取数已完成！")
            ListView.Enabled = True
            Me.Cursor = Cursors.Default
            Me.Close()
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            ' Re-enables the toolbar after an error so that the form can be closed again.
            ToolBar.Enabled = True
            Me.Cursor = Cursors.Default
            MsgShow(ex, "09007", "取数失败！", "")
        End Try
    End Sub

    Private Sub GetDTSAccess()
        Try
            ' Runs on the worker thread. Disabling the list makes the double-click handler ignore
            ' input during the import.
            ListView.Enabled = False
            ' GetDataBase must succeed before UpdateTempDatabase runs. DataSourceOpened becomes
            ' True only when both succeed.
            If Not GetDataBase() Then
                DataSourceOpened = False
                CheckGetAccessDataBase = False
                MessageBox.Show(gMainform, "取数未完成。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' A failed temporary-database update marks the import failed but leaves
            ' DataSourceOpened as it was.
            If UpdateTempDatabase() = False Then CheckGetAccessDataBase = False : Exit Sub
            DataSourceOpened = True
            CheckGetAccessDataBase = True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            CheckGetAccessDataBase = False
            MsgShow(ex, "09008", "取数失败！", "")
        End Try
    End Sub

End Class
