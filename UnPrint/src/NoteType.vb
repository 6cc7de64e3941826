' A user control showing one selectable type name beside a pair of expand and collapse pictures.
' The label's text holds the display name, and its Tag holds the identifier string that is
' reported when the item is selected. Clicking the label or the collapse picture swaps the
' pictures and raises TypeSelect with that identifier. Clicking the expand picture raises
' TypeSelect again without changing the pictures. Expand and Collapse let the owner drive the same
' picture states from code.
Option Strict Off
Option Explicit On 
Public Class NoteType

    Public Sub New(ByVal strName As String, ByVal strPath As String, ByVal index As Integer)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        labTypeName.Text = strName
        ' The Tag carries the identifier that TypeGuid returns and TypeSelect sends out.
        labTypeName.Tag = strPath
        mIndex = index

        pbxCollapse.Visible = True
        pbxExpand.Visible = False
        ' This is a shared setting, so it turns off cross-thread checks for every control in the
        ' process.
        Control.CheckForIllegalCrossThreadCalls = False
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent

    End Sub

    ''' <summary>
    ''' The default colour is restored on mouse leave, after the hover colour was applied on mouse
    ''' enter.
    ''' </summary>
    Private mDefaultColor As Color = Color.FromArgb(&H0, &H4E, &H98)
    Private mOnColor As Color = Color.OrangeRed
    Private mSelectColor As Color = Color.OrangeRed
    Private mIndex As Integer

    Public Event TypeSelect(ByVal typeGuid As String)

    Public Sub Collapse()
        pbxExpand.Visible = False
        pbxCollapse.Visible = True
        Me.Refresh()
    End Sub

    Private Sub labTypeName_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labTypeName.MouseEnter
        Me.Cursor = Cursors.Hand
        labTypeName.ForeColor = mOnColor
    End Sub

    Private Sub labTypeName_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labTypeName.MouseLeave
        Me.Cursor = Cursors.Default
        labTypeName.ForeColor = mDefaultColor
    End Sub

    Private Sub labTypeName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles labTypeName.Click, pbxCollapse.Click
        pbxExpand.Visible = True
        pbxCollapse.Visible = False
        ' Tag is an Object, and Option Strict Off lets it pass as the String argument.
        RaiseEvent TypeSelect(labTypeName.Tag)
    End Sub

    Private Sub pbxExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbxExpand.Click
        RaiseEvent TypeSelect(labTypeName.Tag)
    End Sub

    Public Sub Expand()

        Dim args As New EventArgs()

        ' Reuses the click handler, so expanding from code raises TypeSelect just like a user
        ' click.
        labTypeName_Click(labTypeName, args)

    End Sub

    Public ReadOnly Property TypeName() As String
        Get
            Return labTypeName.Text
        End Get
    End Property


    Public ReadOnly Property TypeGuid() As String
        Get
            Return labTypeName.Tag
        End Get
    End Property

    Public ReadOnly Property index() As Integer
        Get
            Return mIndex
        End Get
    End Property


End Class
