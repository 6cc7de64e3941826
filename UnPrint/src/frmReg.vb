''' <summary>
''' Shows this machine's software code and the state of the license file in a registration window.
''' On load it fills the code box, reads the license file, and maps the read result, date range and
''' holder details onto the labels. The standard-registration button is hidden only when the license
''' is current. The copy button puts the code on the clipboard. Each registration button opens its
''' dialog modally over the main form, then closes this window.
''' </summary>
Friend Class frmReg
    Inherits System.Windows.Forms.Form
    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        On Error Resume Next
        If txtSoftCode.Text <> "" Then
            System.Windows.Forms.Clipboard.SetDataObject(txtSoftCode.Text, True)
        End If
        MessageBox.Show("已成功复制到粘贴板！", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub frmReg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        txtSoftCode.Text = getSoftwareCode()
        LoadLicInfo()
        cmdCopy.Focus()
    End Sub
    Private Sub LoadLicInfo()
        Try
            System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
            ' Shown by default, so every outcome other than a current license, including errors
            ' caught below, leaves standard registration available.
            btnCommonReg.Visible = True
            Dim myInfo As LicInfo = ReadLicFile()
            Select Case myInfo.Result
                Case ReadLicResult.CheckError
                    labStatus.Text = "授权文件解析失败"
                Case ReadLicResult.HostError
                    labStatus.Text = "授权文件无效"
                Case ReadLicResult.NoExist
                    labStatus.Text = "未授权"
                Case ReadLicResult.ReadError
                    labStatus.Text = "无法读取授权文件"
                Case ReadLicResult.Success
            End Select
            If myInfo.Result = ReadLicResult.Success Then
                ' A license issued for a different software code sets no status text here and
                ' leaves the detail labels unfilled.
                If myInfo.SoftCode <> mdlReg.getSoftwareCode Then
                    Exit Sub
                End If
                Dim tmpRegDatetime As Date = Now
                Dim sCurrDate As String = tmpRegDatetime.ToString("yyyyMMdd")
                ' Fixed-width yyyyMMdd strings compare as text in calendar order. Today before
                ' bDate is abnormal, after eDate is expired, and within both bounds inclusive is
                ' licensed.
                If sCurrDate < myInfo.bDate Then
                    labStatus.Text = "授权信息不正常"
                Else
                    If sCurrDate > myInfo.eDate Then
                        labStatus.Text = "授权已过期"
                    Else
                        labStatus.Text = "已授权"
                        btnCommonReg.Visible = False
                    End If
                End If
                labUser.Text = myInfo.UserName
                Dim strDate As String = myInfo.bDate
                ' Slices year, month and day at offsets 0, 4 and 6, so a string shorter than eight
                ' characters throws and lands in the Catch.
                strDate = strDate.Substring(0, 4) & "年" & strDate.Substring(4, 2) & "月" & strDate.Substring(6, 2) & "日"
                labDate.Text = strDate
                strDate = myInfo.eDate
                strDate = strDate.Substring(0, 4) & "年" & strDate.Substring(4, 2) & "月" & strDate.Substring(6, 2) & "日"
                labDate.Text &= "-" & strDate
                labCompany.Text = myInfo.AddInfo
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            labStatus.Text = "读取授权文件发生错误"
        End Try
    End Sub

    Private Sub btnTestReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestReg.Click
        Try
            Dim frmTestRegInfo As New frmTestReg
            ' ShowDialog blocks, so Me.Close runs only after the dialog closes; an exception is
            ' swallowed and this form stays open.
            frmTestRegInfo.ShowDialog(gMainform)
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnCommonReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCommonReg.Click
        Try
            Dim frmCommonRegInfo As New frmCommonReg
            frmCommonRegInfo.ShowDialog(gMainform)
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
End Class
