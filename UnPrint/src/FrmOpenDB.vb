' Lets the user choose the folder that holds the data source files (*.UPD), checks it, and keeps
' it under the key in _keyName through ReadIni and WriteIni. On load the stored path is put back
' into cbaccfile. Both the browse button and the OK button run FindAccFile before saving. That
' check clears the box and shows an alert when no *.UPD file is found. OK sets DialogResult only
' after the checks and the write succeed.
Imports System.IO

Public Class FrmOpenDB
    ''' <summary>
    ''' 用于读取、修改或删除注册表项的Key名
    ''' </summary>
    ''' <remarks></remarks>
    Private _keyName As String = "OpenMDBPath"

    '====改变文件夹位置
    Private Sub btnll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnll.Click
        Try
            Dim SysDialog As New FolderBrowserDialog
            SysDialog.Description = labData.Text
            SysDialog.ShowNewFolderButton = False

            ' The browser opens at the typed folder when there is one; an empty box leaves the
            ' dialog's default start folder.
            If cbaccfile.Text <> "" Then SysDialog.SelectedPath = cbaccfile.Text
            If SysDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

            cbaccfile.Text = SysDialog.SelectedPath
            If Not SysDialog Is Nothing Then
                SysDialog = Nothing
            End If
            ' The chosen folder is saved only if it holds at least one *.UPD file; otherwise
            ' FindAccFile has already cleared the box and nothing is written.
            If Not FindAccFile("*.UPD") Then Exit Sub
            If Not WriteIni(_keyName, cbaccfile.Text, "") Then Exit Sub
        Catch exp As Exception
            PubModel.WriteErrorLogs(exp.ToString)
            PubModel.MsgShow(exp, "09005", "数据源文件路径不合法。", "")
        End Try
    End Sub

    '====查找Acc文件夹里面所有的ACC文件
    Private Function FindAccFile(ByVal msearchPattern As String) As Boolean
        Try
            ' An invalid or empty path makes DirectoryInfo or GetFiles throw; the catch logs it
            ' and returns False without any alert.
            Dim MpDirInfo As New DirectoryInfo(cbaccfile.Text)
            Dim MpArrFSInfo As FileInfo()
            MpArrFSInfo = MpDirInfo.GetFiles(msearchPattern)
            If MpArrFSInfo.Length = 0 Then
                Alert("没有找到数据源文件。")
                ' Clearing the box here stops a folder with no data files from being saved by a
                ' later click.
                cbaccfile.Text = ""
                Return False
            End If
            If Not MpDirInfo Is Nothing Then MpDirInfo = Nothing
            Return True
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            Return False
        End Try
    End Function
    '====查找指定的文件是否存在
    Private Function FindDBFile(ByVal mFilePath As String) As Boolean
        Try
            ' The folder and file name are joined with a backslash, e.g. "D:\bak" and "a.UPD" give
            ' "D:\bak\a.UPD".
            If Not System.IO.File.Exists(cbaccfile.Text & "\" & mFilePath) Then
                Alert("没有找到数据源文件。")
                cbaccfile.Text = ""
                Return False
            End If
            Return True
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            Return False
        End Try
    End Function

    Private Sub FrmFPath_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cbaccfile.Text = ReadIni(_keyName, "")
    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        ' The empty and existence checks run only while cbaccfile is visible; FindAccFile runs
        ' either way.
        If cbaccfile.Visible Then
            If Trim(cbaccfile.Text) = "" Then
                Alert("请先指定数据源文件路径！")
                cbaccfile.Focus()
                Exit Sub
            End If
            If Not Directory.Exists(cbaccfile.Text) Then
                Alert("文件路径不合法。")
                cbaccfile.Focus()
                cbaccfile.SelectAll()
                Exit Sub
            End If
        End If
        If Not FindAccFile("*.UPD") Then Exit Sub
        ' Drop one trailing backslash so the saved path does not end with a separator, e.g.
        ' "D:\bak\" is saved as "D:\bak". A drive root such as "D:\" keeps its backslash.
        If Microsoft.VisualBasic.Right(Trim(cbaccfile.Text), 1) = "\" AndAlso Microsoft.VisualBasic.Right(Trim(cbaccfile.Text), 2) <> ":\" Then
            cbaccfile.Text = Microsoft.VisualBasic.Left(Trim(cbaccfile.Text), Len(Trim(cbaccfile.Text)) - 1)
        End If
        If Not WriteIni(_keyName, cbaccfile.Text, "") Then Exit Sub
        ' Setting DialogResult closes a modally shown form, so a failed write leaves the dialog
        ' open.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butexit.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Try
            ' A failure to load the icon is only logged, so the form is still built.
            Me.Icon = PubModel.GetIcon()
        Catch exp As Exception
            PubModel.WriteErrorLogs(exp.ToString())
        End Try
    End Sub
End Class
