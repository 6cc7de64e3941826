' Shows a vertical list of aNote items, one per software version, and re-raises each item's
' SelectNote click as its own event. ReLoad reads every image from simage.resources into mImages
' under the key "img" plus the resource key. LoadNotes clears the list, picks rows from dtSoftVer
' and passes each one to add. add stacks the new note under the previous one and grows the
' control, but never below mInitHeight, which is captured at Load.
Imports ModSysAcc
Public Class NotesSelect

    Private mNotes As Collection

    Public Event SelectNote(ByVal FName As String, ByVal FGuid As String, ByVal FvId As String)

    Dim rr As System.Resources.ResourceReader
    Dim dic As System.Collections.IDictionaryEnumerator

    Private mImages As Collection


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Construction goes on even if ReLoad fails, and ReLoad also logs its own errors.
        On Error Resume Next
        ReLoad()
        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub LoadNotes(Optional ByVal FGuid As String = "-1")
        Try

            Clear()
            If dtSoftVer Is Nothing Then Exit Sub
            ' Single quotes are doubled so that FGuid stays a literal in the filter. Rows are
            ' sorted by SqlID.
            Dim drx As DataRow() = dtSoftVer.Select("ClassID='" & Replace(FGuid, "'", "''") & "'", "SqlID")

            ' When no row matches the class, the list is built from the gSoftMI entries instead.
            If drx.Length = 0 Then
                Dim gSoftMI() As DataRow = GetdrIni("gSoftMI")
                If gSoftMI Is Nothing Then Exit Sub
                If gSoftMI.Length = 0 Then
                    ' This placeholder goes straight into Controls, so it is not counted in mNotes
                    ' and has no click handler.
                    Dim note2 As New aNote(mImages.Item("img-1"), "无软件版本", "", "")
                    note2.Location = New Point(0, 0)
                    Me.Controls.Add(note2)
                    Me.Height = mInitHeight
                    Exit Sub
                End If

                Dim t2, t3 As String
                t2 = "" : t3 = ""
                If dtSoftVer Is Nothing Then Exit Sub
                Dim i, j As Integer
                For i = 0 To gSoftMI.Length - 1
                    t3 = gSoftMI(i).Item("FKeyValue")
                    For j = 0 To dtSoftVer.Rows.Count - 1
                        t2 = CStr(GLApp.VIsDBNulls(dtSoftVer.Rows(j).Item("VerNameID"), 0))
                        ' A row matches when VerNameID followed by ModSetVal.gSoftMI equals
                        ' FKeyValue. For example, "12" and "A" match "12A". Only the first
                        ' matching row is added for each entry.
                        If t2 & ModSetVal.gSoftMI = t3 Then
                            Add(mImages.Item("img0"), CStr(GLApp.VIsDBNulls(dtSoftVer.Rows(j).Item("SoftVerName"), 0)), CStr(GLApp.VIsDBNulls(dtSoftVer.Rows(j).Item("SoftID"), 0)), t2)
                            Exit For
                        End If
                    Next
                Next
                Exit Sub
            End If


            Dim k As Int16
            Dim t As String
            For k = 0 To drx.Length - 1
                ' An FImage of -1 adds the note with no image.
                If drx(k).Item("FImage") = -1 Then
                    Add(Nothing, CStr(GLApp.VIsDBNulls(drx(k).Item("SoftVerName"), 0)), CStr(GLApp.VIsDBNulls(drx(k).Item("SoftID"), 0)), CStr(GLApp.VIsDBNulls(drx(k).Item("VerNameID"), 0)))
                Else
                    ' For example, FImage 3 gives "img3", the same key form that ReLoad builds.
                    t = "img" & drx(k).Item("FImage")
                    ' Collection.Item throws on an unknown key. The note is then added without an
                    ' image after a log entry and a message.
                    Try
                        Add(mImages.Item(t), CStr(GLApp.VIsDBNulls(drx(k).Item("SoftVerName"), 0)), CStr(GLApp.VIsDBNulls(drx(k).Item("SoftID"), 0)), CStr(GLApp.VIsDBNulls(drx(k).Item("VerNameID"), 0)))
                    Catch ex As Exception
                        WriteErrorLogs(ex.ToString)
                        MessageBox.Show("""" & GLApp.VIsDBNulls(drx(k).Item("SoftVerName"), 0) & """" & "图标设置有误！", _
                        "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Add(Nothing, CStr(GLApp.VIsDBNulls(drx(k).Item("SoftVerName"), 0)), CStr(GLApp.VIsDBNulls(drx(k).Item("SoftID"), 0)), CStr(GLApp.VIsDBNulls(drx(k).Item("VerNameID"), 0)))
                    End Try
                End If
            Next

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try


    End Sub

    Private Sub add(ByVal img As System.Drawing.Image, ByVal FName As String, ByVal FGuid As String, ByVal FvId As String)

        ' A note with an empty name is skipped.
        If FName = "" Then Exit Sub
        Try
            Dim note As aNote
            note = New aNote(img, FName, FGuid, FvId)
            ' The count before adding is the row index. For example, the third note of height 20
            ' sits at y = 40.
            note.Location = New Point(0, note.Height * mNotes.Count)

            ' The key is the count before adding, such as "0" or "1". ItemHeight reads notes by
            ' 1-based position.
            mNotes.Add(note, CStr(mNotes.Count))
            AddHandler note.SelectNote, AddressOf Note_Select

            Me.Controls.Add(note)


            ' For example, five notes of 20 against mInitHeight 80 give 100, while three notes
            ' keep 80.
            If mInitHeight < note.Height * mNotes.Count Then
                Me.Height = note.Height * mNotes.Count
            Else
                Me.Height = mInitHeight
            End If

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub
    Public Sub ReLoad()
        Try
            mNotes = New Collection
            mImages = New Collection

            rr = New System.Resources.ResourceReader(AppPath() & "simage.resources")


            dic = rr.GetEnumerator
            dic.Reset()
            While dic.MoveNext
                ' Collection.Add throws on a duplicate key, which ends the loading early through
                ' the catch.
                mImages.Add(dic.Value, "img" & dic.Key)
            End While
            rr.Close()

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub
    Private Sub Note_Select(ByVal FName As String, ByVal FGuid As String, ByVal FvId As String)
        RaiseEvent SelectNote(FName, FGuid, FvId)
    End Sub
    Public Sub Clear()
        mNotes = New Collection
        ' The controls are copied first, so each one can still be unhooked and disposed after
        ' Controls.Clear.
        Dim oldControls(Me.Controls.Count - 1) As Control
        Me.Controls.CopyTo(oldControls, 0)
        Me.Controls.Clear()
        For Each c As Control In oldControls
            If TypeOf c Is aNote Then RemoveHandler DirectCast(c, aNote).SelectNote, AddressOf Note_Select
            c.Dispose()
        Next
        Me.Refresh()
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mNotes.Count
        End Get
    End Property

    Public ReadOnly Property ItemHeight() As Integer
        Get
            ' The height is taken from the first note and used for all of them by NotesHeight.
            If mNotes.Count = 0 Then
                Return 0
            Else
                Return CType(mNotes.Item(1), aNote).Height
            End If
        End Get
    End Property

    Private ReadOnly Property NotesHeight() As Integer
        Get
            Return ItemHeight() * Count()
        End Get
    End Property

    Private Sub NotesSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Until Load runs, mInitHeight is 0, so add sizes the control only to its notes.
        mInitHeight = Me.Height

    End Sub
    Private mInitHeight As Integer
    Public ReadOnly Property InitHeight() As Integer
        Get
            Return mInitHeight
        End Get
    End Property
End Class
