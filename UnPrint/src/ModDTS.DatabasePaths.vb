' A structure in the ModDTS module holds nineteen public string fields, _mdbpath and _mdbpath1
' through _mdbpath18, with no logic of its own to fill or read them.
Option Strict Off
Option Explicit On

Imports System.Data.OracleClient
Partial Module ModDTS


    ''' <summary>
    ''' As a value type, assigning a strdbpath copies all its fields, and each string stays Nothing
    ''' until set.
    ''' </summary>
    Public Structure strdbpath
        Public _mdbpath As String
        Public _mdbpath1 As String
        Public _mdbpath2 As String
        Public _mdbpath3 As String
        Public _mdbpath4 As String
        Public _mdbpath5 As String
        Public _mdbpath6 As String
        Public _mdbpath7 As String
        Public _mdbpath8 As String
        Public _mdbpath9 As String
        Public _mdbpath10 As String
        Public _mdbpath11 As String
        Public _mdbpath12 As String
        Public _mdbpath13 As String
        Public _mdbpath14 As String
        Public _mdbpath15 As String
        Public _mdbpath16 As String
        Public _mdbpath17 As String
        Public _mdbpath18 As String

    End Structure


End Module
