''' <summary>
''' Reminder shown before a test preview; ticking the box stores ShowTestAgain = 0 so DesignForm
''' stops showing it.
''' </summary>
Public Class dlgPrintTestMSG

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If ckbNoShow.Checked Then setNotePrintINI(NotePrintINI.PrintTestOption, "ShowTestAgain", "0")
        Me.Close()
    End Sub
End Class
