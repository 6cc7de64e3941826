''' <summary>
''' Stores and looks up print templates in the Access database UNDesign.mdb through Jet OLE DB, and
''' opens one shared design form to edit a template file. All database work goes through one cached
''' connection object that is kept closed between calls. Read helpers fill DataTables through it,
''' and write methods open and close it themselves. The template list and the citation table are
''' cached in module fields. ClearNDFInfo drops only the template list after each successful change,
''' so the next getNDFFiles re-reads it. DesignNDF needs the template row and its file on disk, and
''' it moves the form's SaveNDF handler to the most recent NotePrint caller.
''' </summary>
Module mdlDesign
    ''' <summary>
    ''' Created on the first successful DesignNDF call and reused for every later call.
    ''' </summary>
    Dim frmDesign As DesignForm

    ''' <summary>
    ''' Holds the control whose RefreshNDF is currently attached to SaveNDF, so that handler can be
    ''' detached when another caller opens the designer.
    ''' </summary>
    Dim mNotePrint As NotePrint

    ''' <summary>
    ''' Cached connection, stored closed. Each write method opens it and closes it around its
    ''' commands, while DataAdapter.Fill opens and closes it on its own.
    ''' </summary>
    Dim mDesignConnection As OleDb.OleDbConnection

    ''' <summary>
    ''' Cache of t_NoteFiles. Nothing means the next getNDFFiles reloads it from the database.
    ''' </summary>
    Dim mdtNDFFiles As DataTable

    ''' <summary>
    ''' Cache of t_NoteCitation. ClearNDFInfo does not reset it, so it is loaded once per run.
    ''' </summary>
    Dim dtNoteCitation As DataTable

    ''' <summary>
    ''' Template files live in this folder. FFileName holds names relative to it: addNoteFile strips
    ''' the folder and CheckNoteFilePath adds it back.
    ''' </summary>
    Friend NDFPath As String = PubModel.AppPath & "ndf\"

    ''' <summary>
    ''' 打开模板设计
    ''' </summary>
    ''' <param name="FileID">模板ID</param>
    Friend Function DesignNDF(ByVal FileID As Integer, Optional ByVal ctlNotePrint As NotePrint = Nothing) As Boolean
        Try
            Dim dtfiles As DataTable
            dtfiles = getNDFFiles()
            Dim dfv As DataView = dtfiles.DefaultView
            ' The filter is set on the cached table's DefaultView, so it stays in effect for
            ' anything else that later uses that view.
            dfv.RowFilter = "FFileID=" & FileID.ToString
            If dfv.Count = 0 Then
                MessageBox.Show("未找到指定的模板信息。", "信息提示")
                Return False
            End If
            ' The relative name is joined to the template folder, so a row with "a.ndf" opens
            ' AppPath & "ndf\a.ndf".
            Dim filename As String = NDFPath + dfv(0)("FFileName")

            If Not IO.File.Exists(filename) Then
                MessageBox.Show("模板文件""" & filename & """丢失，请恢复此文件。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            If frmDesign Is Nothing Then
                ' The database is checked before the form is created, so a missing or unopenable
                ' UNDesign.mdb stops the designer from appearing at all.
                If getNDFConnection() Is Nothing Then Return False

                frmDesign = New DesignForm
                frmDesign.MdiParent = gMainform
            End If
            frmDesign.Show()
            frmDesign.DesignFile(filename, dfv(0)("FFileID"))
            ' The previous subscriber is detached first. Otherwise every control that ever opened
            ' the designer would keep getting SaveNDF.
            If mNotePrint IsNot Nothing Then
                RemoveHandler frmDesign.SaveNDF, AddressOf mNotePrint.RefreshNDF
            End If
            ' Passing Nothing leaves no control attached to SaveNDF.
            mNotePrint = ctlNotePrint
            If ctlNotePrint IsNot Nothing Then
                AddHandler frmDesign.SaveNDF, AddressOf ctlNotePrint.RefreshNDF
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "21001", "打开模板设计功能失败!", "")
            Return False
        End Try
    End Function

    Private Sub ExitDesign(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ''' <summary>
    ''' Checks that the database file exists on every call, even when a connection is cached. It
    ''' returns the cached connection, or Nothing after showing a message if the file is missing or
    ''' cannot be opened.
    ''' </summary>
    Private Function getNDFConnection() As OleDb.OleDbConnection
        Dim ndfFile As String = AppPath() & "UNDesign.mdb"
        If Not IO.File.Exists(ndfFile) Then
            MessageBox.Show("文件""" & ndfFile & """丢失，请恢复此文件或重装软件。", "信息提示", _
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return Nothing
        End If
        Try
            If mDesignConnection Is Nothing Then
                Dim mdscnn As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" & _
                    "Data Source=" & ndfFile & ";Persist Security Info=False")
                ' The connection is opened and closed once to prove the provider and file work,
                ' and only then is it cached. It is therefore cached in the closed state.
                mdscnn.Open()
                mdscnn.Close()
                mDesignConnection = mdscnn
            End If
            Return mDesignConnection
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "22005", "打开模板设计数据库失败。", "")
            Return Nothing
        End Try
    End Function

    Friend Function getNDFInfo(ByVal sql As String) As DataTable
        Try
            ' If getNDFConnection returned Nothing, Fill throws and the catch returns Nothing.
            ' Callers treat Nothing as failure.
            Dim mysqlcmd As New OleDb.OleDbCommand(sql, getNDFConnection)
            Dim mda As New OleDb.OleDbDataAdapter(mysqlcmd)

            Dim mdt As New DataTable
            mda.Fill(mdt)
            Return mdt
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "22004", "获取套打数据库信息失败。", "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' One command is reused and only its text changes on each pass. Each query fills the DataSet
    ''' table named by its SQLInfo, so two entries with the same TableName add rows to the same
    ''' table.
    ''' </summary>
    Friend Function getNDFInfo(ByVal SQLInfos() As SQLInfo) As DataSet
        Try
            Dim mysqlcmd As New OleDb.OleDbCommand
            mysqlcmd.Connection = getNDFConnection()
            Dim mda As New OleDb.OleDbDataAdapter
            Dim mds As New DataSet

            For i As Integer = 0 To SQLInfos.Length - 1
                mysqlcmd.CommandText = SQLInfos(i).SQLString
                mda.SelectCommand = mysqlcmd
                mda.Fill(mds, SQLInfos(i).TableName)
            Next
            Return mds
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "22004", "获取套打数据库信息失败。", "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 获取所有可用的模板
    ''' </summary>
    ''' <returns>返回模板列表</returns>
    Friend Function getNDFFiles() As DataTable
        ' Returns the cached list until ClearNDFInfo clears it after an insert, update or delete.
        If Not mdtNDFFiles Is Nothing Then Return mdtNDFFiles
        Dim sql As String = "Select * From t_NoteFiles"
        mdtNDFFiles = getNDFInfo(sql)
        If mdtNDFFiles Is Nothing Then
            MessageBox.Show("从数据库获取模板信息出错。请尝试恢复套打数据库""UNDesign.mdb""。")
            Return Nothing
        End If
        Return mdtNDFFiles
    End Function

    ''' <summary>
    ''' 向数据库中添加一个新的模板信息
    ''' </summary>
    ''' <param name="fileinfo">新的模板信息</param>
    ''' <returns>新模板的模板ID</returns>
    Friend Function addNoteFile(ByVal fileinfo As NoteFileNew) As Integer
        Dim dtfiles As DataTable = getNDFFiles()
        If Not dtfiles Is Nothing Then
            ' The name check runs against the cached list. Single quotes are doubled so a name
            ' such as O'Neil becomes 'O''Neil' in the filter.
            Dim rows() As DataRow = dtfiles.Select("FNoteName='" & fileinfo.NoteName.Replace("'", "''") & "'")
            If rows.Length > 0 Then
                MessageBox.Show("单据名称已存在，请更改单据名称。", "信息提示")
                Return 0
            End If
        End If

        Dim mandacnn As OleDb.OleDbConnection
        mandacnn = getNDFConnection()
        Try
            Dim strSQL As String
            Dim cmd As OleDb.OleDbCommand
            Dim returnval As Integer
            Dim fieldid As Integer
            strSQL = "Insert Into t_NoteFiles(FFileID,FNoteTypeID,FNoteName,FFileName,FIsSystem)" & _
                "Values(?," & fileinfo.NoteType & ",?,?,0)"
            cmd = New OleDb.OleDbCommand
            cmd.Connection = mandacnn
            mandacnn.Open()
            Dim myadotrans As OleDb.OleDbTransaction
            myadotrans = mandacnn.BeginTransaction
            cmd.Transaction = myadotrans
            ' The new ID is computed inside the transaction as the current maximum plus one. For
            ' example, a maximum of 12 gives ID 13.
            cmd.CommandText = "Select Max(FFileID) From t_NoteFiles"
            fieldid = cmd.ExecuteScalar + 1
            cmd.CommandText = strSQL
            cmd.Parameters.Add("FileID", OleDb.OleDbType.Integer).Value = fieldid
            cmd.Parameters.Add("NoteName", OleDb.OleDbType.VarWChar).Value = fileinfo.NoteName.Trim
            ' Removes the template folder from the path so the stored name stays relative.
            cmd.Parameters.Add("FileName", OleDb.OleDbType.VarWChar).Value = fileinfo.FileName.Replace(NDFPath, "")
            returnval = cmd.ExecuteNonQuery()

            myadotrans.Commit()
            mandacnn.Close()
            ' Zero affected rows is reported as failure with ID 0, the same value used for a
            ' duplicate name or an exception.
            If returnval = 0 Then
                MessageBox.Show("添加模板信息到数据库失败。", "信息提示")
                Return 0
            End If
            ' Clears the cache so the next getNDFFiles sees the new row.
            ClearNDFInfo()
            Return fieldid
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "22006", "添加模板信息到数据库失败。", "")
            Return 0
        Finally
            ' Closes the connection when an exception left it open.
            If mandacnn.State <> ConnectionState.Closed Then
                mandacnn.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' 更新模板信息
    ''' </summary>
    ''' <param name="fileid">指定的模板ID</param>
    ''' <param name="fieldsValue">更新的字段及其值,""Fname='上海',Age=20""</param>
    ''' <returns>True:更新成功, False:更新失败</returns>
    Friend Function UpdateNoteInfo(ByVal fileid As Integer, ByVal fieldsValue As String) As Boolean
        ' fieldsValue is placed verbatim into the SET clause, so the caller must supply quoted
        ' values as in the documented example.
        If fileid <= 0 Or fieldsValue = String.Empty Then Return False
        Dim mandacnn As OleDb.OleDbConnection
        mandacnn = getNDFConnection()
        Try
            Dim mysqlcmd As New OleDb.OleDbCommand("Update t_NoteFiles Set " & _
                    fieldsValue & " Where FFileID=" & fileid.ToString, mandacnn)
            mandacnn.Open()
            Dim n As Integer = mysqlcmd.ExecuteNonQuery()
            mandacnn.Close()
            ' Zero rows means no template has that ID.
            If n = 0 Then
                MessageBox.Show("更新模板信息失败。", "信息提示")
                Return False
            End If
            ClearNDFInfo()
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "22007", "更新模板信息失败。", "")
            Return False
        Finally
            If mandacnn.State <> ConnectionState.Closed Then
                mandacnn.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' 从数据库中删除一个模板定义
    ''' </summary>
    ''' <param name="fileid">指定的模板ID</param>
    ''' <returns>True:删除成功, False:删除失败</returns>
    Friend Function DeleteNoteInfo(ByVal fileid As Integer) As Boolean
        Dim dtfiles As DataTable = getNDFFiles()
        If dtfiles Is Nothing Then Return False
        Dim connDB As OleDb.OleDbConnection = getNDFConnection()
        ' The row is looked up in the cached list so the FIsSystem flag and file name can be
        ' checked before anything is deleted.
        Dim rows() As DataRow = dtfiles.Select("FFileID=" & fileid)
        If rows.Length = 0 Then Return False
        Dim row As DataRow = rows(0)
        If CBool(row("FIsSystem")) Then
            MessageBox.Show("不能删除系统使用的模板。", "信息提示")
            ' A system template is left in place and True is still returned.
            Return True
        End If
        Try
            Dim s As String = "Delete * From t_NoteFiles Where FFileID=" & fileid
            Dim mysqlcmd As New OleDb.OleDbCommand(s, connDB)

            connDB.Open()
            Dim n As Integer = mysqlcmd.ExecuteNonQuery()
            connDB.Close()
            If n = 0 Then
                Return False
            End If

            ' The row variable still refers to the old table's row after the cache is cleared, so
            ' its file name stays readable.
            ClearNDFInfo()

            ' The file is removed only after the database row is gone. If the file deletion
            ' throws, the row is already deleted and False is returned.
            Dim filename As String = CheckNoteFilePath(row("FFileName"))
            If IO.File.Exists(filename) Then
                IO.File.Delete(filename)
            End If
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "22009", "删除模板文件失败。", "")
            Return False
        Finally
            If connDB.State <> ConnectionState.Closed Then connDB.Close()
        End Try
    End Function

    ''' <summary>
    ''' 检查模板文件路径，如果模板文件不包含路径则加上默认的路径。
    ''' </summary>
    ''' <param name="filename">模板文件名</param>
    Friend Function CheckNoteFilePath(ByVal filename As String) As String
        ' Any name that already contains the template folder anywhere is returned unchanged. For
        ' example, "a.ndf" becomes NDFPath & "a.ndf".
        If filename = String.Empty Then Return String.Empty
        If filename.IndexOf(NDFPath) = -1 Then
            Return NDFPath & filename
        End If
        Return filename
    End Function

    ''' <summary>
    ''' Drops the template-list cache and forces a garbage collection.
    ''' </summary>
    Private Sub ClearNDFInfo()
        mdtNDFFiles = Nothing
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Same pattern as UpdateNoteInfo, but against t_NoteType: fileid here is matched to
    ''' FNoteTypeID. fieldsValue is likewise inserted verbatim.
    ''' </summary>
    Friend Function UpdateNoteType(ByVal fileid As Integer, ByVal fieldsValue As String) As Boolean
        If fileid <= 0 Or fieldsValue = String.Empty Then Return False
        Dim mandacnn As OleDb.OleDbConnection
        mandacnn = getNDFConnection()
        Try
            Dim mysqlcmd As New OleDb.OleDbCommand("Update t_NoteType Set " & _
                    fieldsValue & " Where FNoteTypeID=" & fileid.ToString, mandacnn)
            mandacnn.Open()
            Dim n As Integer = mysqlcmd.ExecuteNonQuery()
            mandacnn.Close()
            If n = 0 Then
                MessageBox.Show("更新模板信息失败。", "信息提示")
                Return False
            End If
            ClearNDFInfo()
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "22007", "更新模板信息失败。", "")
            Return False
        Finally
            If mandacnn.State <> ConnectionState.Closed Then
                mandacnn.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Works as an upsert into the table chosen by iniType: it updates the key first and inserts it
    ''' only if no row matched. Unknown types return False without touching the database.
    ''' </summary>
    Friend Function setNotePrintINI(ByVal iniType As NotePrintINI, ByVal key As String, ByVal value As String) As Boolean
        Dim connDB As OleDb.OleDbConnection = getNDFConnection()
        Try
            Dim tName As String = ""
            Select Case iniType
                Case NotePrintINI.PrintTestOption
                    tName = "t_PrintTestOption"
                Case NotePrintINI.CommonInfo
                    tName = "t_CommonInfo"
                Case Else
                    Return False
            End Select
            Dim sql As String = "Update " & tName & " Set FValue=? Where FKey=?"
            Dim cmd As New OleDb.OleDbCommand(sql, connDB)
            cmd.Parameters.Add("FValue", OleDb.OleDbType.VarWChar).Value = value
            cmd.Parameters.Add("FKey", OleDb.OleDbType.VarWChar).Value = key
            connDB.Open()
            Dim i As Integer = cmd.ExecuteNonQuery()
            ' Returning here leaves the connection open, and the Finally block closes it.
            If i > 0 Then Return True
            sql = "Insert Into " & tName & " (FKey,FValue) Values(?,?)"
            cmd.CommandText = sql
            ' The parameters are rebuilt in the insert's column order because OLE DB binds '?' by
            ' position.
            cmd.Parameters.Clear()
            cmd.Parameters.Add("FKey", OleDb.OleDbType.VarWChar).Value = key
            cmd.Parameters.Add("FValue", OleDb.OleDbType.VarWChar).Value = value
            i = cmd.ExecuteNonQuery()
            connDB.Close()
            Return i > 0
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "22016", "设置套打配置信息失败。", "")
            Return False
        Finally
            If connDB.State <> ConnectionState.Closed Then
                connDB.Close()
            End If
        End Try
    End Function

    Friend Function getNoteCitation() As DataTable
        ' Loaded once and reused, since no method here clears it.
        If Not dtNoteCitation Is Nothing Then Return dtNoteCitation

        Dim sql As String = "Select * From t_NoteCitation"
        dtNoteCitation = getNDFInfo(sql)
        If dtNoteCitation Is Nothing Then
            MessageBox.Show("从数据库获取模板信息出错。请尝试恢复套打数据库""UNDesign.mdb""。")
            Return Nothing
        End If
        Return dtNoteCitation
    End Function

    ''' <summary>
    ''' 获取一个单据类型对应的模板
    ''' </summary>
    Friend Function getNoteTypeFile(ByVal type As eNoteType) As DataRow
        Try
            ' The left join yields one row per matching type. If the type has no linked template,
            ' the t_NoteFiles columns in that row are DBNull.
            Dim sql As String = "Select t_NoteFiles.* From t_NoteType Left Join t_NoteFiles" _
                & " On t_NoteType.FFileID=t_NoteFiles.FFileID Where t_NoteType.FNoteTypeID=" & CLng(type)
            Dim dt As DataTable = getNDFInfo(sql)
            If dt Is Nothing Then Return Nothing
            ' Requires exactly one row: no match and several matches both give Nothing. Errors
            ' here are only logged, with no message shown.
            If dt.Rows.Count <> 1 Then Return Nothing
            Return dt.Rows(0)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads a setting from the table chosen by iniType. A missing key is inserted with
    ''' DefaultValue and DefaultValue is returned, so later reads find the row.
    ''' </summary>
    Friend Function getNotePrintINI(ByVal iniType As NotePrintINI, ByVal key As String, ByVal DefaultValue As String) As String
        Dim connDB As OleDb.OleDbConnection = getNDFConnection()
        Try
            Dim tName As String = ""
            Select Case iniType
                Case NotePrintINI.PrintTestOption
                    tName = "t_PrintTestOption"
                Case NotePrintINI.CommonInfo
                    tName = "t_CommonInfo"
                Case Else
                    Return DefaultValue
            End Select
            ' Single quotes in the key are doubled for the literal. The read goes through
            ' getNDFInfo, while the insert below uses connDB directly.
            Dim sql As String = "Select * From " & tName & " Where FKey='" & key.Replace("'", "''") & "'"
            Dim dt As DataTable = getNDFInfo(sql)
            If dt Is Nothing Then Return DefaultValue
            If dt.Rows.Count = 0 Then
                sql = "Insert Into " & tName & " (FKey,FValue) Values(?,?)"
                Dim cmd As New OleDb.OleDbCommand(sql, connDB)
                cmd.Parameters.Add("FKey", OleDb.OleDbType.VarWChar).Value = key
                cmd.Parameters.Add("FValue", OleDb.OleDbType.VarWChar).Value = DefaultValue
                connDB.Open()
                cmd.ExecuteNonQuery()
                connDB.Close()
                ' Exit Try runs the Finally block and then falls through to return DefaultValue.
                Exit Try
            End If

            Dim v As String = VIsDBNulls(dt.Rows(0)("FValue"), 0)
            ' Only a non-empty stored value is returned. An empty value, or an error, falls
            ' through to DefaultValue.
            If v <> "" Then Return v
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "22015", "获取套打配置信息失败。", "")
        Finally
            If connDB.State <> ConnectionState.Closed Then
                connDB.Close()
            End If
        End Try
        Return DefaultValue
    End Function

    ''' <summary>
    ''' Upsert of the print-head offset for one printer. It updates by FPrinterName first and
    ''' inserts when no row matched. An empty printer name returns False.
    ''' </summary>
    Friend Function setPrinterAdjust(ByVal mPrintName As String, ByVal AdjustX As Integer, ByVal AdjustY As Integer) As Boolean
        Dim connDB As OleDb.OleDbConnection = getNDFConnection()
        Try
            If mPrintName = String.Empty Then Return False
            Dim sql As String = "Update t_PrinterAdjust Set FAdjustX=" & _
                AdjustX & ",FAdjustY=" & AdjustY & _
                "  Where FPrinterName=?"
            Dim cmd As New OleDb.OleDbCommand(sql, connDB)
            cmd.Parameters.Add("FPrinterName", OleDb.OleDbType.VarWChar).Value = mPrintName
            connDB.Open()
            Dim i As Integer = cmd.ExecuteNonQuery()
            If i > 0 Then Return True
            ' The insert lists no columns, so it relies on t_PrinterAdjust's column order: printer
            ' name, an empty text column, X, then Y. The FPrinterName parameter already on the
            ' command fills the '?'.
            sql = "Insert Into t_PrinterAdjust Values(?,'',"
            sql = sql & AdjustX & "," & AdjustY & ")"
            cmd.CommandText = sql
            i = cmd.ExecuteNonQuery()
            connDB.Close()
            Return i > 0
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "22016", "设置打印头偏移失败。", "")
            Return False
        Finally
            If connDB.State <> ConnectionState.Closed Then
                connDB.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the matching rows only when at least one exists. An empty name, a query error or no
    ''' match all give Nothing.
    ''' </summary>
    Friend Function getPrinterAdjust(ByVal mPrintName As String) As DataTable
        Try
            If mPrintName = String.Empty Then Return Nothing
            Dim sql As String = "Select * From  t_PrinterAdjust Where FPrinterName='" & mPrintName.Replace("'", "''") & "'"
            Dim dt As DataTable = getNDFInfo(sql)
            If dt Is Nothing Then Return Nothing
            If dt.Rows.Count = 0 Then Return Nothing
            Return dt
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "22017", "获取套打设置中打印头偏移失败。", "")
            Return Nothing
        End Try
    End Function

End Module
