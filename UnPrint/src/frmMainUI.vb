''' <summary>
''' Builds the main screen at run time from picture boxes, each drawn with the image stored in the
''' "UnPrint.Image" resources under the control's name plus an optional state suffix. The left
''' column of function buttons (imgBtns) switches which panel is shown: the software-type and
''' software-list pair, or the voucher, ledger, cashier-ledger, settings or online-tools panel.
''' Picking a type reloads NoteSelect, and picking an entry there raises eGetData, but only while
''' GetData is the selected button. The two lists scroll by moving their Top against SplitRight
''' using the NoteUpDown arrow buttons, which LoadUpDown shows only when a list is taller than its
''' InitHeight. On activation the form can prompt once for a scheme and match the stored server
''' connection against the Ini file, which fills the global software fields.
''' </summary>
Public Class frmMainUI

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Icon = GetIcon()
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
    End Sub

#Region "控件"
    ''' <summary>
    ''' Holds the left function buttons; its Selected button is read by the click, hover and
    ''' note-selection handlers, and Load sets it to GetData before any of them can be relied on.
    ''' </summary>
    Public WithEvents imgBtns As New ImageBtn


    ''' <summary>
    ''' Not created here: LoadControls assigns it, which also hooks the SelectNote handler, so it is
    ''' Nothing until Load has run LoadControls.
    ''' </summary>
    Public WithEvents NoteSelect As NotesSelect

    Public WithEvents NoteType As New NoteTypes

    ''' <summary>
    ''' Holds the four arrow buttons TypeUp, TypeDown, NoteUp and NoteDown, looked up by name in
    ''' LoadUpDown, FCommonSysF and NoteUpDown_Click.
    ''' </summary>
    Private WithEvents NoteUpDown As New ImageBtn


    '软件设置
    Public WithEvents eFSystem As New SystemConfig

    '在线应用
    Private WithEvents _OnLineApp As New OnLineApps

    '账簿查询
    Private WithEvents _Ledgers As New sLedger

    '凭证查询
    Public WithEvents eFVoucher As New sVoucher

    '出纳账查询
    Private WithEvents _CLLeg As New sCLLeg

#End Region

    Public sbpMSG As System.Windows.Forms.StatusBar
    Private SplitRight As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' ReDrawImage looks up name plus suffix here; "_A" is drawn on buttons that are not selected
    ''' or that the mouse leaves, "_B" on hover and "_C" on the newly selected button.
    ''' </summary>
    Private rm As New System.Resources.ResourceManager("UnPrint.Image", Me.GetType().Assembly)

    ''' <summary>
    ''' LoadControls splits this on ":" into one button per name, stacked top to bottom in this
    ''' order; the same names are the Case labels in imgBtns_Click and the keys in ImgBtnEnabled, so
    ''' a rename must change all of them.
    ''' </summary>
    Private strFunction As String = "GetData:Voucher:Ledger:CLLeg:System:OnLineApp" '左边工具条的名称
    ''' <summary>
    ''' Stays True while FSetSchemeName is empty, or while the dialog is accepted but no server
    ''' connection is stored, so the prompt repeats on later activations; it turns False on Cancel
    ''' or once a connection string exists.
    ''' </summary>
    Private _FBool As Boolean = True

    '自定义事件，传递文件名
    Public Event eGetData(ByVal FName As String, ByVal FGuid As String, ByVal FvId As String)

    ''' <summary>
    ''' Runs on every activation, so the scheme prompt is guarded by _FBool. Exceptions here are
    ''' written to the error log.
    ''' </summary>
    Private Sub frmMainUI_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            If DataSourceOpened Then
                gMainform.ChangeMenuState(MenuState.MainFormActive)
            End If
            If _FBool Then
                ' Leaving here keeps _FBool True, so this check runs again on the next activation.
                If ReadIni("FSetSchemeName", "") = "" Then Exit Sub
                Dim FSet As FrmSelScheme
                FSet = New FrmSelScheme
                ' The result is read before Dispose so the dialog can be released right away.
                Dim FResult As DialogResult = FSet.ShowDialog
                FSet.Dispose()
                If FResult = Windows.Forms.DialogResult.Cancel Then
                    _FBool = False
                    Exit Sub
                End If
                Dim svrConn As String = ReadIni("SetSvrSQLConnIni", "")
                If svrConn <> "" Then

                    ' Cleared before the file is read, so a failed match or an exception further
                    ' down still stops the prompt from coming back.
                    _FBool = False
                    ' Reset first so that, when no row matches, the globals end up at 0 and ""
                    ' rather than at an older scheme's values.
                    g_SoftTag = 0
                    g_SoftNameID = ""
                    g_SoftName = ""

                    Dim value As String
                    Dim i As Integer, FList() As String
                    Dim gDataSet As DataSet = New DataSet

                    ' ReadSchema takes the column layout from the file itself; rows of its "Ini"
                    ' table hold FKeyName/FKeyValue pairs.
                    gDataSet.ReadXml(IniPath, XmlReadMode.ReadSchema)
                    If gDataSet Is Nothing Then Exit Sub
                    Dim myDataTable As DataTable = gDataSet.Tables("Ini")
                    Dim myDataRows() As DataRow = myDataTable.Select("FKeyName='SetServerConnect'")
                    If myDataRows.Length > 0 Then
                        value = ""
                        For i = 0 To myDataRows.Length - 1
                            value = myDataRows(i)("FKeyValue")
                            If value <> "" Then
                                ' Field order is 0 = g_SoftNameID, 1 = g_SoftTag, 2 = g_SoftName,
                                ' 3 = connection, as in "id|tag|name|conn". A value with fewer
                                ' than four fields is skipped.
                                FList = value.Split("|")
                                If FList.Length > 3 AndAlso FList(3) = svrConn Then

                                    ' For the value "7|2|Acct|Server=s1" with svrConn "Server=s1",
                                    ' this sets g_SoftTag from "2", g_SoftNameID to "7" and
                                    ' g_SoftName to "Acct".
                                    g_SoftTag = FList(1)
                                    g_SoftNameID = FList(0)
                                    g_SoftName = FList(2)

                                    ' The loop keeps going after a match, so each matching row
                                    ' calls this again, and the globals keep the last matching
                                    ' row's fields.
                                    gMainform.CallGetDataBaseFrm()
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' The order matters: LoadControls creates NoteSelect and the arrow buttons before LoadUpDown
    ''' and LoadNotes use them, and ImgBtnEnabled(False) leaves Voucher, Ledger and CLLeg disabled
    ''' until it is called again with True.
    ''' </summary>
    Private Sub frmMainUI_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.NoteType.LoadNoteInfo()   '加载软件类型
            LoadControls()          '加载其他主界面控件
            LoadUpDown()            '加载上下卷试按钮
            Me.imgBtns.Selected = Me.imgBtns.Item("GetData") '默认选中
            ' "-1" is the type key passed for the first, default list before the user picks a
            ' type.
            Me.NoteSelect.LoadNotes("-1") '默认加载
            ImgBtnEnabled(False)
        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "36001", "", "")
        End Try
    End Sub

    '本函数的主要用途是，在没有连接服务器与数据库时，设置按钮的可用性
    Public Sub ImgBtnEnabled(ByVal _bool As Boolean)
        ' Each Item lookup is by the button names from strFunction; GetData, System and OnLineApp
        ' stay usable either way.
        If Me.imgBtns Is Nothing Then Exit Sub
        Me.imgBtns.Item("Voucher").Enabled = _bool
        Me.imgBtns.Item("Ledger").Enabled = _bool
        Me.imgBtns.Item("CLLeg").Enabled = _bool
    End Sub

    '符合功能切换
    Private Sub imgBtns_Click(ByVal sender As System.Windows.Forms.PictureBox, ByVal perSelected As System.Windows.Forms.PictureBox) Handles imgBtns.Click
        ' When this runs, Selected already names the clicked button: sender gets the "_C" image,
        ' perSelected goes back to "_A", and the Case below follows Selected.
        Try
            '换图片
            ReDrawImage(perSelected, "_A")
            ReDrawImage(sender, "_C")
            '软件信息表加载
            PubModel.MainUI.NoteSelect.ReLoad()
            PubModel.MainUI.NoteType.LoadNoteInfo()
            '对其他用户控件的可见进行处理
            Me.NoteType.Visible = False
            Me.NoteSelect.Visible = False
            ' Shown here because the GetData view needs them; FCommonSysF hides them again for
            ' every other page.
            Me.SplitRight.Visible = True
            Me.MiddleRight.Visible = True
            Me.eFSystem.Visible = False
            Me._OnLineApp.Visible = False
            Me._Ledgers.Visible = False
            Me.eFVoucher.Visible = False
            Me._CLLeg.Visible = False
            '加载功能页面
            Select Case Me.imgBtns.Selected.Name
                Case "GetData"
                    '标题变更
                    Me.labType.Text = "软件系列"
                    Me.labNotes.Text = "软件版本"
                    Me.NoteType.Visible = True
                    Me.NoteSelect.Visible = True
                    ' Brings back the arrow buttons that FCommonSysF hid, but only where a list
                    ' overflows.
                    LoadUpDown()

                Case "Voucher" '凭证查询
                    FCommonSysF("凭证查询")
                    Me.eFVoucher.Visible = True

                Case "Ledger" '账簿查询
                    FCommonSysF("账簿查询")
                    Me._Ledgers.Visible = True

                Case "CLLeg"   '出纳账簿查询
                    FCommonSysF("出纳账查询")
                    Me._CLLeg.Visible = True

                Case "System"   '软件设置
                    FCommonSysF("系统设置")
                    Me.eFSystem.Visible = True

                Case "OnLineApp"    '在线应用
                    FCommonSysF("应用工具")
                    Me._OnLineApp.Visible = True
            End Select

        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "36002", "", "")
        End Try
    End Sub

    '普通系统功能的页面加载
    Private Sub FCommonSysF(ByVal _Title As String)
        ' Shared by every page except GetData: it puts the page title in the status bar and
        ' labType, blanks labNotes and hides the right strip and all four arrows to widen the
        ' page.
        Try
            Me.sbpMSG.Text = _Title
            Me.labType.Text = Me.sbpMSG.Text
            Me.labNotes.Text = ""
            '将右边的竖条隐藏，节省空间
            Me.SplitRight.Visible = False
            Me.MiddleRight.Visible = False
            Me.NoteUpDown.Item("NoteUp").Visible = False
            Me.NoteUpDown.Item("NoteDown").Visible = False
            Me.NoteUpDown.Item("TypeUp").Visible = False
            Me.NoteUpDown.Item("TypeDown").Visible = False

        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    '鼠标移入
    Private Sub imgBtns_MouseEnter(ByVal sender As System.Windows.Forms.PictureBox, ByVal ex As System.EventArgs) Handles imgBtns.MouseEnter
        On Error Resume Next
        ' The selected button is skipped so it keeps its "_C" image while the mouse passes over
        ' it.
        If sender.Name <> Me.imgBtns.Selected.Name Then ReDrawImage(sender, "_B")
    End Sub
    '鼠标移动
    Private Sub imgBtns_MouseMove(ByVal sender As System.Windows.Forms.PictureBox, ByVal ex As System.Windows.Forms.MouseEventArgs) Handles imgBtns.MouseMove
        sender.Cursor = Cursors.Hand
    End Sub
    '鼠标移出
    Private Sub imgBtns_MouseLeave(ByVal sender As System.Windows.Forms.PictureBox, ByVal ex As System.EventArgs) Handles imgBtns.MouseLeave
        On Error Resume Next
        If sender.Name <> Me.imgBtns.Selected.Name Then ReDrawImage(sender, "_A")
    End Sub

    '由软件列表选择框，发起的信号
    Private Sub NoteSelect_SelectNote(ByVal FName As String, ByVal FGuid As String, ByVal FvId As String) Handles NoteSelect.SelectNote
        Try
            ' Selections made while another function is active are dropped and raise nothing.
            Select Case Me.imgBtns.Selected.Name
                Case "GetData"
                    RaiseEvent eGetData(FName, FGuid, FvId)
            End Select
        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    '上下翻页
    Private Sub NoteUpDown_Click(ByVal sender As System.Windows.Forms.PictureBox, ByVal e As System.Windows.Forms.PictureBox) Handles NoteUpDown.Click
        Try
            ' Scrolling moves the list's Top, and SplitRight.Top is its resting top line: NoteUp
            ' shifts the list down two rows and clamps at that line, so with SplitRight.Top 100,
            ' ItemHeight 20 and Top 70 it goes to 110 and is clamped to 100.
            Select Case sender.Name
                Case "NoteUp"
                    If Me.NoteSelect.Top < SplitRight.Top Then

                        Me.NoteSelect.Top += Me.NoteSelect.ItemHeight * 2
                        If Me.NoteSelect.Top > SplitRight.Top Then
                            Me.NoteSelect.Top = SplitRight.Top
                        End If
                    End If

                Case "NoteDown"
                    ' The left side is the list height still below SplitRight.Top; with Height
                    ' 500, InitHeight 300 and SplitRight.Top 100, a Top of -80 gives 320, so Top
                    ' becomes -120, which gives 280 and is clamped to 100 - 200 = -100.
                    If Me.NoteSelect.Height - (SplitRight.Top - Me.NoteSelect.Top) > Me.NoteSelect.InitHeight Then
                        Me.NoteSelect.Top -= Me.NoteSelect.ItemHeight * 2
                        If Me.NoteSelect.Height - (SplitRight.Top - Me.NoteSelect.Top) < Me.NoteSelect.InitHeight Then
                            Me.NoteSelect.Top = SplitRight.Top - (Me.NoteSelect.Height - Me.NoteSelect.InitHeight)
                        End If
                    End If

                ' Same rules as NoteUp/NoteDown, but the type list moves three rows per click.
                Case "TypeUp"
                    If Me.NoteType.Top < SplitRight.Top Then
                        Me.NoteType.Top += Me.NoteType.ItemHeight * 3
                        If Me.NoteType.Top > SplitRight.Top Then
                            Me.NoteType.Top = SplitRight.Top
                        End If
                    End If

                Case "TypeDown"
                    If Me.NoteType.Height - (SplitRight.Top - Me.NoteType.Top) > Me.NoteType.InitHeight Then
                        Me.NoteType.Top -= Me.NoteType.ItemHeight * 3
                        If Me.NoteType.Height - (SplitRight.Top - Me.NoteType.Top) < Me.NoteType.InitHeight Then
                            Me.NoteType.Top = SplitRight.Top - (Me.NoteType.Height - Me.NoteType.InitHeight)
                        End If
                    End If
            End Select
        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    '选择软品类型，详细列表的变更
    Private Sub NoteType_TypeSelect(ByVal typeGuid As String, ByVal typeName As String) Handles NoteType.TypeSelect
        On Error Resume Next
        ' Loading a different type changes NoteSelect's height, so LoadUpDown runs right after to
        ' show or hide its arrows and reset its Top.
        Me.NoteSelect.LoadNotes(typeGuid)
        LoadUpDown()
    End Sub

    '软品类型点击了标题，则对竖向滚动条控件，写入点位置
    Private Sub NoteType_TypeCollapse() Handles NoteType.TypeCollapse
        On Error Resume Next
        ' Compares the space above the list (from the list's Top up to imgBtns.Top) with the space
        ' below its bottom edge, then either puts the bottom on the form's height or puts the top
        ' back at imgBtns.Top.
        If Me.imgBtns.Top - Me.NoteType.Top > (Me.Height - (Me.NoteType.Top + Me.NoteType.Height)) Then
            Me.NoteType.Top = Me.Height - Me.NoteType.Height
        Else
            Me.NoteType.Top = Me.imgBtns.Top
        End If
    End Sub

