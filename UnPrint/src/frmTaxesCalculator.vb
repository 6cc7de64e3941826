''' <summary>
''' Shows a web-based tax calculator in the webBS browser and keeps the shared sign flag true from
''' load until the form starts closing.
''' </summary>
Public Class FrmTaxesCalculator
    Public Shared sign As Boolean = False
    Private Sub FrmTaxesCalculator_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            sign = True
            Me.Show()
            webBS.Navigate("http://taxcalc.example/taxcalc/index.jsp")
        Catch ex As Exception

        End Try

    End Sub

    Private Sub FrmTaxesCalculator_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        sign = False
    End Sub
End Class
