''' <summary>
''' Shows a web page in the embedded browser control and keeps a shared flag that reads true while
''' this form is open.
''' </summary>
Public Class FrmICalcExpression
    Public Shared sign As Boolean = False
    Private Sub FrmICalcExpression_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Set before showing and navigating, so the flag stays true even if either throws,
            ' since the empty Catch swallows every error.
            sign = True
            Me.Show()
            webICalc.Navigate("http://www.vendor.example/appstore/app/exchange.html")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FrmICalcExpression_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Reset on every close path, including Load failures, so the flag never outlives the form.
        sign = False
    End Sub
End Class
