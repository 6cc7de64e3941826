''' <summary>
''' A reusable tile that shows a picture (ptb) above a caption (ConfigName) and raises ConfigSelect
''' when either one is clicked. Hovering over either part switches the cursor to a hand and colors
''' the caption. Leaving restores the default cursor and the default caption color. The host form
''' sets the caption through the constructor and the picture through the Image property.
''' </summary>
Public Class SetSystemConfig
    '连接
    Private mDefaultColor As Color = Color.CornflowerBlue '默认字体颜色
    ''' <summary>
    ''' Used both for hover and after a click, so a clicked tile keeps this color until the mouse
    ''' leaves it.
    ''' </summary>
    Private mOnColor As Color = Color.OrangeRed         '鼠标移至在字体上的颜色
    Private mSelectColor As Color = Color.OrangeRed     '选中颜色

    Public Event ConfigSelect() '配置被选中的事件，图标和Label点击都会触发此事件

    Public Sub New(ByVal name As String)
        '初识能控件
        InitializeComponent()
        '设置名字
        ConfigName.Text = name
    End Sub
    ''' <summary>
    ''' 获取和设置图片
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Image() As Image
        Get
            ' Passes straight through to the picture control, so the tile keeps no copy of the
            ' image.
            Return ptb.Image
        End Get
        Set(ByVal value As Image)
            ptb.Image = value
        End Set
    End Property


#Region "事件"
    ''' <summary>
    ''' 单击事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ConfigName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConfigName.Click
        ' Clicking the caption and clicking the picture do the same work, so the host needs only a
        ' single handler per tile.
        ConfigName.ForeColor = mOnColor
        RaiseEvent ConfigSelect() '触发事件
    End Sub

    Private Sub ptb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ptb.Click
        ConfigName.ForeColor = mOnColor
        RaiseEvent ConfigSelect() '触发事件
    End Sub

    Private Sub ConfigName_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConfigName.MouseEnter
        Me.Cursor = Cursors.Hand
        ConfigName.ForeColor = mOnColor     '鼠标移动至控件上当前控件字体颜色为mOnColor
    End Sub

    Private Sub ConfigName_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConfigName.MouseLeave
        ' The picture's own MouseLeave handler also resets these two values, so both parts of the
        ' tile end up in the same state.
        Me.Cursor = Cursors.Default
        ConfigName.ForeColor = mDefaultColor '鼠标离开后当前控件字体换原来的颜色
    End Sub

    Private Sub ptb_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ptb.MouseEnter
        Me.Cursor = Cursors.Hand
        ConfigName.ForeColor = mOnColor     '鼠标移动至控件上当前控件字体颜色为mOnColor
    End Sub

    Private Sub ptb_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ptb.MouseLeave
        Me.Cursor = Cursors.Default
        ConfigName.ForeColor = mDefaultColor '鼠标离开后当前控件字体换原来的颜色
    End Sub
#End Region

End Class
