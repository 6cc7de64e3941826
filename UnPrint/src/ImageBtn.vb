''' <summary>
''' Groups PictureBox controls so they act as one set of image buttons: each added box's mouse
''' events are re-raised as events that carry the box already typed as PictureBox, and the last box
''' clicked is tracked as the selection. Boxes are stored by name, so Item can look them up later. A
''' click, whether real or through the Selected setter, swaps the selection and raises Click with
''' both the new and the previous box. Top, Left and Width come from the first box added, and Height
''' assumes the boxes are stacked with equal heights.
''' </summary>
Public Class ImageBtn

	Private mBtns As New Collection
	Private mSelectBtn As PictureBox

	Public Event Click(ByVal sender As PictureBox, ByVal perSelected As PictureBox)
	Public Event MouseEnter(ByVal sender As PictureBox, ByVal ex As EventArgs)
	Public Event MouseLeave(ByVal sender As PictureBox, ByVal ex As EventArgs)
	Public Event MouseDown(ByVal sender As PictureBox, ByVal ex As MouseEventArgs)
	Public Event MouseUp(ByVal sender As PictureBox, ByVal ex As MouseEventArgs)
	Public Event MouseMove(ByVal sender As PictureBox, ByVal ex As MouseEventArgs)


	Public Sub add(ByVal aPictureBox As Windows.Forms.PictureBox)
		' A duplicate Name makes Collection.Add throw before any handler is attached, so the
		' second box is logged and left unwired.
		Try
			mBtns.Add(aPictureBox, aPictureBox.Name)
			AddHandler aPictureBox.Click, AddressOf ImageBtn_Click
			AddHandler aPictureBox.MouseEnter, AddressOf ImageBtn_MouseEnter
			AddHandler aPictureBox.MouseLeave, AddressOf ImageBtn_MouseLeave
			AddHandler aPictureBox.MouseDown, AddressOf ImageBtn_MouseDown
			AddHandler aPictureBox.MouseUp, AddressOf ImageBtn_MouseUp
			AddHandler aPictureBox.MouseMove, AddressOf ImageBtn_MouseMove
		Catch ex As Exception
			PubModel.WriteErrorLogs(ex.ToString)
		End Try
	End Sub

	Public Property Selected() As PictureBox
		Get
			Return mSelectBtn
		End Get
		Set(ByVal Value As PictureBox)
			'Argument 1: 必须为对象包含的图片框控件数组中的任意一个
			Dim ex As New System.EventArgs
			' Goes through the same path as a real click, so setting the selection also raises
			' Click; assigning Nothing clears it and still raises the event.
			ImageBtn_Click(Value, ex)
		End Set
	End Property

	Default Public ReadOnly Property Item(ByVal strFunction As String) As PictureBox
		Get
			' A name that was never added makes Collection.Item throw.
			Return CType(mBtns.Item(strFunction), PictureBox)
		End Get
	End Property

	Private Sub ImageBtn_Click(ByVal sender As Object, ByVal ex As EventArgs)
		Dim i As PictureBox = CType(sender, PictureBox)
		Dim perSelect As PictureBox

		' The old selection is kept so handlers can restore the look of the previous button.
		perSelect = mSelectBtn
		mSelectBtn = i
		RaiseEvent Click(i, perSelect)
	End Sub

	Private Sub ImageBtn_MouseEnter(ByVal sender As Object, ByVal ex As EventArgs)
		Dim i As PictureBox = CType(sender, PictureBox)
		RaiseEvent MouseEnter(i, ex)
	End Sub

	Private Sub ImageBtn_MouseLeave(ByVal sender As Object, ByVal ex As EventArgs)
		Dim i As PictureBox = CType(sender, PictureBox)
		RaiseEvent MouseLeave(i, ex)
	End Sub

	Private Sub ImageBtn_MouseDown(ByVal sender As Object, ByVal ex As MouseEventArgs)
		Dim i As PictureBox = CType(sender, PictureBox)
		RaiseEvent MouseDown(i, ex)
	End Sub

	Private Sub ImageBtn_MouseUp(ByVal sender As Object, ByVal ex As MouseEventArgs)
		Dim i As PictureBox = CType(sender, PictureBox)
		RaiseEvent MouseUp(i, ex)
	End Sub

	Private Sub ImageBtn_MouseMove(ByVal sender As Object, ByVal ex As MouseEventArgs)
		Dim i As PictureBox = CType(sender, PictureBox)
		RaiseEvent MouseMove(i, ex)
	End Sub

	Public ReadOnly Property Top() As Single
		Get
			If mBtns.Count <> 0 Then
				' Collection indexes start at 1, so this reads the first box added.
				Return CType(mBtns.Item(1), PictureBox).Top
			Else
				Return 0
			End If
		End Get
	End Property
	Public ReadOnly Property Left() As Single
		Get
			If mBtns.Count <> 0 Then
				Return CType(mBtns.Item(1), PictureBox).Left
			Else
				Return 0
			End If
		End Get
	End Property
	Public ReadOnly Property Width() As Single
		Get
			If mBtns.Count <> 0 Then
				Return CType(mBtns.Item(1), PictureBox).Width
			Else
				Return 0
			End If
		End Get
	End Property
	Public ReadOnly Property Height() As Single
		Get
			If mBtns.Count <> 0 Then
				' With 4 boxes each 30 high this gives 120.
				Return mBtns.Count * CType(mBtns.Item(1), PictureBox).Height
			Else
				Return 0
			End If
		End Get
	End Property


End Class
