' Collects a trial licence for the program in one of two ways, chosen with a radio button. Online,
' a validated company name is handed to a progress dialog that performs the registration and
' reports a result shown on the form. Offline, the user copies the software code and URL to the
' clipboard, then picks a .lic file that is copied over licFile. Loading the form selects online
' mode and fills the software code from getSoftwareCode.
Imports UnPrint.PubModel

Public Class frmTestReg

#Region "Form Method"

    '注册
    Private Sub btnReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReg.Click
        If txtCompany.Text = String.Empty Then
            MessageBox.Show("请输入核算单位名称。", "信息提示", MessageBoxButtons.OK)
            Exit Sub
        End If

        '增加2006-08--16-09 无效字符串标识
        If System.Text.RegularExpressions.Regex.IsMatch(txtCompany.Text, "\\|\/|'|""|\+|-|<|>|=|%") Then
            MessageBox.Show("核算单位名称中不能含有'\/+-<>""等特殊字符。", "信息提示", MessageBoxButtons.OK)
            Exit Sub
        End If

        Dim regProgress As New dlgRegProgress
        regProgress.Company = txtCompany.Text.Trim
        regProgress.Type = RegType.TestReg

        regProgress.ShowDialog(Me)

        ' Both success and an existing registration disable the button; any other result leaves it
        ' enabled so the user can retry.
        Select Case regProgress.Result
            Case RegResult.Success
                labOnLine.Text = "获取授权成功"
                btnReg.Enabled = False
            Case RegResult.Exist
                labOnLine.Text = "已重新下载授权文件"
                btnReg.Enabled = False
            Case Else
                labOnLine.Text = "获取授权失败"
        End Select
    End Sub

    '登记授权文件
    Private Sub btnLic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLic.Click

        '授权文件对话框
        Dim openLicDialog As New OpenFileDialog
        With openLicDialog
            .Title = "查找授权文件"
            .Filter = "授权文件 (*.lic)|*.lic"
            .Multiselect = False
            .CheckFileExists = True
        End With

        Try
            If openLicDialog.ShowDialog <> DialogResult.OK Then Exit Sub

            Dim openFilePath As String = openLicDialog.FileName

            '检查当前路径下是否存在授权文件
            If System.IO.File.Exists(licFile) Then
                ' Answering No leaves the current licence file untouched.
                If MsgBox("已存在授权文件，是否替换当前授权文件？", MsgBoxStyle.YesNo, "信息提示") = MsgBoxResult.No Then Exit Sub
                System.IO.File.Delete(licFile)
            End If

            '替换授权文件
            System.IO.File.Copy(openFilePath, licFile, True)

            openLicDialog = Nothing
            MessageBox.Show("授权文件登记成功，请重新打开软件。", "信息提示", MessageBoxButtons.OK)
            ' The new licence is not loaded here, so the form closes and the user is told to
            ' restart.
            Me.Close()
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "00012", "登记授权文件出错！", "信息提示")
        End Try

    End Sub

    ''' <summary>
    ''' Fires on both checking and unchecking, so selecting the other radio button also runs this
    ''' and enables the offline controls.
    ''' </summary>
    Private Sub rbtConneced_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtConneced.CheckedChanged
        ' Every control is disabled and both labels cleared first, so only the chosen mode's
        ' controls end up enabled.
        txtCompany.Enabled = False
        btnReg.Enabled = False
        labOnLine.Text = ""

        txtSoftCode.Enabled = False
        txtURL.Enabled = False
        btnSoftCode.Enabled = False
        btnURL.Enabled = False
        btnLic.Enabled = False
        labOffLine.Text = ""

        If rbtConneced.Checked Then
            txtCompany.Enabled = True
            btnReg.Enabled = True
            txtCompany.Focus()
        Else
            txtSoftCode.Enabled = True
            btnSoftCode.Enabled = True
            btnSoftCode.Focus()
            txtURL.Enabled = True
            btnURL.Enabled = True
            btnLic.Enabled = True
        End If
    End Sub

    Private Sub frmRegTypes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting Checked raises CheckedChanged when the state changes, which enables the online
        ' controls.
        rbtConneced.Checked = True
        txtSoftCode.Text = getSoftwareCode()
        pnlStep2.Visible = True
        pnlStep2_LD.Visible = False
    End Sub

    Private Sub btnSoftCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSoftCode.Click
        ' Clipboard errors are ignored silently; passing True keeps the text on the clipboard
        ' after the program exits.
        On Error Resume Next
        If txtSoftCode.Text <> "" Then
            Clipboard.SetDataObject(txtSoftCode.Text, True)
        End If
    End Sub

    Private Sub btnURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnURL.Click
        On Error Resume Next
        If txtURL.Text <> "" Then
            Clipboard.SetDataObject(txtURL.Text, True)
        End If
    End Sub

#End Region


End Class
