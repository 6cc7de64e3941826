' Keeps UMenuItem objects in a VB Collection keyed by name, and passes on the events of every
' stored item through its own events, so one handler can serve them all. Add builds the item,
' trims its text, wires its six events through BindHander, and then stores it under the name
' exactly as passed. Lookup and removal by name trim the name they are given first, while integer
' indexes go straight to the 1-based Collection. Failures in Add are logged and shown in a message
' box rather than thrown.
Option Strict Off
Option Explicit On 
Imports System.Windows.Forms
Public Class MenuItemArray

	'UPGRADE_INFO (#0362): 类“Collection”有一个默认的属性“Item”，它没有得到升级，因为它在 VB 和 .Net 中的默认行为不同
	Private MenuCollection As Collection = New Collection

    ''' <summary>
    ''' Swaps in an empty collection instead of removing items one at a time; the old items keep
    ''' their handlers pointing at this object.
    ''' </summary>
    Public Sub Clear()
        MenuCollection = New Collection
        System.GC.Collect()
    End Sub
	''' <summary>
	''' Handlers are bound before the item is stored, so when Collection.Add throws, for example on
	''' a duplicate name, the catch logs it and shows a message naming the menu; the caller gets no
	''' exception and the item is not kept.
	''' </summary>
	Public Sub Add(ByVal name As String, ByVal txt As String)

		Try
            Dim aMenu As UMenuItem = New UMenuItem(name)
            aMenu.Text = txt.Trim()
            BindHander(aMenu)
            MenuCollection.Add(aMenu, name)
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            MessageBox.Show("菜单""" & name & """创建失败!", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Same path as the two-argument Add, except the keyboard shortcut is assigned before the
    ''' handlers are bound.
    ''' </summary>
    Public Sub Add(ByVal name As String, ByVal txt As String, ByVal shortkey As Shortcut)
        Try
            Dim aMenu As UMenuItem = New UMenuItem(name)
            aMenu.Text = txt.Trim()
            aMenu.Shortcut = shortkey
            BindHander(aMenu)
            MenuCollection.Add(aMenu, name)
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            MessageBox.Show("菜单""" & name & """创建失败!", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
	''' <summary>
	''' The index is 1-based, as in the Collection it goes to.
	''' </summary>
	Public Sub Remove(ByVal index As Integer)
		MenuCollection.Remove(index)
	End Sub

	Public Sub Remove(ByVal name As String)
		MenuCollection.Remove(name.Trim())
	End Sub

    ''' <summary>
    ''' The name is trimmed before lookup, but Add stores keys untrimmed, so a name added with
    ''' surrounding spaces is found only by an index.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal name As String) As UMenuItem
        Get
            Return MenuCollection.Item(name.Trim())
        End Get
    End Property
	Default Public ReadOnly Property Item(ByVal index As Integer) As UMenuItem
		Get
			Return MenuCollection.Item(index)
		End Get
	End Property

	''' <summary>
	''' Routes each item's events to the private relays below; the item's Select event comes back
	''' out under the name Selected.
	''' </summary>
	Private Sub BindHander(ByRef aMenu As UMenuItem)
        AddHandler aMenu.Click, AddressOf Me.ItemClick
        AddHandler aMenu.Disposed, AddressOf Me.ItemDisposed
        AddHandler aMenu.DrawItem, AddressOf Me.ItemDrawItem
        AddHandler aMenu.MeasureItem, AddressOf Me.ItemMeasureItem
        AddHandler aMenu.Popup, AddressOf Me.ItemPopup
        AddHandler aMenu.Select, AddressOf Me.ItemSelect

	End Sub
    Private Sub ItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Click(sender, e)
    End Sub
    Private Sub ItemDisposed(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Disposed(sender, e)
    End Sub
    Private Sub ItemDrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        RaiseEvent DrawItem(sender, e)
    End Sub
    Private Sub ItemMeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs)
        RaiseEvent MeasureItem(sender, e)
    End Sub
    Private Sub ItemPopup(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Popup(sender, e)
    End Sub
    Private Sub ItemSelect(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Selected(sender, e)
    End Sub

    Public Event Click(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Disposed(ByVal sender As Object, ByVal e As EventArgs)
    Public Event DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs)
    Public Event MeasureItem(ByVal sender As Object, ByVal e As MeasureItemEventArgs)
    Public Event Popup(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Selected(ByVal sender As Object, ByVal e As EventArgs)
End Class
