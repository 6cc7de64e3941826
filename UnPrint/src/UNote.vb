''' <summary>
''' Tab page content of DesignForm: one note control filling the page.
''' </summary>
Public Class UNote
End Class
