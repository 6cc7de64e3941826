' Builds a vertical, clickable list of types from the rows of dtSoftInfo, using one TypeCollection
' per level. Each TypeCollection stacks its NoteType controls on this control and forwards their
' clicks as level events. When a different item is picked, the collapse event removes every deeper
' level, shifts the remaining rows up by the removed height and resizes this control. Selections
' are passed out through TypeSelect with both the identifier and the name. The Load handler must
' run first, because mInitHeight sets the minimum height for every resize.
Option Strict Off
Option Explicit On 
Public Class NoteTypes

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    Private Const OFFSET As Short = 20
    ''' <summary>
    ''' A one-based VB Collection of levels. Each level is created with index Count + 1, so its
    ''' position in the collection equals its Level.
    ''' </summary>
    Private NoteTypeLevel As Collection
    Public Event TypeSelect(ByVal typeGuid As String, ByVal typeName As String)
    Public Event TypeCollapse()
    ''' <summary>
    ''' The designer height, recorded on Load, which acts as the minimum height of the control.
    ''' </summary>
    Private mInitHeight As Integer
    Private mCount As Integer
    Private Sub NoteTypes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mInitHeight = Height
    End Sub

    Public Sub LoadNoteInfo()

        Dim aTypeLevel As TypeCollection
        Dim j As Integer

        Try

            ' With no table, the user is warned and End then terminates the whole application.
            If dtSoftInfo Is Nothing Then
                MessageBox.Show("配置文件已损坏。", "请重新安装", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End
            End If

            ' Removes the rows from any earlier load and restarts the level list, so the new level
            ' becomes level 1 at (8,8).
            Controls.Clear()
            NoteTypeLevel = New Collection
            aTypeLevel = New TypeCollection(NoteTypeLevel.Count + 1, New Point(8, 8), Me)

            If dtSoftInfo.Rows.Count = 0 Then
                MessageBox.Show("配置文件存在错误！", "错误", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            For j = 0 To dtSoftInfo.Rows.Count - 1
                ' SoftName becomes the visible text, and ClassID becomes both the collection key
                ' and the identifier that is reported.
                aTypeLevel.add(VIsDBNulls(dtSoftInfo.Rows(j).Item("SoftName"), 0), VIsDBNulls(dtSoftInfo.Rows(j).Item("ClassID"), 0))
            Next
            AddTypes(aTypeLevel)

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "U0001", "加载票据类型出错。", "")
        End Try



    End Sub

    ''' <summary>
    ''' The level argument is ignored; only the item's identifier and name are forwarded.
    ''' </summary>
    Private Sub aTypeSelect(ByVal sender As NoteType, ByVal level As Integer)
        Try
            RaiseEvent TypeSelect(sender.TypeGuid, sender.TypeName)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "U0002", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Example: with three levels and a collapse at level 1, levels 3 and 2 are removed and their
    ''' heights summed. The rows of level 1 below its expanded item then move up by that sum. When
    ''' the collapse comes from the deepest level, nothing is removed and no event is raised.
    ''' </summary>
    Private Sub aTypeCollapse(ByVal CollapseType As NoteType, ByVal level As Integer)
        If level = NoteTypeLevel.Count Then Exit Sub
        Dim TotalHeight As Integer = 0
        For i As Integer = NoteTypeLevel.Count To level + 1 Step -1
            Dim aTypeLevel As TypeCollection = NoteTypeLevel(i)
            TotalHeight += aTypeLevel.TypesHeight
            aTypeLevel.Clear()
            NoteTypeLevel.Remove(i)
        Next

        For i As Integer = NoteTypeLevel.Count To 1 Step -1
            Dim aTypeLevel As TypeCollection = NoteTypeLevel(i)
            aTypeLevel.MoveUpDown(TotalHeight, TypeMove.up)
        Next

        ' The height is never below mInitHeight, and otherwise is the content plus 4 pixels top
        ' and bottom. Example: with an initial height of 200 and content of 240, the height
        ' becomes 248.
        If Me.TotalHeight + 2 * 4 <= mInitHeight Then
            Height = mInitHeight
        Else
            Height = Me.TotalHeight + 2 * 4
        End If
        RaiseEvent TypeCollapse()

    End Sub

    Private Sub AddTypes(ByVal aTypes As TypeCollection)
        ' Handlers are attached before the level is stored, so its first click is already relayed.
        AddHandler aTypes.TypeCollapse, AddressOf aTypeCollapse
        AddHandler aTypes.TypeSelect, AddressOf aTypeSelect
        NoteTypeLevel.Add(aTypes)
        If mInitHeight < TotalHeight + 8 Then
            Height = TotalHeight + 8
        Else
            Height = mInitHeight
        End If
    End Sub
    ''' <summary>
    ''' The sum of every level's TypesHeight, built up by assigning to the property name as its
    ''' return value.
    ''' </summary>
    Private ReadOnly Property TotalHeight() As Integer
        Get
            Dim aTypeLevel As TypeCollection
            TotalHeight = 0
            For Each aTypeLevel In NoteTypeLevel
                TotalHeight = TotalHeight + aTypeLevel.TypesHeight
            Next
        End Get
    End Property


    Public ReadOnly Property ItemHeight() As Integer
        Get
            ' Returns 0 before any level exists. Otherwise it gives the row height of level 1.
            If NoteTypeLevel.Count = 0 Then Return 0
            Dim aTypeLevel As TypeCollection
            aTypeLevel = NoteTypeLevel(1)
            Return aTypeLevel.ItemHeight
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return mCount
        End Get
    End Property

    Public ReadOnly Property InitHeight() As Integer
        Get
            Return mInitHeight
        End Get
    End Property
End Class

''' <summary>
''' One level of NoteType rows placed on the parent control and keyed by identifier in a Collection,
''' which remembers the currently expanded identifier.
''' </summary>
Friend Class TypeCollection
    Private mCollection As Collection
    Private mStart As Point
    Private mControl As Control
    ''' <summary>
    ''' An empty value means no item of this level has been selected yet.
    ''' </summary>
    Private ExpandGuid As String
    Private mLevel As Integer


    Public Sub New(ByVal index As Integer, ByVal startPosition As Point, ByVal ControlParent As Control)
        mLevel = index
        mCollection = New Collection
        mStart = startPosition
        mControl = ControlParent
        ExpandGuid = ""
    End Sub
    Public Sub add(ByVal strName As String, ByVal strGuid As String)
        Try
            ' The index is Count + 1, matching the item's one-based position, which MoveUpDown
            ' relies on.
            Dim NoteTypeItem As New NoteType(strName, strGuid, mCollection.Count + 1)
            With NoteTypeItem
                ' The rows stack downward from the start point. Example: starting at (8,8) with
                ' rows 20 high, the third row goes to Y = 8 + 2*20 = 48.
                .Location = New Point(mStart.X, mStart.Y + mCollection.Count * NoteTypeItem.Height)
                ' Stretches the row to the right edge of the parent.
                .Width = mControl.Width - .Left
                mControl.Controls.Add(NoteTypeItem)
                mCollection.Add(NoteTypeItem, strGuid)
            End With
            AddHandler NoteTypeItem.TypeSelect, AddressOf NoteTypeSelect
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try

    End Sub

    Public Sub NoteTypeSelect(ByVal typeGuid As String)
        ' The previously expanded item is collapsed unless it is the one clicked again.
        ' TypeCollapse is raised in either case, so the owner can drop deeper levels.
        If ExpandGuid <> "" Then
            Dim tmpType As NoteType = mCollection(ExpandGuid)
            If typeGuid <> ExpandGuid Then
                tmpType.Collapse()
            End If
            RaiseEvent TypeCollapse(tmpType, Me.Level)
        End If
        ' Lets pending layout and repaint work run between the collapse and the new selection.
        System.Windows.Forms.Application.DoEvents()
        ExpandGuid = typeGuid
        RaiseEvent TypeSelect(mCollection(typeGuid), Me.Level)
    End Sub

    Public Sub MoveUpDown(ByVal height As Integer, ByVal UpDown As TypeMove)
        Dim aType As NoteType
        aType = mCollection(ExpandGuid)
        ' Only rows after the expanded one move, found by their one-based index, so the expanded
        ' row and the rows above it stay in place.
        For i As Integer = aType.index + 1 To mCollection.Count
            aType = mCollection(i)
            aType.Top = IIf(TypeMove.up = UpDown, aType.Top - height, aType.Top + height)
        Next
    End Sub

    ''' <summary>
    ''' Looks up the item by its identifier key. It returns False after logging when the key is
    ''' absent.
    ''' </summary>
    Public Function ExpandType(ByVal TypeGuid As String) As Boolean
        Try
            Dim aType As NoteType
            aType = mCollection(TypeGuid)
            aType.Expand()
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The same as the key overload, but by one-based position.
    ''' </summary>
    Public Function ExpandType(ByVal index As Integer) As Boolean
        Try
            Dim aType As NoteType
            aType = mCollection(index)
            aType.Expand()
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return False
        End Try

    End Function

    Public Sub Clear()
        Finalize()
    End Sub

    Public ReadOnly Property Level() As Integer
        Get
            Return mLevel
        End Get
    End Property
    Public ReadOnly Property Count() As Integer
        Get
            Return mCollection.Count
        End Get
    End Property
    Public ReadOnly Property TypesHeight() As Integer
        Get
            ' Every row is taken to match the height of the first row. Example: five rows of 20
            ' give 100.
            Return Count * mCollection(1).height
        End Get
    End Property

    Public ReadOnly Property ItemHeight() As Integer
        Get
            Return mCollection(1).height
        End Get
    End Property

    Public ReadOnly Property SelectItem() As NoteType
        Get
            ' Returns the row for the identifier recorded by the last selection.
            Return mCollection(ExpandGuid)

        End Get
    End Property
    Public Event TypeSelect(ByVal sender As NoteType, ByVal level As Integer)
    Public Event TypeCollapse(ByVal CollapseType As NoteType, ByVal level As Integer)

End Class
