''' <summary>
''' Lets the user pick a saved print template, optionally filtered by template type, and hands its
''' file ID and file name back to the caller. Load fills the type combo box and then LoadNotes fills
''' the list. Each list item's Tag carries "FFileID|FFileName", which the edit guard, delete and
''' confirm handlers split to find the record. Confirming stores both parts in fields read through
''' FileID and FileName, and sets DialogResult to OK; a failed data fetch during loading sets it to
''' Cancel instead.
''' </summary>
Public Class dlgOpenNote

    '===============================================================================
    '= 类型名：dlgOpenNote()
    '= 作  用：显示模板列表
    '===============================================================================

    Private blnTypeLoaded As Boolean = False
    Private mFileID As Integer
    Private mFileName As String

    Private Sub dlgOpenNote_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dtNoteType As DataTable
        Dim drNoteType As DataRow
        Dim dvNoteType As DataView

        ' Only real types (ID above 0) come from the table, which leaves 0 free for the "all
        ' types" entry.
        dtNoteType = getNDFInfo("Select * From t_NoteType Where FNoteTypeID>0")
        If dtNoteType Is Nothing Then
            Me.DialogResult = DialogResult.Cancel
            Exit Sub
        End If

        Try
            drNoteType = dtNoteType.NewRow
            With drNoteType
                .BeginEdit()
                ' Adds ID 0 named "所有类型" (all types); LoadNotes treats 0 as "no filter".
                .Item("FNoteTypeID") = 0
                .Item("FNoteTypeName") = "所有类型"
                .EndEdit()
            End With
            dtNoteType.Rows.Add(drNoteType)

            dvNoteType = dtNoteType.DefaultView
            ' Sorting by ID puts the ID 0 row first in the combo box.
            dvNoteType.Sort = "FNoteTypeID"
            With cbxNoteType
                .DataSource = dvNoteType
                .DisplayMember = "FNoteTypeName"
                .ValueMember = "FNoteTypeID"
            End With
            cbxNoteType.SelectedValue = 0
        Catch objException As Exception
            WriteErrorLogs(objException.ToString)
            MsgShow(objException, "220009", "加载模板类型信息失败。", "")
        End Try

        ' Set even when binding failed, so later type changes still reload the list.
        blnTypeLoaded = True
        Call LoadNotes()
    End Sub

    Private Sub LoadNotes()
        Dim dtNote As DataTable
        Dim drNote() As DataRow
        Dim drItem As DataRow
        Dim lviItem As ListViewItem
        Dim strWhere As String
        Dim i As Integer

        ' The file list is fetched again on every reload, so it reflects deletions done through
        ' DeleteNoteInfo.
        dtNote = getNDFFiles()
        If dtNote Is Nothing Then
            Me.DialogResult = DialogResult.Cancel
            Exit Sub
        End If

        Try
            ' An empty filter makes Select return all rows; type 3, for example, gives
            ' "FNoteTypeID=3".
            strWhere = IIf(cbxNoteType.SelectedValue = 0, "", "FNoteTypeID=" & cbxNoteType.SelectedValue.ToString)
            Me.lstNote.Items.Clear()
            drNote = dtNote.Select(strWhere)
            For i = 0 To drNote.Length - 1
                drItem = drNote(i)
                lviItem = New ListViewItem
                With lviItem
                    .Text = drItem("FNoteName")
                    ' Packs ID and file name together, e.g. "12|a.ndf"; the other handlers split
                    ' on "|" to read them back.
                    .Tag = drItem("FFileID").ToString + "|" + drItem("FFileName")
                End With
                lstNote.Items.Add(lviItem)
            Next
        Catch objException As Exception
            WriteErrorLogs(objException.ToString)
            MsgShow(objException, "220008", "加载模板列表信息失败。", "")
        End Try
    End Sub

    Private Sub cbxNoteType_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxNoteType.SelectedValueChanged
        If blnTypeLoaded Then
            Call LoadNotes()
        End If
    End Sub

    Private Sub lstNote_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lstNote.BeforeLabelEdit
        Dim dtNote As DataTable
        Dim drNote() As DataRow
        Dim strFileID As String

        dtNote = getNDFFiles()
        If dtNote Is Nothing Then
            Exit Sub
        End If

        Try
            strFileID = lstNote.Items(e.Item).Tag
            ' Only the ID part before "|" is used to find the record in the freshly fetched table.
            drNote = dtNote.Select("FFileID=" & strFileID.Split("|"c)(0))
            ' If no record matches, the rename goes ahead unchecked.
            If drNote.Length = 0 Then
                Exit Sub
            End If

            ' Templates flagged FIsSystem cannot be renamed; cancelling the edit keeps the old
            ' label.
            If drNote(0)("FIsSystem") Then
                MessageBox.Show("不能修改系统使用的模板。", "信息提示")
                e.CancelEdit = True
            End If
        Catch objException As Exception
            WriteErrorLogs(objException.ToString)
        End Try

    End Sub

    Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDelete.Click
        Dim intFileID As Integer
        Dim strFileID As String
        Dim dtNote As DataTable

        If lstNote.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        dtNote = getNDFFiles()
        If dtNote Is Nothing Then
            Exit Sub
        End If

        Try
            ' The default button is No, so pressing Enter does not delete.
            If MessageBox.Show("确定要删除套打单据 [" & lstNote.SelectedItems.Item(0).Text & "] 吗？", "信息提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                Exit Sub
            End If

            strFileID = lstNote.SelectedItems.Item(0).Tag
            ' Parses the ID from a Tag such as "12|a.ndf", giving 12.
            intFileID = CInt(strFileID.Split("|"c)(0))
            DeleteNoteInfo(intFileID)

            '重新装载套打单据列表
            LoadNotes()
        Catch objException As Exception
            WriteErrorLogs(objException.ToString)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strFileID As String
        Dim sarFile() As String
        If lstNote.SelectedItems.Count = 0 Then
            MessageBox.Show("请选择您要打开的模板。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Try
            strFileID = lstNote.SelectedItems.Item(0).Tag
            sarFile = strFileID.Split("|"c)
            ' For "12|a.ndf" this stores 12 and "a.ndf".
            mFileID = CInt(sarFile(0))
            mFileName = sarFile(1)
            ' Setting DialogResult closes the dialog when it is shown modally; the caller then
            ' reads FileID and FileName.
            Me.DialogResult = DialogResult.OK
        Catch objException As Exception
            WriteErrorLogs(objException.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the stored integer ID as text; it reads "0" until a template is confirmed.
    ''' </summary>
    Public ReadOnly Property FileID() As String
        Get
            Return mFileID
        End Get
    End Property

    Public ReadOnly Property FileName() As String
        Get
            Return mFileName
        End Get
    End Property

    Private Sub lstNote_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstNote.DoubleClick
        ' Double-clicking runs the same path as the OK button, including its no-selection prompt.
        btnOK_Click(btnOK, New System.EventArgs)
    End Sub
End Class
