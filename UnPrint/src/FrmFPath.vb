' Lets the user choose the folder that holds the account database files and, for one database
' type, a second folder holding a system database file. It checks that the expected files exist
' there and saves the paths to INI settings. Load reads the type into mDBType, fills both boxes
' from the INI and hides the second row for type 4. The browse buttons check and save a path as
' soon as one is picked. Enter checks the visible paths again, removes a trailing backslash,
' saves, and closes the dialog with OK.
Option Explicit On
Public Class FrmFPath

    ''' <summary>
    ''' Set in Load and read by every click handler. 4 means one folder whose file pattern depends
    ''' on g_SoftTag; 3 means two folders with fixed file names. Any other value skips all file
    ''' checks.
    ''' </summary>
    Dim mDBType As Integer

    Private Sub btnll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnll.Click
        ' 局部变量。
        Dim frm As FolderBrowserDialog

        Try
            frm = New FolderBrowserDialog
            frm.Description = labData.Text
            frm.ShowNewFolderButton = False
            ' Opens the browser at the current path, so choosing again starts where the user left
            ' off.
            If cbaccfile.Text <> "" Then frm.SelectedPath = cbaccfile.Text
            ' On cancel, the textbox and the INI stay unchanged.
            If frm.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            cbaccfile.Text = frm.SelectedPath
            If Not frm Is Nothing Then frm = Nothing

            ' The path is saved only after the check for the current type passes. For other
            ' mDBType values, or g_SoftTag values not listed, no check runs and the path is saved
            ' directly.
            Select Case mDBType
                Case 4
                    'kingdee
                    Select Case g_SoftTag
                        Case 2, 14
                            If Not FindAccFile("*.ais") Then Exit Sub
                        Case 15
                            If Not FindAccFile("*.GDB") Then Exit Sub
                        Case 27 'sage
                            If Not FindAccFile("ZT*.MDB") Then Exit Sub
                    End Select
                Case 3
                    'usoft
                    If Not FindDBFile("UFDATA.MDB") Then Exit Sub
            End Select

            If Not WriteIni(g_SIniKeyName, cbaccfile.Text, "") Then Exit Sub
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "09005", "账套数据库文件路径不合法。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Searches only the top level of the folder in cbaccfile for the wildcard pattern; for
    ''' example, "ZT*.MDB" matches "ZT001.MDB". When nothing matches, it alerts and clears the box,
    ''' so a later Enter stops at the empty-path check. Exceptions, such as a missing folder, are
    ''' logged and return False without an alert.
    ''' </summary>
    Private Function FindAccFile(ByVal msearchPattern As String) As Boolean
        Dim di As System.IO.DirectoryInfo
        Dim aryFi As System.IO.FileInfo()

        Try
            di = New System.IO.DirectoryInfo(cbaccfile.Text)
            aryFi = di.GetFiles(msearchPattern)
            If aryFi.Length = 0 Then
                Alert("没有找到账套数据库文件。")
                cbaccfile.Text = ""
                Return False
            Else
                If Not di Is Nothing Then di = Nothing
                Return True
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Joins the folder and the exact file name with a backslash. On a miss it clears cbaccfile,
    ''' the same as FindAccFile.
    ''' </summary>
    Private Function FindDBFile(ByVal mFilePath As String) As Boolean
        Try
            If Not System.IO.File.Exists(cbaccfile.Text & "\" & mFilePath) Then
                Alert("没有找到账套数据库文件。")
                cbaccfile.Text = ""
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same check as FindDBFile, but it reads and clears cbfile, the system-database box.
    ''' </summary>
    Private Function FindSysFile(ByVal mSysFile As String) As Boolean
        Try
            If Not System.IO.File.Exists(cbfile.Text & "\" & mSysFile) Then
                Alert("没有找到系统数据库文件。")
                cbfile.Text = ""
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return False
        End Try
    End Function

    Private Sub btnll_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnll_1.Click
        ' 局部变量。
        Dim frm As FolderBrowserDialog
        Try

            frm = New FolderBrowserDialog
            frm.Description = labSys.Text
            frm.ShowNewFolderButton = False
            If cbfile.Text <> "" Then frm.SelectedPath = cbfile.Text
            If frm.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            cbfile.Text = frm.SelectedPath
            If Not frm Is Nothing Then frm = Nothing

            ' For type 4 nothing is checked or saved, because Load hides this row. For type 3 the
            ' path is stored only when UFSYSTEM.MDB is present.
            Select Case mDBType
                Case 4
                Case 3
                    If Not FindSysFile("UFSYSTEM.MDB") Then Exit Sub
                    If Not WriteIni(g_SIniSysKeyNa, cbfile.Text, "") Then Exit Sub
            End Select
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "09006", "系统数据库文件路径不合法。", "")
        End Try
    End Sub

    Private Sub FrmFPath_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 局部变量。
        Dim mGLSoftName As String

        ' Restores the second row on every load; only type 4 hides it again below.
        labSys.Visible = True
        cbfile.Visible = True
        btnll_1.Visible = True
        ' g_SoftNameID must hold a number after its first underscore; for example, "x_3" gives 3
        ' through implicit conversion.
        mDBType = g_SoftNameID.Split("_")(1)
        mGLSoftName = GetGLSoftNames()
        labData.Text = mGLSoftName & "账套数据库所在文件夹："
        cbaccfile.Text = ReadIni(g_SIniKeyName, "")

        Select Case mDBType
            Case 4
                labSys.Visible = False
                cbfile.Visible = False
                btnll_1.Visible = False
                ' Moves the buttons up and shrinks the form to cover the hidden row.
                btnEnter.Location = New Point(194, 69)
                Butexit.Location = New Point(278, 69)
                Me.Size = New Size(359, 130)
            Case 3
                labSys.Text = mGLSoftName & "UFSYSTEM.MDB所在文件夹："
                cbfile.Text = ReadIni(g_SIniSysKeyNa, "")
        End Select
    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        ' Only visible boxes are validated, so type 4 never requires a system path.
        If cbaccfile.Visible Then
            If Trim(cbaccfile.Text) = "" Then
                Alert("请先指定账套数据库文件路径！")
                cbaccfile.Focus()
                Exit Sub
            Else
                If Not IO.Directory.Exists(cbaccfile.Text) Then
                    Alert("文件路径不合法。")
                    cbaccfile.Focus()
                    cbaccfile.SelectAll()
                    Exit Sub
                End If
            End If
        End If
        If cbfile.Visible Then
            If Trim(cbfile.Text) = "" Then
                Alert("请先指定系统数据库文件路径！")
                cbfile.Focus()
                Exit Sub
            Else
                If Not IO.Directory.Exists(cbfile.Text) Then
                    Alert("文件路径不合法。")
                    cbfile.Focus()
                    cbfile.SelectAll()
                    Exit Sub
                End If
            End If
        End If

        ' Runs the file checks again, because the user may have typed a path instead of browsing.
        Select Case mDBType
            Case 4
                Select Case g_SoftTag
                    Case 2, 14
                        If Not FindAccFile("*.ais") Then Exit Sub
                    Case 15
                        If Not FindAccFile("*.GDB") Then Exit Sub
                    Case 27 'sage
                        If Not FindAccFile("ZT*.MDB") Then Exit Sub
                End Select
            Case 3
                If Not FindSysFile("UFSYSTEM.MDB") Then Exit Sub
                If Not FindDBFile("UFDATA.MDB") Then Exit Sub
                ' Removes one trailing backslash so the stored path has none; for example,
                ' "C:\Data\" becomes "C:\Data".
                If Microsoft.VisualBasic.Right(Trim(cbfile.Text), 1) = "\" Then
                    cbfile.Text = Microsoft.VisualBasic.Left(Trim(cbfile.Text), Microsoft.VisualBasic.Len(Trim(cbfile.Text)) - 1)
                End If
                If Not WriteIni(g_SIniSysKeyNa, cbfile.Text, "") Then Exit Sub
        End Select

        If Microsoft.VisualBasic.Right(Trim(cbaccfile.Text), 1) = "\" Then
            cbaccfile.Text = Microsoft.VisualBasic.Left(Trim(cbaccfile.Text), Microsoft.VisualBasic.Len(Trim(cbaccfile.Text)) - 1)
        End If
        ' The account path is written last. DialogResult is set only after every write succeeds,
        ' and setting it closes the modal dialog.
        If Not WriteIni(g_SIniKeyName, cbaccfile.Text, "") Then Exit Sub
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butexit.Click
        ' Closes without saving here, but paths saved earlier by the browse buttons stay in the
        ' INI.
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Public Sub New()
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Try
            ' A failure to load the icon is logged and does not stop the form from opening.
            Me.Icon = GetIcon()
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try

    End Sub
End Class
