''' <summary>
''' Shows the form, points its browser control at a fixed web page, and keeps a shared flag True
''' from loading until the form starts closing.
''' </summary>
Public Class FrmLenders
    ''' <summary>
    ''' Shared, so other code can check it without holding a reference to the form.
    ''' </summary>
    Public Shared sign As Boolean = False
    Private Sub FrmLenders_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Errors from showing or navigating are swallowed silently, and the flag is already True.
        Try
            sign = True
            Me.Show()
            webCalc.Navigate("http://baiduapps.sinaapp.com/index.php?ac=dkjsq&from=10")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FrmLenders_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        sign = False
    End Sub
End Class
