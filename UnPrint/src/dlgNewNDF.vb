' Dialog that collects a template type and a name, either for a new template or for saving an
' existing one under another name. Load fills the type list from t_NoteType, and in SaveAs mode it
' preselects the type and name given to the constructor. On OK, the name is checked against the
' existing template list from getNDFFiles. Only a type and name pair not already in that list is
' stored in NoteTypeID and NoteName, and the dialog then closes with OK.
Imports System.Data

Public Class dlgNewNDF
    Private mNoteTypeID As Integer
    Private mNoteName As String
    ''' <summary>
    ''' Set at construction; it chooses the window title and whether Load preselects the caller's
    ''' type and name.
    ''' </summary>
    Private MyType As dlgType
    Public Enum dlgType
        NewNDF
        SaveAs
    End Enum

    Public ReadOnly Property NoteTypeID() As Integer
        Get
            Return mNoteTypeID
        End Get
    End Property

    Public ReadOnly Property NoteName() As String
        Get
            Return mNoteName
        End Get
    End Property

    Public Sub New(ByVal type As dlgType, ByVal notetypeid As Integer, ByVal notename As String)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        MyType = type
        If MyType = dlgType.NewNDF Then
            Me.Text = "新建模板"
        Else
            Me.Text = "模板另存为"
        End If
        ' These hold the caller's values until OK replaces them with the user's choice, so after a
        ' cancel the properties still return what was passed in.
        mNoteTypeID = notetypeid
        mNoteName = notename
        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    Private Sub dlgNewNDF_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strSQL As String
        Dim mydatatable As DataTable
        ' Only positive type IDs are listed, so type 0 can never be chosen here.
        strSQL = _
        "Select FNoteTypeID,FNoteTypeName " + _
        "From t_NoteType " + _
        "Where FNoteTypeID>0"
        mydatatable = getNDFInfo(strSQL)
        If mydatatable Is Nothing Then Me.DialogResult = DialogResult.Cancel

        Try
            With cbxNoteType
                .DataSource = mydatatable.DefaultView
                .ValueMember = "FNoteTypeID"
                .DisplayMember = "FNoteTypeName"
                If MyType = dlgType.SaveAs Then
                    .SelectedValue = mNoteTypeID
                    txtNoteName.Text = mNoteName
                    txtNoteName.SelectAll()
                End If
            End With
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If txtNoteName.Text.Trim = String.Empty Then
            MessageBox.Show("单据名称不能为空。", "信息提示")
            txtNoteName.Focus()
            Exit Sub
        End If
        Dim myDataTable As DataTable = getNDFFiles()
        If myDataTable Is Nothing Then
            Me.DialogResult = DialogResult.Cancel
            Exit Sub
        End If
        Try
            Dim myRows As DataRow()
            ' Single quotes in the name are doubled so that a name like a'b stays one string
            ' literal in the DataTable filter; a row matches only when both the type and the name
            ' are equal.
            Dim strQuery As String = "FNoteTypeID=" + cbxNoteType.SelectedValue.ToString + _
            " And FNoteName='" + txtNoteName.Text.Replace("'", "''") + "'"
            myRows = myDataTable.Select(strQuery)
            If myRows.Length > 0 Then '找到了同类同名的模板。
                MessageBox.Show("单据名称已存在，请更改单据名称。", "信息提示")
                txtNoteName.Focus()
                txtNoteName.SelectAll()
                Exit Sub
            End If
            ' The stored values change only after the duplicate check has passed.
            mNoteTypeID = CInt(cbxNoteType.SelectedValue)
            mNoteName = txtNoteName.Text
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Me.DialogResult = DialogResult.Cancel
        End Try
    End Sub

    Private Sub txtNoteName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoteName.TextChanged
        ' Keeps OK disabled while the name is empty or only spaces, matching the check in
        ' cmdOK_Click.
        cmdOK.Enabled = (txtNoteName.Text.Trim <> String.Empty)
    End Sub

End Class
