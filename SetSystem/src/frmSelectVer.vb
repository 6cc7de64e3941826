' Lets the user pick a software version from a tree built from an encrypted XML config, and manage
' named server-configuration schemes kept as rows in the XML ini file at IniPath. On load, the
' config is decrypted in place, read into two tables, then encrypted again; LoadInfo and
' LoadVerions turn the tables into parent and child tree nodes. Choosing a scheme fills the shared
' g_ globals from its stored connect row. OK either overwrites those globals from the selected
' node or keeps them, then opens a follow-up dialog chosen by g_SoftNameID.
Imports SetSystem.Common
Imports System.IO

Public Class frmSelectVer
    Dim SoftVerPath As String = AppPath() & "UNSysVer.config"
    ''' <summary>
    ''' Passed as the key to both DecryptFile and EncryptFile, so the file is decrypted and
    ''' re-encrypted with the same value.
    ''' </summary>
    Dim VerKeys As String = "WefGvdoM"
    Dim dtSoftInfo As DataTable
    Dim dtSoftVer As DataTable

    Private Sub frmSelectVer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stays True only between decryption and re-encryption, so the Finally block re-encrypts
        ' the file if reading fails midway.
        Dim bDecrypted As Boolean = False
        Try
            Try
                If Me.IsInstanceRunning() Then '检查是否有多个实例
                    MessageBox.Show("服务器配置工具已经运行。", "提醒", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    GC.Collect()
                    Application.Exit()
                    Environment.Exit(0)
                End If
                Application.EnableVisualStyles() '启用控件外观样式
            Catch ex As Exception

            End Try

            ' A missing config leaves the tree and scheme list empty, because the rest of the load
            ' never runs.
            If File.Exists(SoftVerPath) = False Then Exit Sub
            Crypt = New Encrypto("Rijndael")
            Crypt.SourceFileName = SoftVerPath
            Crypt.DecryptFile(VerKeys)
            bDecrypted = True
            Dim ds As New DataSet
            ds.ReadXml(SoftVerPath, XmlReadMode.ReadSchema)
            dtSoftInfo = ds.Tables("Softxl")
            dtSoftVer = ds.Tables("SoftVer")
            ' Re-encrypts as soon as the tables are in memory, before any UI work that could
            ' throw.
            Crypt.EncryptFile(VerKeys)
            bDecrypted = False
            LoadInfo()
            FillScheme()
            comboScheme.SelectedIndex = 0
        Catch oExp As Exception
            WriteErrorLogs(oExp.ToString)
        Finally
            If bDecrypted Then Crypt.EncryptFile(VerKeys)
        End Try
    End Sub
    ''' <summary>
    ''' Reads every Ini row keyed FSetSchemeName into the combo. When none exist, it writes a
    ''' default scheme row and calls itself once with False, so the recursion stops even if the
    ''' reload still finds nothing.
    ''' </summary>
    Private Sub FillScheme(Optional ByVal blAddDefaultScheme As Boolean = True)
        comboScheme.Items.Clear()
        Dim ds As New DataSet
        ds.ReadXml(IniPath, XmlReadMode.ReadSchema)
        If ds Is Nothing Then Exit Sub
        Dim dt As DataTable
        dt = ds.Tables("Ini")
        Dim j As Integer
        Dim aaa() As DataRow = dt.Select("FKeyName='FSetSchemeName'")
        If aaa.Length > 0 Then
            For j = 0 To aaa.Length - 1
                comboScheme.Items.Add(aaa(j).Item("FKeyValue"))
            Next
        End If
        If (comboScheme.Items.Count <= 0 And blAddDefaultScheme = True) Then
            WriteIni("FSetSchemeName", "（缺省方案）", True)
            FillScheme(False)
        End If
    End Sub
    ''' <summary>
    ''' Returns True when another process has the same name and the executing assembly path, with
    ''' "/" turned into "\", equals the current process's main module file name.
    ''' </summary>
    Private Function IsInstanceRunning() As Boolean
        Dim currentProcess As Process = Process.GetCurrentProcess() '得到当前正在运行的实例
        Dim processes As Process() = Process.GetProcessesByName(currentProcess.ProcessName) '得到所有实例
        For i As Integer = 0 To processes.Length - 1
            '比较所有实例与当前实例的ID，并判断当前执行程序的目录
            If (processes(i).Id <> currentProcess.Id AndAlso System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("/", "\") = currentProcess.MainModule.FileName) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Adds one root node per Softxl row whose ClassID is non-zero, tagged with that ClassID, then
    ''' attaches its versions. Rows with ClassID 0 are skipped.
    ''' </summary>
    Private Sub LoadInfo()
        If dtSoftInfo Is Nothing Then Exit Sub
        If dtSoftInfo.Rows.Count = 0 Then
            MessageBox.Show("配置文件错误，请重新安装软件！", msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        Try
            Dim aNode As TreeNode
            Dim nSoftID As Integer
            Dim sVerID As String = ""
            Dim sSoftName As String = ""
            Dim i As Integer
            For i = 0 To dtSoftInfo.Rows.Count - 1
                sVerID = CType(dtSoftInfo.Rows(i).Item("NameID"), String)
                sSoftName = CType(dtSoftInfo.Rows(i).Item("SoftName"), String)

                nSoftID = CType(dtSoftInfo.Rows(i).Item("ClassID"), Integer)
                If nSoftID <> 0 Then
                    aNode = New TreeNode(sSoftName)
                    aNode.Tag = nSoftID
                    tree.Nodes.Add(aNode)
                    LoadVerions(aNode)
                End If
            Next i
        Catch oExp As Exception
            WriteErrorLogs(oExp.ToString)
            MsgShow(oExp, "85002", "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Selects SoftVer rows whose ClassID matches the parent's tag. A child is added only when the
    ''' second "_" part of VerNameID is "1", for example "x_1" but not "x_0". A VerNameID without
    ''' "_" throws, which is logged with code 85003 and stops the remaining rows.
    ''' </summary>
    Private Sub LoadVerions(ByVal aNode As TreeNode)
        Try
            Dim sPopID As DataRow() = dtSoftVer.Select("ClassID='" & aNode.Tag & "'")
            If sPopID Is Nothing Then Exit Sub
            Dim i As Integer

            Dim nSoftVerID As Integer
            Dim sVerID As String = ""
            Dim sSoftVerName As String = ""
            For i = 0 To sPopID.Length - 1
                nSoftVerID = CType(sPopID(i).Item("SoftID"), Integer)
                sVerID = CType(sPopID(i).Item("VerNameID"), String)
                sSoftVerName = CType(sPopID(i).Item("SoftVerName"), String)
                If sVerID.Split("_"c)(1) = "1" Then
                    Dim tn As New TreeNode
                    tn.Text = sSoftVerName
                    ' The node name carries VerNameID and the tag carries SoftID; btnOk_Click
                    ' copies them into g_VerID and g_SoftNameID.
                    tn.Name = sVerID
                    tn.Tag = nSoftVerID
                    aNode.Nodes.Add(tn)
                End If
            Next i
        Catch oExp As Exception
            WriteErrorLogs(oExp.ToString)
            MsgShow(oExp, "85003", "", "")
        End Try
    End Sub
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            ' With no node selected, the globals set by comboScheme_SelectedIndexChanged are used
            ' as they stand.
            If Not tree.SelectedNode Is Nothing Then
                Dim strSoftName As String = tree.SelectedNode.Text
                ' Only nodes whose text contains "【SQL Server】" are accepted, so clicking a root
                ' product node is refused.
                If InStr(strSoftName, "【SQL Server】") = 0 Then
                    MessageBox.Show("请选择软件版本。", msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                g_SoftNameID = CStr(tree.SelectedNode.Tag)
                g_VerID = tree.SelectedNode.Name
                g_SoftName = strSoftName
                g_SchemeName = comboScheme.Text.Trim
            End If

            ' An empty ID means neither a node nor a matching scheme row supplied a version, so
            ' the form stays open.
            If g_SoftNameID = "" Then
                Exit Sub
            Else
                Select Case g_SoftNameID
                    ' IDs 36 and 37 open FrmsSysCnn. Every other ID opens FrmSQLIni.
                    Case CStr(36), CStr(37)
                        Dim fForm As New FrmsSysCnn
                        fForm.ShowDialog()
                    Case Else
                        Dim fForm As New FrmSQLIni
                        fForm.ShowDialog()
                End Select
            End If
            Me.Close()
        Catch oExp As Exception
            WriteErrorLogs(oExp.ToString)
        End Try

    End Sub

    Private Sub tree_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tree.AfterCollapse
        ' Selecting the node on expand or collapse makes OK and double-click act on the node the
        ' user just toggled.
        tree.SelectedNode = e.Node
    End Sub

    Private Sub tree_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tree.AfterExpand
        tree.SelectedNode = e.Node
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub tree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tree.DoubleClick
        btnOk_Click(sender, e)
    End Sub

    Private Sub btnSaveScheme_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveScheme.Click
        ' Captured before the dialog. If the combo was empty, nothing is written to the ini.
        Dim strSchemeNameOld As String = Microsoft.VisualBasic.Trim(comboScheme.Text)
        Dim fFrom As FrmSaveQueryScheme = Nothing

        Try
            fFrom = New FrmSaveQueryScheme
            With fFrom
                .m_strSchemeType = "服务器配置方案"
                .m_strSchemeName = Microsoft.VisualBasic.Trim(comboScheme.Text)
                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    comboScheme.Text = Microsoft.VisualBasic.Trim(.m_strSchemeName)
                Else
                    .Close()
                    fFrom = Nothing
                    strSchemeNameOld = ""
                    Exit Sub
                End If
            End With

            ' After writing the new name, the list is reloaded without adding a default, and the
            ' combo text is set back to the name shown before the dialog.
            If strSchemeNameOld <> "" Then
                WriteIni("FSetSchemeName", fFrom.m_strSchemeName, True)
                FillScheme(False)
                comboScheme.Text = strSchemeNameOld
            End If
        Catch oExp As Exception
            WriteErrorLogs(oExp.ToString)
            MsgShow(oExp, "12007", "另存为方案错误。", "")
        Finally
            If fFrom IsNot Nothing Then fFrom.Dispose()
        End Try
    End Sub

    Private Sub btnDeleteScheme_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteScheme.Click
        Try
            ' The default scheme written by FillScheme cannot be deleted, so the list never loses
            ' its fallback entry.
            If Microsoft.VisualBasic.Trim(comboScheme.Text) = "（缺省方案）" Then
                Alert("该方案为系统预设方案，不能删除！")
                Exit Sub
            End If

            ' Button2 ("No") is the default, so pressing Enter does not delete.
            If MessageBox.Show("确定要删除方案 [" & Microsoft.VisualBasic.Trim(comboScheme.Text) & "] 吗？", msgTitle, _
               MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
                Exit Sub
            End If

            If DeleteIni("FSetSchemeName", Microsoft.VisualBasic.Trim(comboScheme.Text), True) = True Then
                ' Reloads with the default flag on, so deleting the last scheme recreates the
                ' default before index 0 is selected.
                FillScheme()
                comboScheme.SelectedIndex = 0
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MessageBox.Show(ex.Message, msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub comboScheme_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboScheme.SelectedIndexChanged
        Try
            ' Clears the globals first, so a scheme with no matching connect row leaves OK with an
            ' empty g_SoftNameID.
            g_VerID = ""
            g_SoftNameID = ""
            lab.Text = ""
            g_SoftName = ""
            g_SchemeName = ""

            Dim ds As New DataSet
            ds.ReadXml(IniPath, XmlReadMode.ReadSchema)
            If ds Is Nothing Then Exit Sub
            Dim dt As DataTable
            dt = ds.Tables("Ini")
            Dim i As Integer
            Dim strText As String
            Dim aaa() As DataRow = dt.Select("FKeyName='SetServerConnect'")
            If aaa.Length > 0 Then
                strText = ""
                For i = 0 To aaa.Length - 1
                    strText = CStr(aaa(i).Item("FKeyValue"))
                    If strText = "" Then Continue For

                    ' A SetServerConnect value is "VerID|SoftNameID|SoftName|SchemeName". For
                    ' example, "v_1|12|Name|S1" matches scheme S1 and sets g_SoftNameID to "12".
                    ' Values with fewer than four fields are skipped.
                    Dim ss() As String = strText.Split("|"c)
                    If ss.Length < 4 Then Continue For
                    If ss(3) = comboScheme.Text.Trim Then
                        g_VerID = ss(0)
                        g_SoftNameID = ss(1)
                        lab.Text = ss(2)
                        g_SoftName = ss(2)
                        g_SchemeName = ss(3)

                        ' Only a match above index 0 is reselected. A match at index 0 and no
                        ' match both set index 0.
                        If (comboScheme.FindStringExact(g_SchemeName) > 0) Then
                            comboScheme.SelectedIndex = comboScheme.FindStringExact(g_SchemeName)
                        Else
                            comboScheme.SelectedIndex = 0
                        End If

                    End If
                Next
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MessageBox.Show(ex.Message, msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub


End Class
