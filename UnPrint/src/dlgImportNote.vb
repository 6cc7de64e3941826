' Lets the user pick a template file, validates it and registers it under a chosen name. Browsing
' or leaving the path box runs CheckFile, which loads the file into note and looks up its type in
' t_NoteType to fill the type label. ImportNDF repeats that check, records the name through
' addNoteFile, then writes note with SaveBinary, and calls DeleteNoteInfo if the save fails. The
' mShowErr flag decides whether CheckFile reports problems in message boxes. It is set when the
' path text changes or an import starts, and cleared after most shown errors so that one failure
' is reported once.
Imports System.IO

Public Class dlgImportNote
    ''' <summary>
    ''' When True, CheckFile shows its errors in message boxes; when False, it fails without telling
    ''' the user.
    ''' </summary>
    Private mShowErr As Boolean = False

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Try
            Dim dlgOpen As New OpenFileDialog
            dlgOpen.Filter = "模板文件(*.ndf)|*.ndf|所有文件(*.*)|*.*"
            dlgOpen.Title = "引入模板文件"
            Dim iResult As DialogResult = dlgOpen.ShowDialog
            If iResult <> DialogResult.OK Then
                Exit Sub
            End If
            txtFile.Text = dlgOpen.FileName
            ' CheckFile has already loaded the file into note here, so the name stored in the
            ' template is offered as the default registration name.
            If CheckFile() Then
                txtName.Focus()
                txtName.Text = note.NoteName
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "22012", "查找模板文件失败。", "")
        End Try
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        ImportNDF(False)
    End Sub

    Private Sub btnImportConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportConnection.Click
        ImportNDF(True)
    End Sub

    ''' <summary>
    ''' When bContinue is True, the dialog stays open and its fields are cleared so another template
    ''' can be imported; when False, a successful save closes the dialog with OK.
    ''' </summary>
    Private Sub ImportNDF(ByVal bContinue As Boolean)
        If txtFile.Text = String.Empty Then
            MessageBox.Show("请选择正确的文件名。", "信息提示")
            txtName.Focus()
            Exit Sub
        End If
        ' Forces CheckFile to report its errors, since the same path may already have been checked
        ' silently.
        mShowErr = True
        If Not CheckFile() Then Exit Sub
        Try
            Dim strName As String = txtName.Text.Trim
            If strName = String.Empty Then
                MessageBox.Show("请输入要登记的名称。", "信息提示")
                Exit Sub
            End If
            ' The registered name replaces the name inside the loaded template and also forms the
            ' file name, so "Sales" is saved as "Sales.ndf".
            note.NoteName = strName
            Dim nodef As NoteFileNew
            nodef.NoteType = note.NoteType
            nodef.NoteName = note.NoteName
            nodef.FileName = strName + ".ndf"
            Dim nResult As Integer = addNoteFile(nodef)
            ' A result of 0 from addNoteFile stops the import; any other value is kept so it can
            ' be passed to DeleteNoteInfo if saving fails.
            If nResult = 0 Then Exit Sub
            If note.SaveBinary(CheckNoteFilePath(nodef.FileName)) Then
                MessageBox.Show("引入模板成功。", "信息提示")
                If Not bContinue Then Me.DialogResult = DialogResult.OK
                txtFile.Text = ""
                labType.Text = ""
                txtName.Text = ""
            Else
                ' Removes the entry added by addNoteFile, because the template file for it could
                ' not be written.
                DeleteNoteInfo(nResult)
                MessageBox.Show("保存模板失败。", "信息提示")
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "22010", "引入模板失败。", "")
        End Try
    End Sub

    Private Sub txtFile_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFile.LostFocus
        CheckFile()
    End Sub

    '检查输入模板文件是否有效。
    Private Function CheckFile() As Boolean
        ' Returns True only when the path names an existing file, LoadFile reports 2, and the
        ' file's non-zero note type exists in t_NoteType; most other outcomes clear the type label
        ' and return False.
        Dim strFlag As String = txtFile.Text.Trim
        If strFlag = String.Empty Then Return False
        If File.Exists(strFlag) = False Then
            If mShowErr Then
                MessageBox.Show("指定的文件不存在。", "信息提示")
            End If
        Else
            Try
                Dim IResult As Integer = note.LoadFile(strFlag)
                ' Any LoadFile result other than 2 is treated as an unsupported format.
                If IResult <> 2 Then
                    If mShowErr Then
                        MessageBox.Show("不支持的文件格式。", "信息提示")
                    End If
                Else
                    ' A note type of 0 skips the lookup and falls through to the unsupported
                    ' template type message.
                    If note.NoteType <> 0 Then
                        '检查单据类型是否有效
                        Dim strSQL As String
                        ' The type is an Integer taken from the loaded file, so CStr puts only a
                        ' number into the query.
                        strSQL = "Select * From t_NoteType Where FNoteTypeID=" + CStr(note.NoteType)
                        Dim myDataTable As DataTable = getNDFInfo(strSQL)
                        If Not (myDataTable Is Nothing) Then
                            If myDataTable.Rows.Count <> 0 Then
                                labType.Text = CStr(myDataTable.Rows(0)("FNoteTypeName"))
                                ' Selects the name text so the user can type over the suggested
                                ' name directly.
                                txtName.SelectAll()
                                Return True
                            End If
                        End If
                    End If
                    '单据类型无效
                    If mShowErr Then
                        MessageBox.Show("不支持的模板类型。", "信息提示")
                        ' Clearing the flag keeps later automatic checks silent until the path is
                        ' edited again or an import is attempted.
                        mShowErr = False
                    End If
                    labType.Text = String.Empty
                    Return False
                End If
            Catch ex As Exception
                WriteErrorLogs(ex.ToString)
                If mShowErr Then
                    MsgShow(ex, "22011", "检查模板文件失败。", "信息提示")
                    mShowErr = False
                End If
                Return False
            End Try
        End If
        '执行到这里，说明文件名无效。
        If mShowErr Then
            mShowErr = False
        End If
        labType.Text = String.Empty
        Return False
    End Function

    Private Sub txtFile_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFile.TextChanged
        ' Any edit to the path turns error messages back on for the next check.
        mShowErr = True
    End Sub
End Class
