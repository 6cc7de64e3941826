''' <summary>
''' A modal dialog that collects a password in one of two modes, chosen by whether both entry boxes
''' are visible. In set mode the password and its confirmation must match, or the empty-password box
''' can be ticked, and the result goes into GLApp.BPw. Otherwise the single open-password box fills
''' GLApp.OPw. Setting DialogResult closes the dialog, with OK on success and Cancel from the exit
''' button.
''' </summary>
Public Class FrmValPw

    Private Sub FrmValPw_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click

        ' If either entry box is hidden, the dialog falls through to the open-password branch.
        If Me.txtPassWord.Visible And Me.txtPW.Visible Then
            ' A ticked empty-password box stores an empty string and skips both checks below.
            If chkEmpty.Checked Then
                GLApp.BPw = ""
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Return
            End If


            If Me.txtPassWord.Text = "" Then
                Alert("请输入密码。")
                Me.txtPassWord.Focus()
                Return
            End If
            If Me.txtPassWord.Text = Me.txtPW.Text Then
                GLApp.BPw = CStr(Me.txtPassWord.Text)
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                ' DialogResult is not set on a mismatch, so the dialog stays open for correction.
                MsgBox("密码不一致", MsgBoxStyle.Information, "提示")
                Return
            End If
        Else
            If Me.txtOpenPw.Text = "" Then
                Alert("请输入密码。")
                Me.txtOpenPw.Focus()
                Exit Sub
            End If
            GLApp.OPw = Me.txtOpenPw.Text
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub

    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butexit.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub chkEmpty_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEmpty.CheckedChanged
        If chkEmpty.Checked = True Then
            Me.txtPassWord.Enabled = False
            Me.txtPW.Enabled = False
            ' The boxes are cleared, so unticking starts from empty fields again.
            Me.txtPassWord.Text = ""
            Me.txtPW.Text = ""
        Else
            Me.txtPassWord.Enabled = True
            Me.txtPW.Enabled = True
            Me.txtPassWord.Focus()
        End If

    End Sub

End Class
