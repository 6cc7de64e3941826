''' <summary>
''' Shows a form whose browser control opens a fixed web page; the shared flag sign is True from
''' load until closing begins, and load errors are silently ignored.
''' </summary>
Public Class Frmkuaidi
    Public Shared sign As Boolean = False
    Private Sub Frmkuaidi_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            sign = True
            Me.Show()
            WebBkd.Navigate("http://www.kuaidi100.com/frame/app/index2.html")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Frmkuaidi_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        sign = False
    End Sub
End Class
