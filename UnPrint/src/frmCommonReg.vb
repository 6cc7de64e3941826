''' <summary>
''' Registration form that shows the value of mdlReg.getSoftwareCode on load and lets the user copy
''' it or the URL text to the clipboard, or open that URL. The licence button copies a chosen .lic
''' file to the path in mdlReg.licFile, asking before it replaces an existing one, then closes the
''' form so the program can be reopened. Any exception while registering is written with
''' WriteErrorLogs and reported through MsgShow.
''' </summary>
Public Class frmCommonReg

    Private Sub btnLic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLic.Click
        Dim files As OpenFileDialog
        Dim strSourceFile As String

        files = New OpenFileDialog
        With files
            .Title = "查找授权文件"
            .Filter = "授权文件 (*.lic)|*.lic"
            .Multiselect = False
            .CheckFileExists = True
        End With

        Try
            ' Cancelling the dialog returns at once and leaves any current licence file as it is.
            If files.ShowDialog <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            strSourceFile = files.FileName

            If System.IO.File.Exists(UnPrint.mdlReg.licFile) Then
                ' Answering No keeps the current licence; answering Yes deletes it before the
                ' copy.
                If MsgBox("已存在授权文件，是否替换当前授权文件？", MsgBoxStyle.YesNo, "信息提示") = MsgBoxResult.No Then
                    Exit Sub
                End If
                System.IO.File.Delete(UnPrint.mdlReg.licFile)
            End If

            System.IO.File.Copy(strSourceFile, UnPrint.mdlReg.licFile, True)
            files = Nothing

            MessageBox.Show("授权文件登记成功，请重新打开软件。", "信息提示", MessageBoxButtons.OK)
            Me.Close()
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "00012", "登记授权文件出错！", "信息提示")
        End Try
    End Sub

    Private Sub frmCommonReg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtSoftCode.Text = UnPrint.mdlReg.getSoftwareCode()
        ' The form opens on the grbStep2 group, with grbStep2_LD hidden.
        Me.grbStep2.Visible = True
        Me.grbStep2_LD.Visible = False
    End Sub

    Private Sub btnSoftCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSoftCode.Click
        On Error Resume Next
        If txtSoftCode.Text <> "" Then Clipboard.SetDataObject(txtSoftCode.Text, True)
        MessageBox.Show("已成功复制到粘贴板！", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub btnURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnURL.Click
        On Error Resume Next
        If txtURL.Text <> "" Then Clipboard.SetDataObject(txtURL.Text, True)
        MessageBox.Show("已成功复制到粘贴板！", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub btnOpenURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenURL.Click
        On Error Resume Next
        ' Process.Start passes the text to the shell, so a web address opens in the default
        ' browser, and On Error Resume Next ignores any error.
        System.Diagnostics.Process.Start(txtURL.Text)
    End Sub
End Class
