Option Strict Off
Option Explicit On 
Imports System.Windows.Forms
''' <summary>
''' Name and Tag shadow the base Menu members, so code holding a Menu reference sees the base values
''' instead.
''' </summary>
Public Class UMenuItem
	Inherits MenuItem

	Private mName As String = ""
	Private mTag As String = ""

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal name As String)
        MyBase.New()
        mName = name
    End Sub
    Public Sub New(ByVal name As String, ByVal shortkey As Shortcut)
        MyBase.New()
        mName = name
        Me.Shortcut = shortkey
    End Sub
    ReadOnly Property Name() As String
        Get
            Return mName
        End Get
    End Property

    Property Tag() As String
        Get
            Return mTag
        End Get
        Set(ByVal Value As String)
            mTag = Value
        End Set
    End Property

    ' Mono shows copies of the main menu beside a maximized MDI child; a copy keeps the name and tag the click handler reads.
    Public Overrides Function CloneMenu() As MenuItem
        Dim item As New UMenuItem(mName)
        item.CloneMenu(Me)
        item.Tag = mTag
        Return item
    End Function

End Class
