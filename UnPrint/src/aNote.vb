' Shows one entry as a picture and a name label, and reports which entry the user picked. The
' constructor stores the display name in the label's Text, the identifier in its Name and vId in
' its Tag. A click on either the picture or the label raises SelectNote with those three values,
' read back from the label. Hovering over either control switches the cursor and the label colour,
' and resizing keeps the label's width tied to the width of the control.
Option Strict Off
Option Explicit On 
Public Class aNote

	Public Sub New(ByVal img As Image, ByVal FName As String, ByVal FGuid As String, ByVal vId As String)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
        Me.SoftName.Text = FName
        Me.SoftName.Name = FGuid
        Me.SoftName.Tag = vId
        ' With no image, the picture box keeps whatever the designer set; the label values are
        ' already stored, so clicks still report the right entry.
        If img Is Nothing Then
            Exit Sub
        End If
		Me.SoftImg.Image = img
		'Add any initialization after the InitializeComponent() call
	End Sub

    ''' <summary>
    ''' The label colour is restored on mouse leave; mouse enter switches it to mOnColor.
    ''' </summary>
    Private mDefaultColor As Color = Color.FromArgb(0, 78, 152) '暂时定义固定的颜色
    Private mOnColor As Color = Color.OrangeRed '经过控件时的文本颜色
    Private mSelectColor As Color = Color.OrangeRed ''单击时的文本颜色

    Public Event SelectNote(ByVal FName As String, ByVal FGuid As String, ByVal _vId As String)

    Private Sub NoteImg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SoftImg.Click
        RaiseEvent SelectNote(SoftName.Text, SoftName.Name, CStr(SoftName.Tag))
    End Sub

    Private Sub NoteName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SoftName.Click
        RaiseEvent SelectNote(SoftName.Text, SoftName.Name, CStr(SoftName.Tag))
    End Sub

    Private Sub NoteImg_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SoftImg.MouseEnter
        Me.Cursor = System.Windows.Forms.Cursors.Hand
        SoftName.ForeColor = mOnColor
    End Sub
    Private Sub NoteImg_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SoftImg.MouseLeave
        Me.Cursor = System.Windows.Forms.Cursors.Default
        SoftName.ForeColor = mDefaultColor
    End Sub
    Private Sub NoteName_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SoftName.MouseEnter
        Me.Cursor = System.Windows.Forms.Cursors.Hand
        SoftName.ForeColor = mOnColor
    End Sub
    Private Sub NoteName_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SoftName.MouseLeave
        Me.Cursor = System.Windows.Forms.Cursors.Default
        SoftName.ForeColor = mDefaultColor
    End Sub


    Private Sub aNote_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            ' Leaves 95 pixels for the rest of the control, so a width of 300 gives a 205-wide
            ' label; any exception from the assignment is ignored.
            SoftName.Width = Width - 95
        Catch ee As Exception
        End Try

    End Sub
End Class
