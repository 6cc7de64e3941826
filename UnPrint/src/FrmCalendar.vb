''' <summary>
''' Shows a web calendar page in a browser control and keeps the shared flag sign True while the
''' form is open, resetting it when the form closes; load exceptions are swallowed.
''' </summary>
Public Class FrmCalendar

    Public Shared sign As Boolean = False
    Private Sub FrmCalendar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            sign = True
            Me.Show()
            webCalendar.Navigate("http://www.calendar-vendor.example/appstore/app/rili.html")
        Catch ex As Exception

        End Try

    End Sub
    Private Sub FrmCalendar_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        sign = False
    End Sub
End Class
