''' <summary>
''' Shows the application's product name and its version, prefixed with a label, when the form
''' loads.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        labTitle.Text = Application.ProductName
        labVersion.Text = "版本 " & Application.ProductVersion
    End Sub
End Class
