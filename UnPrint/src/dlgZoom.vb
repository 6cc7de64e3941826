''' <summary>
''' Lets the user view and change the zoom scale of the AxNote control passed to the constructor. On
''' load, it reads Note.ZoomScale and checks the matching preset (50, 100, 200 or 400), or else the
''' custom option holding that value. OK writes the chosen scale back and closes the form; Cancel
''' closes it without writing. On Error Resume Next makes the load and OK handlers ignore errors.
''' </summary>
Public Class dlgZoom
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    <System.CLSCompliant(False)> _
    Public Sub New(ByVal aNote As AxNOTELib.AxNote)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

        Note = aNote
    End Sub

#End Region
    Private Note As AxNOTELib.AxNote

    Private Sub dlgZoom_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' With no control to edit there is nothing to show, so the dialog closes at once.
        If Note Is Nothing Then
            Me.Close()
            Exit Sub
        End If

        ' Stays disabled until the custom option is checked; checking rbCustomer below raises
        ' CheckedChanged, which enables it again.
        updCustomer.Enabled = False

        Select Case Note.ZoomScale
            Case 50
                rb50.Checked = True
            Case 100
                rb100.Checked = True
            Case 200
                rb200.Checked = True
            Case 400
                rb400.Checked = True
            Case Else
                rbCustomer.Checked = True
                updCustomer.Value = Note.ZoomScale
        End Select

    End Sub

    Private Sub rbCustomer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCustomer.CheckedChanged
        updCustomer.Enabled = rbCustomer.Checked

        If rbCustomer.Checked = True Then
            updCustomer.Focus()
            ' Selecting the whole text lets typed digits replace the current value.
            updCustomer.Select(0, updCustomer.Text.Length)
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next

        If Note Is Nothing Then Exit Sub

        If rb50.Checked Then
            Note.ZoomScale = 50
        ElseIf rb100.Checked Then
            Note.ZoomScale = 100
        ElseIf rb200.Checked Then
            Note.ZoomScale = 200
        ElseIf rb400.Checked Then
            Note.ZoomScale = 400
        Else
            ' This branch is taken whenever no preset is checked.
            Note.ZoomScale = updCustomer.Value
        End If

        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub updCustomer_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles updCustomer.LostFocus
        ' Keeps a custom value within 30 to 500 when focus leaves, so 600 becomes 500 and 10
        ' becomes 30.
        If updCustomer.Value > 500 Then
            updCustomer.Value = 500
        ElseIf updCustomer.Value < 30 Then
            updCustomer.Value = 30
        End If
    End Sub

End Class
