''' <summary>
''' Selects the objects of one layer of the note being designed.
''' </summary>
Public Class dlgSelect
    Private mNote As AxNOTELib.AxNote

    Public Sub New(ByVal aNote As AxNOTELib.AxNote)
        InitializeComponent()
        mNote = aNote
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        mNote.SelectPart("Layer", CInt(updLayer.Value))
        Me.Close()
    End Sub
End Class