#Region "背景上的图标控件"
    Private WithEvents labShop As New Label
    Private labType As New Label
    Private labNotes As New Label
    ''' <summary>
    ''' A field rather than a local because imgBtns_Click and FCommonSysF toggle it, and later
    ''' layout measures from its Left.
    ''' </summary>
    Private MiddleRight As New PictureBox

    ''' <summary>
    ''' Each ReDrawImage call resizes its box to the image, so every position that uses another
    ''' box's Width or Height is worked out only after that box has been drawn.
    ''' </summary>
    Private Sub LoadControls()
        Try
            '背景图全部建立
            Dim Title As PictureBox                 '顶部背景
            Dim TopMiddle As PictureBox             '顶部中间背景，下同
            Dim TopRight As PictureBox              '相关于左中右，中左上
            Dim MiddleBack As PictureBox
            Dim MiddleLeft As PictureBox
            Dim MiddleMiddle As PictureBox

            Dim SplitLeft As PictureBox
            Dim BtnSplit As PictureBox

            Dim TypeUp As New PictureBox
            Dim TypeDown As New PictureBox
            Dim NoteUp As New PictureBox
            Dim NoteDown As New PictureBox

            Dim LeftBlank As PictureBox
            '标题
            Title = New PictureBox
            Title.Name = "Title"
            Title.Location = New Point(0, 0)
            ReDrawImage(Title)

            TopMiddle = New PictureBox
            TopMiddle.Name = "TopMiddle"
            TopMiddle.Location = New Point(Title.Left + Title.Width, 0)
            ReDrawImage(TopMiddle)
            ' The size is set after ReDrawImage because ReDrawImage resets Size to the image size;
            ' StretchImage then fills the top band across the form.
            TopMiddle.Size = New Size(Me.Width - Title.Width, Title.Height)
            TopMiddle.SizeMode = PictureBoxSizeMode.StretchImage

            TopRight = New PictureBox
            TopRight.Name = "TopRight"
            ReDrawImage(TopRight)
            ' Placed only after drawing, because its Width comes from the image, which pins it to
            ' the right edge.
            TopRight.Location = New Point(Me.ClientSize.Width - TopRight.Width, 0)
            TopRight.BringToFront()

            Me.labShop.Width = 80
            Me.labShop.BackColor = Color.Transparent
            Me.labShop.Location = New Point(80, 50)
            ' As a child of TopRight, the label's (80, 50) is measured from TopRight's corner, not
            ' the form's.
            TopRight.Controls.Add(Me.labShop)

            MiddleLeft = New PictureBox
            MiddleLeft.Name = "MiddleLeft"
            MiddleLeft.Location = New Point(0, Title.Height)
            ReDrawImage(MiddleLeft)

            '分条 
            SplitLeft = New PictureBox
            With SplitLeft
                .Name = "SplitLeft"
                .Location = New Point(MiddleLeft.Width, MiddleLeft.Top)
                ReDrawImage(SplitLeft)
                ' Stretched down from its top to the form's height after drawing, since drawing
                ' sets the image's own height.
                .Height = Me.Height - .Top
                .SizeMode = PictureBoxSizeMode.StretchImage
            End With

            MiddleMiddle = New PictureBox
            MiddleMiddle.Name = "MiddleMiddle"
            MiddleMiddle.Location = New Point(SplitLeft.Left + SplitLeft.Width, MiddleLeft.Top)
            ReDrawImage(MiddleMiddle)

            MiddleBack = New PictureBox
            MiddleBack.Name = "MiddleBack"
            MiddleBack.Location = New Point(MiddleMiddle.Left + MiddleMiddle.Width, MiddleLeft.Top)
            ReDrawImage(MiddleBack)
            MiddleBack.Width = Me.Width - MiddleBack.Left
            MiddleBack.SizeMode = PictureBoxSizeMode.StretchImage

            '加入标签
            With Me.labType
                .BackColor = Color.Transparent
                .Text = "软件系列"
                .Font = New Font("宋体", 9, FontStyle.Bold)
                .TextAlign = ContentAlignment.BottomLeft
                .AutoSize = True
                .ForeColor = Color.FromArgb(35, 95, 182)
                ' Centres the label vertically within MiddleMiddle's height; the "/" result is
                ' rounded back to an integer for Point.
                .Location = New Point(3, (MiddleMiddle.Height - .Height) / 2)
            End With
            labType.BringToFront()
            MiddleBack.Controls.Add(labType)

            MiddleRight.Name = "MiddleRight"
            ' Sits a fixed 300 px from the form's right edge and divides the type area on its left
            ' from the software list on its right.
            MiddleRight.Location = New Point(Me.Width - 300, MiddleLeft.Top)
            ReDrawImage(MiddleRight)
            MiddleRight.BringToFront()

            '加入标签
            With labNotes
                .BackColor = Color.Transparent
                .Text = "软件版本"
                .Font = New Font("宋体", 9, FontStyle.Bold)
                .TextAlign = ContentAlignment.BottomLeft
                .AutoSize = True
                .ForeColor = Color.FromArgb(35, 95, 182)
                ' The label is a child of MiddleBack, so subtracting MiddleBack.Left puts it 15 px
                ' right of MiddleRight on screen.
                .Location = New Point(MiddleRight.Left - MiddleBack.Left + 15, labType.Top)
            End With
            labNotes.BringToFront()
            MiddleBack.Controls.Add(labNotes)

            '按钮控件建立
            Dim arr() As String
            Dim i As Int16
            Dim Top As Integer
            Dim PicAny As PictureBox
            ' Buttons are 44 px apart from the bottom of MiddleLeft; the separator BtnSplit is
            ' drawn at index Length - 2 (System) before that button reads its Height, and System
            ' and OnLineApp are pushed down by that height, e.g. System at Top + 176 +
            ' BtnSplit.Height.
            arr = Split(strFunction, ":")
            BtnSplit = New PictureBox
            Top = MiddleLeft.Top + MiddleLeft.Height
            For i = 0 To arr.Length - 1
                PicAny = New PictureBox
                If i = arr.Length - 2 Then
                    With BtnSplit
                        .Name = "BtnSplit"
                        .Location = New Point(0, Top + i * 44)
                        ReDrawImage(BtnSplit)
                    End With
                    PicAny.Location = New Point(0, Top + i * 44 + BtnSplit.Height)
                End If
                PicAny.Name = arr(i)
                If PicAny.Name = "OnLineApp" Or PicAny.Name = "System" Then
                    PicAny.Location = New Point(0, Top + i * 44 + BtnSplit.Height)
                Else
                    PicAny.Location = New Point(0, Top + i * 44)
                End If

                ReDrawImage(PicAny, "_A")
                Me.imgBtns.add(PicAny)
            Next

            LeftBlank = New PictureBox
            LeftBlank.Name = "LeftBlank"
            ReDrawImage(LeftBlank)
            ' Fills the left column below the last button and the separator.
            LeftBlank.Location = New Point(0, Me.imgBtns.Top + Me.imgBtns.Height + BtnSplit.Height)
            LeftBlank.Size = New Size(Me.imgBtns.Width, Me.Height - Me.imgBtns.Height - Title.Height)
            LeftBlank.SizeMode = PictureBoxSizeMode.StretchImage
            LeftBlank.Refresh()

            '软件类型
            Me.NoteType.Location = New Point(MiddleMiddle.Left, MiddleMiddle.Top + MiddleMiddle.Height)
            Me.NoteType.Size = New Size((MiddleRight.Left - MiddleMiddle.Left), Me.Height - Me.NoteType.Top - 10)
            Me.Controls.Add(Me.NoteType)
            '软件设置界面
            Me.eFSystem.Location = New Point(MiddleMiddle.Left * 1.5, MiddleMiddle.Top - 10)
            Me.eFSystem.Size = New Size((MiddleRight.Left - MiddleMiddle.Left) / 1.5, Me.Height - Me.NoteType.Top - 10)
            Me.eFSystem.Visible = False
            Me.Controls.Add(Me.eFSystem)
            '凭证查询
            Me.eFVoucher.Location = New Point(MiddleMiddle.Left * 1.5, MiddleMiddle.Top - 50)
            Me.eFVoucher.Size = New Size((MiddleRight.Left - MiddleMiddle.Left) / 1.5, Me.Height - Me.NoteType.Top - 10)
            Me.eFVoucher.Visible = False
            Me.Controls.Add(Me.eFVoucher)
            '账簿查询
            Me._Ledgers.Location = New Point(MiddleMiddle.Left * 1.5, MiddleMiddle.Top - 10)
            Me._Ledgers.Size = New Size((MiddleRight.Left - MiddleMiddle.Left) / 1.5, Me.Height - Me.NoteType.Top - 10)
            Me._Ledgers.Visible = False
            Me.Controls.Add(Me._Ledgers)
            '出纳账查询
            Me._CLLeg.Location = New Point(MiddleMiddle.Left * 1.5, MiddleMiddle.Top)
            Me._CLLeg.Size = New Size((MiddleRight.Left - MiddleMiddle.Left) / 1.5, Me.Height - Me.NoteType.Top - 10)
            Me._CLLeg.Visible = False
            Me.Controls.Add(Me._CLLeg)
            '在线更新
            Me._OnLineApp.Location = New Point(MiddleMiddle.Left * 1.5, MiddleMiddle.Top - 10)
            Me._OnLineApp.Size = New Size((MiddleRight.Left - MiddleMiddle.Left) / 1.5, Me.Height - Me.NoteType.Top - 10)
            Me._OnLineApp.Visible = False
            Me.Controls.Add(Me._OnLineApp)

            '写入左右分条
            SplitRight = New PictureBox
            With SplitRight
                .Name = "SplitRight"
                ' Its Top is the line both lists scroll against in NoteUpDown_Click and
                ' LoadUpDown.
                .Location = New Point(MiddleRight.Left, Me.NoteType.Top)
            End With
            ReDrawImage(SplitRight)
            Me.Controls.Add(SplitRight)

            '软件列表
            Me.NoteSelect = New NotesSelect
            ' Sits just right of MiddleRight at the same top and height as NoteType.
            Me.NoteSelect.Location = New Point(MiddleRight.Left - 1, Me.NoteType.Top)
            Me.NoteSelect.Size = New Size(Me.Width - MiddleRight.Left - 1, Me.NoteType.Height)
            Me.Controls.Add(Me.NoteSelect)

            '软件类型上下移控制
            With TypeUp
                .Name = "TypeUp"
                ReDrawImage(TypeUp)
                .SizeMode = PictureBoxSizeMode.StretchImage
                ' The arrows sit near the bottom, left of SplitRight, and start hidden until
                ' LoadUpDown finds a list that overflows.
                .Location = New Point(SplitRight.Left - TypeUp.Width - 10, Me.Height - 2 * TypeUp.Height - 40)
                .Refresh()
                .Visible = False
            End With
            Me.NoteUpDown.add(TypeUp)

            With TypeDown
                .Name = "TypeDown"
                .Location = New Point(TypeUp.Left, TypeUp.Top + TypeUp.Height + 2)
                ReDrawImage(TypeDown)

                .SizeMode = PictureBoxSizeMode.StretchImage
                .Refresh()
                .Visible = False
            End With
            Me.NoteUpDown.add(TypeDown)


            With NoteUp
                .Name = "NoteUp"
                ReDrawImage(NoteUp)
                ' NoteUp shares TypeUp's height but sits at the form's right edge, over the
                ' software list.
                .Location = New Point(Me.Width - NoteUp.Width - 10, TypeUp.Top)
                .SizeMode = PictureBoxSizeMode.StretchImage
                .Refresh()
                .Visible = False
                .BringToFront()
            End With
            Me.NoteUpDown.add(NoteUp)

            With NoteDown
                .Name = "NoteDown"
                .Location = New Point(NoteUp.Left, NoteUp.Top + NoteUp.Height + 2)
                ReDrawImage(NoteDown)

                .SizeMode = PictureBoxSizeMode.StretchImage
                .Refresh()
                .Visible = False
                .BringToFront()
            End With
            Me.NoteUpDown.add(NoteDown)

        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    Private Sub labShop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles labShop.Click
        On Error Resume Next
        ' On Error Resume Next stops a failure to open the browser from raising an error.
        Call Process.Start("http://www.shop.example")
    End Sub

    Private Sub labShop_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles labShop.MouseMove
        labShop.Cursor = Cursors.Hand
    End Sub


    '重画图像
    Private Sub ReDrawImage(ByRef aPictureBox As PictureBox, Optional ByVal strType As String = "")
        ' ReDrawImage is also how the boxes built in LoadControls get onto the form: a box with no
        ' image yet is added to Controls, and the image read for name plus suffix replaces the old
        ' one.
        Dim NewImage As Image
        Try
            If aPictureBox Is Nothing Then Exit Sub
            ' A missing resource yields Nothing, which clears the image and leaves the box's size
            ' unchanged.
            NewImage = rm.GetObject(aPictureBox.Name & strType)
            If aPictureBox.Image Is Nothing Then
                '没有加载过，则加入到控件组
                Me.Controls.Add(aPictureBox)
            End If
            Dim OldImage As Image = aPictureBox.Image
            aPictureBox.Image = NewImage
            ' The old image is disposed only after the new one is assigned, so the box never holds
            ' a disposed image.
            If Not OldImage Is Nothing Then OldImage.Dispose()
            If Not aPictureBox.Image Is Nothing Then aPictureBox.Size = aPictureBox.Image.Size
        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)
            Exit Sub
        End Try
    End Sub

    '软件记录翻页按钮的加载
    Private Sub LoadUpDown()
        Try
            ' A list no taller than InitHeight hides its arrows and returns to SplitRight.Top, so
            ' it is not left scrolled out of view after a reload.
            If Me.NoteSelect.Height > Me.NoteSelect.InitHeight Then
                Me.NoteUpDown.Item("NoteUp").Visible = True
                Me.NoteUpDown.Item("NoteDown").Visible = True
                Me.NoteUpDown.Item("NoteUp").BringToFront()
                Me.NoteUpDown.Item("NoteDown").BringToFront()
            Else
                Me.NoteUpDown.Item("NoteUp").Visible = False
                Me.NoteUpDown.Item("NoteDown").Visible = False
                Me.NoteSelect.Top = SplitRight.Top
            End If

            If Me.NoteType.Height > Me.NoteType.InitHeight Then
                Me.NoteUpDown.Item("TypeUp").Visible = True
                Me.NoteUpDown.Item("TypeDown").Visible = True
                Me.NoteUpDown.Item("TypeUp").BringToFront()
                Me.NoteUpDown.Item("TypeDown").BringToFront()
            Else
                Me.NoteUpDown.Item("TypeUp").Visible = False
                Me.NoteUpDown.Item("TypeDown").Visible = False
                Me.NoteType.Top = SplitRight.Top
            End If
        Catch ex As System.Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    Private Sub NoteUpDown_MouseMove(ByVal sender As System.Windows.Forms.PictureBox, ByVal ex As System.Windows.Forms.MouseEventArgs) Handles NoteUpDown.MouseMove
        On Error Resume Next
        sender.Cursor = Cursors.Hand
    End Sub
#End Region
End Class
