' Shows the form and loads a fixed page into its embedded browser, with a shared flag marking
' while the form is open.
Imports System.Windows.Forms

Public Class Frmfapiao
    Public Shared sign As Boolean = False

    Private Sub Frmfapiao_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            sign = True
            Me.Show()
            WebBfp.Navigate("http://fapiao.invoicehost.example/app.html?from=peitao")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Frmfapiao_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Resets the flag set on load, so it reads false after closing.
        sign = False
    End Sub
End Class
