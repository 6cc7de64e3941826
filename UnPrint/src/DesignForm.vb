' Hosts the template designer: each opened .ndf template gets its own tab holding a Note control.
' Main-menu and toolbar clicks are routed by name to OnFile, OnEdit, OnView, OnDraw and OnOperate,
' which act on ActiveNote. Two hashtables keep the per-template NoteInfo and NoteState, keyed by
' the template's physical file path, which is also stored in each tab's Tag. Switching tabs
' reloads ActiveNote and ActNoteState from them. Note events update that state, and UpdateCmdUI
' turns it into enabled and checked flags on both toolbar and menu. New, open, save and save-as
' keep a database record per template, whose id is NoteInfo.FileID.
Imports System.IO

Public Class DesignForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Raised by SaveNote with the template's database id after a direct binary save, whether or
    ''' not the write succeeded; the Save As branch of SaveNote returns before raising it.
    ''' </summary>
    Public Event SaveNDF(ByVal fileid As Int32)

    '哈希表:包含标签名称、Note、TabIndex, FileID
    Private htNDFs As New Hashtable()
    ''' <summary>
    ''' Set by OpenNDFFile and Tab_SelectedIndexChanged, and cleared when the last tab goes away;
    ''' most command handlers check it for Nothing before acting.
    ''' </summary>
    Private ActiveNote As AxNOTELib.AxNote  '当前活动窗口
    Private htNoteStates As New Hashtable() '哈希表：保存文件的标题，用于帮助记录标题的变化情况
    ''' <summary>
    ''' A value copy of the selected tab's entry in htNoteStates; because NoteState is a structure,
    ''' changes made here only persist once written back to htNoteStates, as the Note event handlers
    ''' do.
    ''' </summary>
    Private ActNoteState As NoteState '保存当前窗口的Note状态
    ''' <summary>
    ''' Read from the print-test options on each print or preview and checked by Note_QueryData,
    ''' which leaves every field blank while it is True.
    ''' </summary>
    Dim bNoDataPrint As Boolean '是否禁止套打底纹

    ''' <summary>
    ''' Per-template record held in htNDFs. bNewFile stays True from NewNote until the first
    ''' successful save. TabIndex is the tab count when the page was added, which NewNote uses to
    ''' find the page for its caption.
    ''' </summary>
    Private Structure NoteInfo
        Dim TabIndex As Integer
        Dim Note As AxNOTELib.AxNote
        Dim FileID As Integer '文件编码
        Dim bNewFile As Boolean '是否是新建的文件
    End Structure

    ''' <summary>
    ''' Command availability for one template, filled by Note_SelectChange and Note_MultiEvents and
    ''' turned into menu and toolbar state by UpdateCmdUI.
    ''' </summary>
    Private Structure NoteState
        Dim bCutCopy As Boolean
        Dim bClear As Boolean
        Dim bAlignSameSize As Boolean
        Dim bEvenlySpace As Boolean
        Dim bProperty As Boolean
        Dim bFullHeight As Boolean
        Dim bCanRedo As Boolean
        Dim bCanUndo As Boolean
        Dim bNew As Boolean
    End Structure

#Region "DesignForm"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
        Try
            ' A missing or unreadable icon is only logged, so the form still opens with its
            ' default icon.
            Me.Icon = UnPrint.PubModel.GetIcon '设置图标
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try

    End Sub

#End Region

#Region "类事件、菜单事件 及 按钮事件"
    ''' <summary>
    ''' Subscribes to the main form's shared menu click event; since that menu serves other child
    ''' forms as well, MenuItem_Click filters clicks by the active MDI child.
    ''' </summary>
    Private Sub DesiForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ''功能:系统菜单事件、工具条事件
        AddHandler gMainform.MenuItems.Click, AddressOf MenuItem_Click
        Call UpdateCmdUI()
        gMainform.MenuItems("ToolBar").Checked = True
    End Sub

    ''' <summary>
    ''' Groups menu item names into the same handlers the toolbar uses; a click while another child
    ''' is active, or on a name in no group, is ignored.
    ''' </summary>
    Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        '功能:系统菜单事件处理

        If gMainform.ISActiveChild(Me) <> True Then Exit Sub
        With CType(sender, UMenuItem)
            Select Case .Name
                Case "New", "Open", "Save", "SaveAs", "Close", "Import", "Export", _
                    "PageSetup", "PrintSetup", "PrintView", "Print", "PrintOption"
                    OnFile(.Name)
                Case "Undo", "Redo", "Cut", "Copy", "Paste", "Clear", "SelectAll", _
                    "SelectPart", "Property"
                    OnEdit(.Name)
                Case "ToolBar", "ZoomScale", "SquareMode", "DashTextBorder", "TransSelect", "WholeSetup"
                    OnView(.Name)
                Case "Select", "Line", "Rect", "Text"
                    OnDraw(.Name)
                Case "AlignLeft", "AlignRight", "AlignTop", "AlignBottom", "SameHeight", _
                    "SameWidth", "SameBoth", "EvenlyHorz", "EvenlyVert", "FullHeight"
                    OnOperate(.Name)
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Routes toolbar clicks by the tool's category caption, which names one of the File, Edit,
    ''' View, Draw and Operate menus, and passes the tool name on; tool names must match the Case
    ''' labels in those handlers.
    ''' </summary>
    Private Sub ABar_ToolClick(ByVal sender As System.Object, ByVal e As AxActiveBar2Library.IActiveBar2Events_ToolClickEvent) Handles ABar.ToolClick
        ''ABar事件
        Dim sMenu, sName As String

        sMenu = e.tool.Category
        sName = e.tool.Name

        Select Case sMenu
            Case "文件(F)"
                Call OnFile(sName)
            Case "编辑(E)"
                Call OnEdit(sName)
            Case "视图(V)"
                Call OnView(sName)
            Case "绘制(D)"
                Call OnDraw(sName)
            Case "操作(O)"
                Call OnOperate(sName)
        End Select

    End Sub

    ''' <summary>
    ''' Runs in two passes. The first Select handles commands that need no open template (New, Exit,
    ''' Open, Import, Export). After the tab-count check, the second handles commands on the
    ''' selected tab, whose Tag is the physical path used as the hashtable key.
    ''' </summary>
    Private Sub OnFile(ByVal ToolName As String)
        ''功能:处理系统菜单、ABar文件菜单事件
        '附注:菜单项名称要与工具的名称一致
        Select Case ToolName
            Case "New"
                NewNote()
            Case "Exit"
                Close()
            Case "Open"
                OnFileOpen() '开启模板
            Case "Import"
                Try
                    Dim dlgImportFrm As New dlgImportNote
                    dlgImportFrm.ShowDialog(Me.MdiParent)
                Catch err As Exception
                    WriteErrorLogs(err.ToString)
                    MsgShow(err, "22013", "打开引入模板功能失败。", "")
                End Try

            Case "Export" '引出模板
                Try
                    Dim dlgOpenFrm As New dlgOpenNote
                    Dim Result As System.Windows.Forms.DialogResult '返回值
                    Dim FileName As String

                    ' The library dialog picks which stored template to export; cancelling it or
                    ' the save dialog ends the export without copying anything.
                    Result = (dlgOpenFrm.ShowDialog(Me.MdiParent)) '打开模型库窗口
                    If Result <> DialogResult.OK Then Exit Try


                    Dim dlg As New SaveFileDialog '打开窗口
                    dlg.Title = "引出模板文件"
                    dlg.Filter = "模板文件(*.ndf)|*.ndf|所有文件(*.*)|*.*"
                    If dlg.ShowDialog() <> DialogResult.OK Then Exit Try

                    ' The chosen template is resolved to its physical path; an empty result means
                    ' there is nothing to copy, and an existing target file is overwritten.
                    FileName = CheckNoteFilePath(dlgOpenFrm.FileName) '获取文件的物理路径
                    If FileName = String.Empty Then Exit Try
                    File.Copy(FileName, dlg.FileName, True)
                Catch err As Exception
                    WriteErrorLogs(err.ToString)
                    MsgShow(err, "22014", "引出模板文件失败。", "")
                End Try


        End Select

        ' Everything below acts on an open template, so Save, Close and the print commands do
        ' nothing while no tab exists.
        If Tab.TabPages.Count = 0 Then Exit Sub

        '套打件的子菜单项
        Select Case ToolName
            Case "Save"
                SaveNote(ActiveNote, Tab.SelectedTab.Tag)
            Case "SaveAs"
                NoteSaveAs(ActiveNote, Tab.SelectedTab.Tag)
            Case "Close"
                pcbClose_Click(pcbClose, New System.EventArgs)
            Case "PageSetup", "PrintSetup", "PrintView", "Print", "PrintOption"
                Call On_Print(ToolName)
        End Select

    End Sub

    Private Sub OnFileOpen()
        '选择要设计的模板
        Dim dlgFrm As New dlgOpenNote

        Try
            Dim Result As System.Windows.Forms.DialogResult '返回值

            Result = (dlgFrm.ShowDialog(Me.MdiParent)) '打开模型库窗口

            If Result <> DialogResult.OK Then
                Exit Sub '返回
            End If

            ' DesignFile either opens a new tab for the file or switches to the tab that already
            ' holds it.
            DesignFile(dlgFrm.FileName, dlgFrm.FileID) '设计
        Catch err As Exception
            WriteErrorLogs(err.ToString)
        Finally
            dlgFrm = Nothing
            GC.Collect()
        End Try

    End Sub

    ''' <summary>
    ''' Runs page setup, printer setup, print, preview or print options on the active template. The
    ''' printer settings are captured before the action and compared afterwards, so a changed
    ''' printer setup marks the template as modified.
    ''' </summary>
    Private Sub On_Print(ByVal ToolName As String) 'ByVal
        '功能:处理系统菜单、ABar文件菜单事件
        '附注:菜单项名称要与工具的名称一致

        If Tab.TabPages.Count = 0 Then Exit Sub
        If ActiveNote Is Nothing Then Exit Sub

        Dim i, EntryCount, BlankRcdCount As Long
        Dim OldPrinterSetting As Object
        Dim bDirty As Boolean

        OldPrinterSetting = ActiveNote.PrinterSetting

        Try
            With ActiveNote
                '获取打印设置
                Select Case ToolName
                    Case "PageSetup"
                        .Action = NOTELib.KN_ACTION.knActionPageSetup
                    Case "PrintSetup"
                        .Action = NOTELib.KN_ACTION.knActionSetupPrint
                    Case "Print"
                        ' Print and preview fill the template with sample records from the test
                        ' options: RecordCount defaults to 1 and EntryCount to 3, and anything
                        ' below 1 is raised to 1, so an option of 0 records still prints one
                        ' record.
                        BlankRcdCount = CLng(getNotePrintINI(NotePrintINI.PrintTestOption, "RecordCount", CStr(1)))
                        If BlankRcdCount < 1 Then BlankRcdCount = 1
                        EntryCount = CLng(getNotePrintINI(NotePrintINI.PrintTestOption, "EntryCount", CStr(3)))
                        If EntryCount < 1 Then EntryCount = 1
                        bNoDataPrint = CBool(getNotePrintINI(NotePrintINI.PrintTestOption, "NoDataPrint", CStr(0)))

                        ' Filling sample records must not count as an edit, so Dirty is saved
                        ' before and restored after; otherwise a plain print would prompt for
                        ' saving on close. Example: RecordCount 2 and EntryCount 3 give records 1
                        ' and 2 three entries each.
                        bDirty = .Dirty
                        .RecordCount = CInt(BlankRcdCount)
                        For i = 1 To BlankRcdCount
                            .EntrysInRecord(CInt(i)) = EntryCount
                        Next
                        .Dirty = bDirty
                        .Action = NOTELib.KN_ACTION.knActionPrint
                    Case "PrintView"
                        BlankRcdCount = CLng(getNotePrintINI(NotePrintINI.PrintTestOption, "RecordCount", CStr(1)))
                        If BlankRcdCount < 1 Then BlankRcdCount = 1
                        EntryCount = CLng(getNotePrintINI(NotePrintINI.PrintTestOption, "EntryCount", CStr(3)))
                        If EntryCount < 1 Then EntryCount = 1
                        bNoDataPrint = CBool(getNotePrintINI(NotePrintINI.PrintTestOption, "NoDataPrint", CStr(0)))

                        ' The explanatory dialog appears unless the option is stored as false; the
                        ' default -1 converts to True, so it shows until turned off.
                        If CBool(getNotePrintINI(NotePrintINI.PrintTestOption, "ShowTestAgain", "-1")) = True Then ''询问是否再显示
                            Dim msgFrm As New dlgPrintTestMSG
                            msgFrm.ShowDialog(Me.MdiParent)
                        End If

                        bDirty = .Dirty
                        .RecordCount = CInt(BlankRcdCount)
                        For i = 1 To BlankRcdCount
                            .EntrysInRecord(CInt(i)) = EntryCount
                        Next
                        .Dirty = bDirty

                        .Action = NOTELib.KN_ACTION.knActionPreview
                    Case "PrintOption"
                        '打印选项设置
                        Try
                            Dim fPrntOption As New dlgPrintOption
                            fPrntOption.ShowDialog(Me.MdiParent)
                        Catch err As Exception
                            WriteErrorLogs(err.ToString)
                            MsgShow(err, "22017", "打开打印选项设置功能错误。", "")
                        End Try
                End Select

                ' Applied after every action in this method, dialogs included, so Dirty is raised
                ' whenever the printer-setting array differs from the one captured before.
                If IsPrtSettingChanged(OldPrinterSetting, .PrinterSetting) = True Then
                    .Dirty = True
                End If

            End With

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Compares two printer-setting arrays element by element. Returns True when either is Nothing,
    ''' when the upper bounds differ, or at the first differing element; False only when the bounds
    ''' match and all elements are equal. Example: arrays with upper bounds 2 and 3 give True
    ''' without comparing contents.
    ''' </summary>
    Public Function IsPrtSettingChanged(ByVal s1 As Object, ByVal s2 As Object) As Boolean
        '功能:判断打印机设置是否有改变
        Dim lb1, lb2 As Integer
        Dim i As Long
        Dim bChanged As Boolean

        bChanged = True
        If s1 Is Nothing Or s2 Is Nothing Then
            '
        Else

            lb1 = UBound(s1)
            lb2 = UBound(s2)

            If lb1 = lb2 Then
                For i = LBound(s1) To UBound(s1)
                    If s1(i) <> s2(i) Then Return bChanged
                Next
                bChanged = False
            End If

        End If

        IsPrtSettingChanged = bChanged
    End Function


    Private Sub OnEdit(ByVal ToolName As String)
        ' Errors from the Note actions are skipped, so a failed edit command does not stop the
        ' menu handler or reach the user.
        On Error Resume Next

        If Tab.TabCount = 0 Then Exit Sub
        ''当前窗体合法
        If ActiveNote Is Nothing Then Exit Sub

        Dim dlg As dlgSelect '选择窗体
        With ActiveNote
            '编辑子菜单项
            Select Case ToolName
                Case "Undo"
                    .Action = NOTELib.KN_ACTION.knActionUndo
                Case "Redo"
                    .Action = NOTELib.KN_ACTION.knActionRedo
                Case "Cut"
                    .Action = NOTELib.KN_ACTION.knActionCut
                Case "Copy"
                    .Action = NOTELib.KN_ACTION.knActionCopy
                Case "Paste"
                    .Action = NOTELib.KN_ACTION.knActionPaste
                Case "Clear"
                    .Action = NOTELib.KN_ACTION.knActionClear
                Case "SelectAll"
                    Call .SelectPart("Type", &HFFFF)
                Case "SelectPart"
                    If ActiveNote Is Nothing Then Exit Sub
                    '选择部分
                    dlg = New dlgSelect(ActiveNote)
                    Call dlg.ShowDialog(Me.MdiParent)
                    dlg = Nothing
                Case "Property"
                    ' Property opens the control's setup for units; WholeSetup in OnView opens the
                    ' page setup instead.
                    Call .DefaultSetup(NOTELib.KN_SETUP.knSetupUnit)
            End Select
        End With

    End Sub

    ''' <summary>
    ''' Only switches the control's draw mode; the matching toolbar and menu checks are set by
    ''' Note_MultiEvents on ModeChange and by UpdateCmdUI, not here.
    ''' </summary>
    Private Sub OnDraw(ByVal ToolName As String)
        ''功能:处理系统菜单、ABar文件菜单事件
        If ActiveNote Is Nothing Then Exit Sub
        With ActiveNote
            Select Case ToolName
                Case "Select"
                    .DrawMode = NOTELib.KN_DRAWMODE.knDrawSelect
                Case "Line"
                    .DrawMode = NOTELib.KN_DRAWMODE.knDrawLine
                Case "Rect"
                    .DrawMode = NOTELib.KN_DRAWMODE.knDrawRect
                Case "Text"
                    .DrawMode = NOTELib.KN_DRAWMODE.knDrawText
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Layout commands act on the current selection; UpdateCmdUI enables them only when
    ''' Note_SelectChange counted enough selected elements, two for align and same size, three for
    ''' even spacing.
    ''' </summary>
    Private Sub OnOperate(ByVal ToolName As String)
        ''功能:处理系统菜单、ABar文件菜单事件
        ''功能:操作过程事件处理
        If ActiveNote Is Nothing Then Exit Sub
        With ActiveNote
            Select Case ToolName
                Case "AlignLeft"
                    Call .Align(NOTELib.KN_ALIGN.knAlignLeft)
                Case "AlignRight"
                    Call .Align(NOTELib.KN_ALIGN.knAlignRight)
                Case "AlignTop"
                    Call .Align(NOTELib.KN_ALIGN.knAlignTop)
                Case "AlignBottom"
                    Call .Align(NOTELib.KN_ALIGN.knAlignBottom)
                Case "SameHeight"
                    Call .SameSize(NOTELib.KN_SAME.knSameHeight)
                Case "SameWidth"
                    Call .SameSize(NOTELib.KN_SAME.knSameWidth)
                Case "SameBoth"
                    Call .SameSize(NOTELib.KN_SAME.knSameBoth)
                Case "EvenlyHorz"
                    Call .EvenlySpace(-1)
                Case "EvenlyVert"
                    Call .EvenlySpace(0)
                Case "FullHeight"
                    Call .FullHeight()
            End Select
        End With
    End Sub

    ''' <summary>
    ''' For the view toggles the menu check is flipped first and its new value then copied to the
    ''' Note property, so the menu and the template agree after each click.
    ''' </summary>
    Private Sub OnView(ByVal ToolName As String)
        ''菜单事件处理
        If ActiveNote Is Nothing Then Exit Sub

        Dim bToolBar As Boolean
        Dim dlg As dlgZoom
        With gMainform.MenuItems
            Select Case ToolName
                Case "ToolBar"
                    ' Toggling the toolbar band also sets Panel1 to 26 pixels when shown and 0
                    ' when hidden.
                    bToolBar = Not ABar.Bands.Item("ToolBar").Visible
                    ABar.Bands.Item("ToolBar").Visible = bToolBar
                    .Item("ToolBar").Checked = bToolBar
                    ABar.RecalcLayout()
                    ABar.Refresh()
                    If bToolBar = True Then
                        Panel1.Height = 26
                    Else
                        Panel1.Height = 0
                    End If
                Case "ZoomScale"
                    dlg = New dlgZoom(ActiveNote) '缩放
                    Call dlg.ShowDialog(Me.MdiParent)
                    dlg = Nothing
                Case "WholeSetup"
                    '整体设置
                    Call ActiveNote.DefaultSetup(NOTELib.KN_SETUP.knSetupPage)
                Case "SquareMode"
                    '画方模式
                    .Item("SquareMode").Checked = Not .Item("SquareMode").Checked
                    ActiveNote.SquareMode = .Item("SquareMode").Checked
                Case "DashTextBorder"
                    '虚点框
                    .Item("DashTextBorder").Checked = Not .Item("DashTextBorder").Checked
                    ActiveNote.DashTextBorder = .Item("DashTextBorder").Checked
                Case "TransSelect"
                    '设置透明选择
                    .Item("TransSelect").Checked = Not .Item("TransSelect").Checked
                    ActiveNote.TransparentSelect = .Item("TransSelect").Checked
            End Select

        End With
    End Sub

    ''' <summary>
    ''' Opens a template or switches to it if already open. The path is normalised first so it
    ''' matches the htNDFs key; a key that is not present reads as Nothing, which becomes an empty
    ''' NoteInfo whose Note is Nothing, meaning the file is not open yet.
    ''' </summary>
    Friend Sub DesignFile(ByVal filename As String, ByVal fileID As Integer)
        '功能:透过文件名称  设计窗口        
        Try
            Dim NoteInfo As New NoteInfo, Note As AxNOTELib.AxNote
            Dim Result As System.Windows.Forms.DialogResult '返回值
            Dim msg As String
            filename = mdlDesign.CheckNoteFilePath(filename) '获取文件的物理路径名
            NoteInfo = htNDFs(filename)
            If NoteInfo.Note Is Nothing Then
                Call Activate() '激活
                ' A template registered in the library but missing on disk is reported and not
                ' opened.
                If Not System.IO.File.Exists(filename) Then '文件是否存在
                    msg = "模板文件""" + filename + """丢失，请恢复此文件。"
                    MessageBox.Show(msg, "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                Call OpenNDFFile(filename, fileID, False) '打开模板文件
            Else
                ' Two levels up from the Note is the TabPage that OpenNDFFile created for it.
                Tab.SelectedTab = CType(NoteInfo.Note.Parent.Parent, TabPage) '定位到选项卡
                Note = NoteInfo.Note
                ' An unmodified template is simply brought forward; a modified one is reloaded
                ' from disk, discarding its edits, only if the user answers Yes.
                If Not Note.Dirty Then
                    Call Activate() '激活
                    Return
                End If
                msg = "模板""" + NoteInfo.Note.NoteName + """已经打开，是否要重载模板？" + vbCrLf + "重载当前修改将丢失。"
                Result = MessageBox.Show(msg, "信息提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If Result = DialogResult.Yes Then
                    Call Note.LoadFile(filename)
                    Note.Dirty = False
                End If
                Call Activate()
            End If

        Catch err As Exception
            WriteErrorLogs(err.ToString)
            MsgShow(err, "22002", "定位模板失败。", "")
        End Try

    End Sub

    ''' <summary>
    ''' Builds a tab for one template: a UNote filling a new TabPage whose Tag is the physical path.
    ''' With blnNullFile True, as from NewNote, nothing is loaded from disk; otherwise a load result
    ''' of 0 or less returns before the page or any hashtable entry is added.
    ''' </summary>
    Private Sub OpenNDFFile(ByVal filename As String, ByVal fileID As Integer, ByVal blnNullFile As Boolean)
        ''打开列表中的Note文件
        filename = CheckNoteFilePath(filename) '获取文件的物理路径名

        If filename = String.Empty Then Return

        Dim NoteTabPage As TabPage
        Dim Note As AxNOTELib.AxNote
        Try

            NoteTabPage = New TabPage
            Dim UNote As New UNote '窗口对象
            Dim NoteInfo As NoteInfo
            NoteTabPage.Controls.Add(UNote) '加入窗口
            NoteTabPage.Tag = filename
            UNote.Dock = DockStyle.Fill
            Note = UNote.Note

            If blnNullFile = False Then
                If Note.LoadFile(filename) <= 0 Then
                    MessageBox.Show("载入模板失败。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
                NoteTabPage.Text = Note.NoteName
            End If
            ' Keywords and data formats come from the design database and are added to each
            ' template, new or loaded.
            Call AddKeys(Note) '添加关键字
            Call AddDataFormat(Note) '添加数据格式

            ''加入窗口的哈希表
            With NoteInfo
                .Note = Note
                ' The count before the page is added equals the index the page receives. Example:
                ' with two tabs open, TabIndex is 2 and the page becomes TabPages(2).
                .TabIndex = Tab.TabCount
                .FileID = fileID '文件编号
                .bNewFile = blnNullFile
            End With
            ' Hashtable.Add throws for a path already present; DesignFile switches to the open tab
            ' instead of calling here, and an exception lands in the Catch below before the page
            ' is added to the tab control.
            htNDFs.Add(filename, NoteInfo)


            Dim newState As NoteState
            With newState
                .bCutCopy = False
                .bClear = False
                .bAlignSameSize = False
                .bEvenlySpace = False
                .bProperty = False
                .bFullHeight = False
                .bCanRedo = False
                .bCanUndo = False
                .bNew = True '新建立的文件
            End With
            ' A new template starts with every selection and undo command off until the control
            ' reports a selection or undo change.
            htNoteStates.Add(filename, newState)

            '添加窗口到设计窗口
            Tab.TabPages.Add(NoteTabPage) '加入窗体
            Tab.SelectedTab = NoteTabPage '选择窗口
            ActiveNote = Note '加入单据窗口

            ''加入事件
            AddHandler Note.ClickEvent, AddressOf Note_Click
            AddHandler Note.FormatValue, AddressOf Note_FormatValue
            AddHandler Note.MultiEvents, AddressOf Note_MultiEvents
            AddHandler Note.QueryData, AddressOf Note_QueryData
            AddHandler Note.QueryDisplayText, AddressOf Note_QueryDisplayText
            AddHandler Note.SelectChange, AddressOf Note_SelectChange
            UpdateCmdUI()


        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            NoteTabPage = Nothing
            Note = Nothing
            MsgShow(ex, "22001", "创建模板设计界面失败。", "")
        End Try

    End Sub

    ''' <summary>
    ''' Loads the keywords for this template: rows with FNoteTypeID 0 are included for every type,
    ''' others only for the Note's own type. The old list is cleared first, so a second call after
    ''' Save As replaces it. Rows with an empty name are skipped.
    ''' </summary>
    Private Sub AddKeys(ByVal aNote As AxNOTELib.AxNote)
        ''功能:增加关键字 
        ''注意:它是在线打印行为设置的另一体现
        If aNote Is Nothing Then Exit Sub

        Try
            Dim Sql As String
            Dim dtTmp As DataTable, dr As DataRow
            Dim i As Integer

            Sql = "Select * From t_NoteCitation Where FNoteTypeID=0 or FNoteTypeID=" + CStr(aNote.NoteType)
            dtTmp = getNDFInfo(Sql)
            ' A missing or empty result jumps to TheError, which shows a database-damage message
            ' rather than an error code.
            If dtTmp Is Nothing Then GoTo TheError
            If dtTmp.Rows.Count = 0 Then GoTo TheError

            aNote.KeyWord = Nothing '清除
            For i = 0 To dtTmp.Rows.Count - 1
                dr = dtTmp.Rows(i)
                If Not (dr("FCitationName") = String.Empty) Then
                    aNote.AddKeyWord(CStr(dr("FCitationCode")), CShort(dr("FInEntry")), CInt(dr("FIsNumeric")), dr("FCitationName"))
                End If
            Next
            dtTmp = Nothing
            GC.Collect()

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "22003", "添加关键字信息失败。", "")
        End Try
        ' Leaves before the label so a successful load, or one already reported by the Catch, does
        ' not also show the TheError message.
        Exit Sub

TheError:
        MessageBox.Show("获取套打关键字信息失败。文件UNDesign.mdb可能已经损坏，请恢复此文件。", "信息提示")
    End Sub

    ''' <summary>
    ''' Adds every row of t_DataFormat as a selectable format; as in AddKeys, a missing or empty
    ''' table goes to TheError.
    ''' </summary>
    Private Sub AddDataFormat(ByVal aNote As AxNOTELib.AxNote)
        ''添加数据格式 
        ''注意:它是在线打印行为设置的另一体现
        If aNote Is Nothing Then Exit Sub

        Try
            Dim Sql As String
            Dim dtTmp As DataTable
            Dim i As Integer

            ''添加数据格式

            Sql = "Select * From t_DataFormat"
            dtTmp = getNDFInfo(Sql)
            If dtTmp Is Nothing Then GoTo TheError
            If dtTmp.Rows.Count = 0 Then GoTo TheError

            For i = 0 To dtTmp.Rows.Count - 1
                aNote.AddDataFormat(CStr(dtTmp.Rows(i)("FFormat")))
            Next

            dtTmp = Nothing
            GC.Collect()

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "22005", "获取套打格式信息失败。", "")
        End Try
        Exit Sub

TheError:
        MessageBox.Show("获取套打格式信息失败。文件UNDesign.mdb可能已经损坏，请恢复此文件。", "信息提示")

    End Sub

#End Region

#Region "Note 事件"


    ''' <summary>
    ''' Clicking inside the Note moves focus to this form.
    ''' </summary>
    Private Sub Note_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ''单击
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Formatting is applied only when the control supplied non-empty text; NPFormat then replaces
    ''' that text using the numeric value and the format string.
    ''' </summary>
    Private Sub Note_FormatValue(ByVal sender As Object, ByVal e As AxNOTELib._DNoteEvents_FormatValueEvent)
        With e
            If Not (.szText = "") Then
                .szText = NPFormat(.dfValue, .szFormat)
            End If
        End With
    End Sub

    ''' <summary>
    ''' var1 and var2 carry event-specific numbers: the draw mode for ModeChange, undo and redo
    ''' counts for UndoRedoChange, a nonzero modified flag for NoteChange and paste availability for
    ''' ClipboardChange.
    ''' </summary>
    Private Sub Note_MultiEvents(ByVal sender As Object, ByVal e As AxNOTELib._DNoteEvents_MultiEventsEvent)
        ''多样式事件

        Dim nVar1 As Integer = CInt(e.var1), nVar2 As Integer = CInt(e.var2)
        ''根据事件类型变更相应的控件状态
        Select Case e.szEventName
            Case "ModeChange"
                ''绘图工具状态变更事件
                With ABar.Tools
                    .Item("Select").Checked = (nVar1 = NOTELib.KN_DRAWMODE.knDrawSelect)
                    .Item("Line").Checked = (nVar1 = NOTELib.KN_DRAWMODE.knDrawLine)
                    .Item("Rect").Checked = (nVar1 = NOTELib.KN_DRAWMODE.knDrawRect)
                    .Item("Text").Checked = (nVar1 = NOTELib.KN_DRAWMODE.knDrawText)
                End With
                With gMainform.MenuItems
                    .Item("Rect").Checked = (nVar1 = NOTELib.KN_DRAWMODE.knDrawRect)
                    .Item("Line").Checked = (nVar1 = NOTELib.KN_DRAWMODE.knDrawLine)
                    .Item("Select").Checked = (nVar1 = NOTELib.KN_DRAWMODE.knDrawSelect)
                    .Item("Text").Checked = (nVar1 = NOTELib.KN_DRAWMODE.knDrawText)
                End With
            Case "UndoRedoChange"
                ''undo/redo状态变更事件
                With Me.ActNoteState
                    ' Counts above zero enable the command. NoteState is a structure, so the
                    ' updated copy is stored back under the selected tab's path.
                    .bCanUndo = IIf(nVar1 > 0, True, False)
                    .bCanRedo = IIf(nVar2 > 0, True, False)
                End With
                htNoteStates(CStr(Tab.SelectedTab.Tag)) = ActNoteState
                With ABar.Tools
                    .Item("Undo").Enabled = ActNoteState.bCanUndo
                    .Item("Redo").Enabled = ActNoteState.bCanRedo
                End With
                With gMainform.MenuItems
                    .Item("Undo").Enabled = ActNoteState.bCanUndo
                    .Item("Redo").Enabled = ActNoteState.bCanRedo
                End With
            Case "NoteChange"
                ''单据状态变更事件
                Tab.SelectedTab.Text = IIf(Not (nVar1 = 0), ActiveNote.NoteName & " *", ActiveNote.NoteName)
            Case "ClipboardChange"
                ''剪贴板状态变更事件
                With ABar.Tools
                    .Item("Paste").Enabled = Not (nVar1 = 0)
                End With
                With gMainform.MenuItems
                    .Item("Paste").Enabled = Not (nVar1 = 0)
                End With
            Case "NewNote"
                ''创建新单据事件
        End Select
        ' Whatever the event, the tab caption is refreshed from Dirty, appending " *" to the
        ' template name while it is modified.
        Tab.SelectedTab.Text = IIf(ActiveNote.Dirty = True, ActiveNote.NoteName & " *", ActiveNote.NoteName)
    End Sub

    '查询数据
    Private Sub Note_QueryData(ByVal sender As Object, ByVal e As AxNOTELib._DNoteEvents_QueryDataEvent)
        ' Supplies sample text for a field while printing or previewing. szText is cleared first,
        ' so every early exit yields blank text: while bNoDataPrint is set, or when the entry
        ' number exceeds the entries of that record.
        With e
            Try
                Dim dtTmp As DataTable, drTmp() As DataRow, sql As String
                .szText = String.Empty
                If bNoDataPrint = True Then Exit Sub

                If Not (.nEntryNo <= ActiveNote.EntrysInRecord(.nRecordNo)) Then Exit Sub
                ' Test values exist for entries 1 to 3, so larger numbers are folded back: 4 gives
                ' 4 - 3 + 1 = 2, 5 gives 3, and 6 gives 6 - 6 + 1 = 1.
                If .nEntryNo > 3 Then
                    .nEntryNo = .nEntryNo - (.nEntryNo \ 3) * 3 + 1
                End If
                If .nEntryNo < 1 Then .nEntryNo = 1

                '获取公用数据信息
                If QueryCommonData(ActiveNote, .szKey, .nRecordNo, .nEntryNo, .szText) = True Then Exit Sub

                ' Keys not answered by QueryCommonData are looked up in the citation table,
                ' limited to shared rows and the template's type as in AddKeys; the text comes
                ' from column FTestVal plus the entry number, and a null gives blank text.
                dtTmp = mdlDesign.getNoteCitation()

                If dtTmp Is Nothing Then Exit Sub '订阅失败
                sql = "(FNoteTypeID=0 Or FNoteTypeID=" & CStr(ActiveNote.NoteType) & ") And FCitationCode='" & .szKey & "'"
                drTmp = dtTmp.Select(sql) '查找

                If drTmp.Length Then '找到相应的数据记录
                    .szText = IIf(IsDBNull(drTmp(0)("FTestVal" & CStr(.nEntryNo))), "", drTmp(0)("FTestVal" & CStr(.nEntryNo)))
                Else
                    ' An unknown key leaves the text blank and only writes a console line.
                    Console.WriteLine(.szKey & vbTab & ":Not found test data.")
                End If

            Catch ex As Exception
                WriteErrorLogs(ex.ToString)
                MsgShow(ex, "22019", "套打请求数据出错。", "")
                Console.WriteLine("The error key:" & .szKey)
            End Try

        End With
    End Sub

    ''' <summary>
    ''' Answers built-in keys through the ByRef szText and returns True; any other key returns
    ''' False, so the caller falls back to the citation table. After an exception the error is shown
    ''' and the Boolean default, False, is returned.
    ''' </summary>
    Private Function QueryCommonData(ByVal Note As AxNOTELib.AxNote, ByVal szKey As String, ByVal nRecordNo As Long, ByVal nEntryNo As Long, ByRef szText As String) As Boolean
        ''查询公共数据
        Try
            Select Case szKey
                Case "CurDate"
                    ' The two date keys differ only in format: CurDate separates year, month and
                    ' day with hyphens, CurDate1 follows each part with its unit character.
                    szText = (Format(Now, "yyyy-MM-dd"))
                Case "CurDate1"
                    szText = (Format(Now, "yyyy年MM月dd日"))
                Case "NoteName"
                    szText = (Note.NoteName)
                Case "NoteMaker"
                    szText = ("示例厂商") '厂商的名称
                Case "NoteNo"
                    szText = (CStr(Note.PrintInfo("PageNo").ToString))
                Case "TotalNote"
                    szText = (CStr(Note.PrintInfo("PageCount").ToString))
                Case "Entries"
                    szText = (CStr(Note.EntrysInRecord(CInt(nRecordNo))))
                Case "EntryID"
                    szText = (CStr(nEntryNo))
                Case "CompanyName" '公司名称
                    szText = ("示例厂商总公司")
                Case "CurYear"
                    szText = (CStr(Year(Now)))
                Case "CurMonth"
                    szText = (CStr(Month(Now)))
                Case "CurDay"
                    szText = (CStr(DateAndTime.Day(Now)))
                ' Combines the note number within the record and the number of notes in the
                ' record; for example 2 and 3 give "2/3".
                Case "PageNo"
                    ''当前页/总页数
                    szText = CStr(Note.PrintInfo("NoteNoInRcd", VariantType.Null).ToString) & "/" & CStr(Note.PrintInfo("NotesInRcd", VariantType.Null))
                Case Else
                    Return False
            End Select
            Return True

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Console.WriteLine(szKey)
            MsgShow(ex, "22018", "套打时取公用数据出错。", "")
        End Try
    End Function

    Private Sub Note_QueryDisplayText(ByVal sender As Object, ByVal e As AxNOTELib._DNoteEvents_QueryDisplayTextEvent)
        ''显示文本
        With e
        End With

    End Sub

    ''' <summary>
    ''' Derives command availability from selection counts: one text, rect or line enables cut, copy
    ''' and full height; two enable align and same size; three enable even spacing. Units count only
    ''' toward Clear, and Property needs any selected item. Example: two rectangles enable align but
    ''' not even spacing.
    ''' </summary>
    Private Sub Note_SelectChange(ByVal sender As Object, ByVal e As AxNOTELib._DNoteEvents_SelectChangeEvent)
        ''选择单元
        With e
            Me.ActNoteState.bCutCopy = (.nRect + .nText + .nLine >= 1)
            Me.ActNoteState.bClear = (.nUnit + .nText + .nRect + .nLine >= 1)
            Me.ActNoteState.bAlignSameSize = (.nText + .nRect + .nLine >= 2)
            Me.ActNoteState.bEvenlySpace = (.nText + .nRect + .nLine >= 3)
            Me.ActNoteState.bProperty = (.nTotal >= 1)
            Me.ActNoteState.bFullHeight = (.nText + .nRect + .nLine >= 1)
        End With
        ' Stored back under the tab's path so the state survives tab switches, then applied to
        ' toolbar and menu.
        htNoteStates(CStr(Tab.SelectedTab.Tag)) = ActNoteState
        UpdateCmdUI()
    End Sub

#End Region

#Region "其它事件"

    ''' <summary>
    ''' Each activation switches the shared main menu to the design layout and reapplies this form's
    ''' state, since other child forms change the same items.
    ''' </summary>
    Private Sub DesignForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ''功能:更改 菜单 和状态
        gMainform.ChangeMenuState(MenuState.DesignNDF)
        UpdateCmdUI()
    End Sub

#End Region

#Region "Tab关闭相关"


    ''' <summary>
    ''' Closes the selected tab, offering to save if it is modified. A Yes whose save fails leaves
    ''' through Exit Try and the tab stays open, which DesignForm_Closing relies on to end its loop.
    ''' Otherwise both hashtable entries keyed by the tab's Tag are removed before the page itself.
    ''' </summary>
    Private Sub pcbClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pcbClose.Click
        ''关闭单据窗口
        Dim msg As String, NoteInfo As NoteInfo
        Try
            If ActiveNote Is Nothing Then Exit Try

            If ActiveNote.Dirty = True Then '当前已经改动
                msg = "是否保存对模板""" & ActiveNote.NoteName & """的修改？"
                If MessageBox.Show(msg, "信息提示", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    If SaveNote(ActiveNote, Tab.SelectedTab.Tag) = False Then Exit Try
                Else
                    NoteInfo = htNDFs(Tab.SelectedTab.Tag)
                    ' A template created in this session was registered in the database on
                    ' creation, so declining to save before its first save removes that
                    ' registration.
                    If NoteInfo.bNewFile Then DeleteNoteInfo(NoteInfo.FileID) '删除信息
                End If
                ActiveNote.NoteName = "" '释放
            End If

            htNDFs.Remove(Tab.SelectedTab.Tag)
            htNoteStates.Remove(Tab.SelectedTab.Tag)
            Tab.TabPages.Remove(Tab.SelectedTab) '删除当前窗体


        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "220008", "关闭模板文件失败。", "")
        End Try

    End Sub

#End Region

#Region "保存 或 另存为"

    ''' <summary>
    ''' Writes to the existing file when the template's FileID still has a database row; if the row
    ''' is gone, the user may register it again through NoteSaveAs. The result mirrors Dirty after
    ''' the attempt, so True means saved; an exception returns the Boolean default, False.
    ''' </summary>
    Private Function SaveNote(ByRef aNote As AxNOTELib.AxNote, ByVal filename As String) As Boolean
        ''功能:保存单据
        If aNote Is Nothing Or filename = String.Empty Then
            MessageBox.Show("没有足够的信息以对模板进行保存。", "信息提示")
            Return False
        End If

        Dim dtTmp As DataTable
        dtTmp = getNDFFiles()
        If dtTmp Is Nothing Then
            MessageBox.Show("保存失败。")
            Return False
        End If

        Try
            Dim dv As DataView, fileID As Integer, msg As String
            dv = dtTmp.DefaultView
            ' filename is the tab's Tag and so the htNDFs key, which gives the id registered when
            ' the template was opened or created.
            fileID = CType(htNDFs(filename), NoteInfo).FileID
            dv.RowFilter = "FFileID=" & fileID.ToString

            If dv.Count = 0 Then
                ''文件已经被移动
                msg = "模板""" & aNote.NoteName & """已被删除，是否重新保存？"
                If MessageBox.Show(msg, "信息提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Return False
                End If
                ' Dirty is set from the Save As result, so the return below and any later close
                ' prompt agree with it.
                aNote.Dirty = Not NoteSaveAs(aNote, filename) '保存 '另存为
                Return Not aNote.Dirty '保存成功
            Else
                ' The inverted SaveBinary result becomes Dirty, so a failed write keeps the
                ' template marked as modified.
                aNote.Dirty = Not aNote.SaveBinary(filename) '保存
                If aNote.Dirty Then '出错
                    MessageBox.Show("保存模板文件失败。", "信息提示")
                Else
                    ' Once saved, the template's record is no longer removed when a later close
                    ' declines to save.
                    Dim savedInfo As NoteInfo = htNDFs(filename)
                    savedInfo.bNewFile = False
                    htNDFs(filename) = savedInfo
                End If
            End If
            RaiseEvent SaveNDF(fileID) '通知
            Return Not aNote.Dirty '保存成功

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Function

    '另存为
    Private Function NoteSaveAs(ByVal note As AxNOTELib.AxNote, ByVal OldFileName As String) As Boolean
        ''功能:另存为
        Try
            ' The dialog starts from the current type and name; the chosen name becomes a free
            ' file name in the template folder, and a new database row is added before writing,
            ' with a returned id of 0 treated as failure.
            Dim dlg As New dlgNewNDF(dlgNewNDF.dlgType.SaveAs, note.NoteType, note.NoteName), NoteInfo As NoteInfo

            If dlg.ShowDialog(Me.MdiParent) = DialogResult.Cancel Then
                Return False
            End If

            Dim filename As String = CheckNDFFile(dlg.NoteName + ".ndf")
            If filename = "" Then
                MessageBox.Show("保存文件失败！", "信息提示")
                Return False
            End If

            Dim NDFFile As NoteFileNew, fileid As Integer
            With NDFFile
                .NoteType = dlg.NoteTypeID
                .NoteName = dlg.NoteName
                .FileName = filename
            End With
            fileid = addNoteFile(NDFFile) '添加NDF信息

            If fileid = 0 Then
                Return False
            End If

            ' Type and name are set on the Note before writing so they are stored in the file, and
            ' the old values are restored if the write fails.
            Dim notetype As Integer, notename As String
            notetype = note.NoteType
            notename = note.NoteName
            note.NoteType = NDFFile.NoteType
            note.NoteName = NDFFile.NoteName

            If note.SaveBinary(filename) Then
                ' On success the template is re-keyed: its NoteInfo gets the new id and, like
                ' ActNoteState, moves from the old path to the new one in both hashtables, and the
                ' tab's Tag follows so later lookups by Tag find it.
                NoteInfo = htNDFs(OldFileName)
                NoteInfo.FileID = fileid
                NoteInfo.bNewFile = False
                Tab.SelectedTab.Text = note.NoteName
                Tab.SelectedTab.Tag = filename
                htNDFs.Add(filename, NoteInfo)
                htNDFs.Remove(OldFileName)
                htNoteStates(filename) = ActNoteState
                htNoteStates.Remove(OldFileName)
                ' Keywords are reloaded because the chosen type may differ and AddKeys filters by
                ' type.
                Call AddKeys(note) '从库中获取并添加关键字信息

                ''文档保存成功
                note.Dirty = False
                Return True
            Else
                ''保存失败
                note.NoteName = notename
                note.NoteType = notetype
                MessageBox.Show("另存为""" & filename & """失败。", "信息提示")
                Return False
            End If

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "220007", "另存文件失败。", "")
        Finally
            GC.Collect()
        End Try
    End Function
#End Region

#Region "NewNote"

    ''' <summary>
    ''' Creates a template: asks for a name and type, picks a free file name, registers it in the
    ''' database, then opens an empty tab through OpenNDFFile without loading from disk. The Note's
    ''' name and type are then set from the dialog and copied to the tab caption; nothing is written
    ''' to disk until the first save.
    ''' </summary>
    Private Function NewNote() As Boolean
        '创建新文件，返回模板设计窗体
        Try
            Dim dlg As New dlgNewNDF(dlgNewNDF.dlgType.NewNDF, 0, "")
            If dlg.ShowDialog(Me.MdiParent) = DialogResult.Cancel Then
                Return False
            End If

            Dim filename As String = CheckNDFFile(dlg.NoteName + ".ndf")
            If filename = "" Then
                MessageBox.Show("创建文件失败！", "信息提示")
                Return False
            End If

            Dim NDFFile As NoteFileNew, fileid As Integer
            With NDFFile
                .NoteType = dlg.NoteTypeID
                .NoteName = dlg.NoteName
                .FileName = filename
            End With
            fileid = addNoteFile(NDFFile) '添加NDF信息
            If fileid = 0 Then
                Return False
            End If

            '打开文件
            OpenNDFFile(filename, fileid, True) '打开文件
            ' If OpenNDFFile failed, the path is not in htNDFs and the lookup yields a NoteInfo
            ' whose Note is Nothing.
            Dim NoteInfo As NoteInfo = htNDFs(filename)

            If NoteInfo.Note Is Nothing Then Return False

            With NoteInfo
                With .Note
                    .NoteName = NDFFile.NoteName
                    .NoteType = NDFFile.NoteType
                End With
                Tab.TabPages(.TabIndex).Text = (.Note.NoteName)
            End With

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "22007", "创建新模板文件失败。", "")
            Return False
        End Try
    End Function
#End Region

#Region "Tab_SelectedIndexChanged"

    ''' <summary>
    ''' Rebinds ActiveNote and ActNoteState to the selected tab by its Tag and refreshes the
    ''' commands; with no tabs left only ActiveNote is cleared.
    ''' </summary>
    Private Sub Tab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tab.SelectedIndexChanged
        ''切换设计窗口
        If Tab.TabPages.Count = 0 Then
            ActiveNote = Nothing
            Exit Sub
        End If
        Try
            Dim NoteInfo As NoteInfo, filename As String
            filename = CStr(Tab.SelectedTab.Tag)
            NoteInfo = htNDFs(filename)

            ActiveNote = NoteInfo.Note
            ActNoteState = htNoteStates(filename) '获取窗口的状态
            Call UpdateCmdUI()

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "21005", "获取当前模板失败。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Treated the same way as a change of the selected tab.
    ''' </summary>
    Private Sub Tab_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tab.TabIndexChanged
        Call Tab_SelectedIndexChanged(sender, e) '切换
    End Sub

#End Region

#Region "更新控件状态"

    ''' <summary>
    ''' With no active template, every toolbar tool is disabled except Open, New and Exit, and the
    ''' menu's Edit, View, Draw and Operate items are reset. With one, every tool is enabled and
    ''' then narrowed by ActNoteState, the draw mode and the Note's view flags, applied alike to
    ''' toolbar and menu; Paste is asked of the control directly, since NoteState does not hold
    ''' clipboard state.
    ''' </summary>
    Private Sub UpdateCmdUI()
        ''更新菜单及工具条的状态
        Dim mnu As MenuItem
        Dim tool As ActiveBar2Library.Tool
        If ActiveNote Is Nothing Then
            For Each tool In ABar.Tools '将所有工具置为不可用
                tool.Enabled = False
            Next
            With ABar.Tools
                .Item("Open").Enabled = True
                .Item("New").Enabled = True
                .Item("Exit").Enabled = True
            End With


            With gMainform.MenuItems
                .Item("Save").Enabled = False
                .Item("Close").Enabled = False
                .Item("Export").Enabled = False
                For Each mnu In .Item("Edit").MenuItems
                    mnu.Enabled = False
                Next
                .Item("SelectAll").Enabled = True
                .Item("SelectPart").Enabled = True

                Dim bToolBar As Boolean
                ' The View loop clears every check, so the ToolBar check is saved before it and
                ' restored after it.
                bToolBar = .Item("ToolBar").Checked

                For Each mnu In .Item("View").MenuItems
                    mnu.Checked = False
                Next

                .Item("ToolBar").Checked = bToolBar
                .Item("ToolBar").Enabled = True

                For Each mnu In .Item("Draw").MenuItems
                    mnu.Checked = False
                Next

                For Each mnu In .Item("Operate").MenuItems
                    mnu.Enabled = False
                Next

            End With
            UpdatePrintTools()
            Exit Sub
        End If

        For Each tool In ABar.Tools '将所有工具置为可用 
            tool.Enabled = True
        Next
        ' Print tools are recomputed after the blanket enable, so a machine with no printer has
        ' them disabled again.
        UpdatePrintTools() '设置起动工具状态
        ''设置多样式事件
        Dim nDrawMode As Integer

        nDrawMode = ActiveNote.DrawMode
        With ABar.Tools

            .Item("Undo").Enabled = ActNoteState.bCanUndo
            .Item("Redo").Enabled = ActNoteState.bCanRedo

            .Item("Cut").Enabled = ActNoteState.bCutCopy
            .Item("Copy").Enabled = ActNoteState.bCutCopy
            .Item("Paste").Enabled = IIf(ActiveNote.MultiProp("CanPaste", Nothing) = 0, False, True)
            .Item("Clear").Enabled = ActNoteState.bClear
            .Item("Property").Enabled = ActNoteState.bProperty

            '排序
            .Item("AlignLeft").Enabled = ActNoteState.bAlignSameSize
            .Item("AlignRight").Enabled = ActNoteState.bAlignSameSize
            .Item("AlignTop").Enabled = ActNoteState.bAlignSameSize
            .Item("AlignBottom").Enabled = ActNoteState.bAlignSameSize
            .Item("SameHeight").Enabled = ActNoteState.bAlignSameSize
            .Item("SameWidth").Enabled = ActNoteState.bAlignSameSize
            .Item("SameBoth").Enabled = ActNoteState.bAlignSameSize
            .Item("EvenlyHorz").Enabled = ActNoteState.bEvenlySpace
            .Item("EvenlyVert").Enabled = ActNoteState.bEvenlySpace
            .Item("FullHeight").Enabled = ActNoteState.bFullHeight
            .Item("SquareMode").Checked = Me.ActiveNote.SquareMode
            .Item("DashTextBorder").Checked = Me.ActiveNote.DashTextBorder
            .Item("TransSelect").Checked = ActiveNote.TransparentSelect

            .Item("Select").Checked = (nDrawMode = NOTELib.KN_DRAWMODE.knDrawSelect)
            .Item("Line").Checked = (nDrawMode = NOTELib.KN_DRAWMODE.knDrawLine)
            .Item("Rect").Checked = (nDrawMode = NOTELib.KN_DRAWMODE.knDrawRect)
            .Item("Text").Checked = (nDrawMode = NOTELib.KN_DRAWMODE.knDrawText)
        End With

        With gMainform.MenuItems
            .Item("Save").Enabled = True
            .Item("Close").Enabled = True
            .Item("Export").Enabled = True

            .Item("Undo").Enabled = ActNoteState.bCanUndo
            .Item("Redo").Enabled = ActNoteState.bCanRedo
            .Item("Cut").Enabled = ActNoteState.bCutCopy
            .Item("Copy").Enabled = ActNoteState.bCutCopy
            .Item("Paste").Enabled = IIf(ActiveNote.MultiProp("CanPaste", Nothing) = 0, False, True)
            .Item("Clear").Enabled = ActNoteState.bClear
            .Item("Property").Enabled = ActNoteState.bProperty

            .Item("AlignLeft").Enabled = ActNoteState.bAlignSameSize
            .Item("AlignRight").Enabled = ActNoteState.bAlignSameSize
            .Item("AlignTop").Enabled = ActNoteState.bAlignSameSize
            .Item("AlignBottom").Enabled = ActNoteState.bAlignSameSize
            .Item("SameHeight").Enabled = ActNoteState.bAlignSameSize
            .Item("SameWidth").Enabled = ActNoteState.bAlignSameSize
            .Item("SameBoth").Enabled = ActNoteState.bAlignSameSize
            .Item("EvenlyHorz").Enabled = ActNoteState.bEvenlySpace
            .Item("EvenlyVert").Enabled = ActNoteState.bEvenlySpace
            .Item("FullHeight").Enabled = ActNoteState.bFullHeight
            .Item("SquareMode").Checked = Me.ActiveNote.SquareMode
            .Item("DashTextBorder").Checked = Me.ActiveNote.DashTextBorder
            .Item("TransSelect").Checked = ActiveNote.TransparentSelect

            .Item("Select").Checked = (nDrawMode = NOTELib.KN_DRAWMODE.knDrawSelect)
            .Item("Line").Checked = (nDrawMode = NOTELib.KN_DRAWMODE.knDrawLine)
            .Item("Rect").Checked = (nDrawMode = NOTELib.KN_DRAWMODE.knDrawRect)
            .Item("Text").Checked = (nDrawMode = NOTELib.KN_DRAWMODE.knDrawText)
        End With
    End Sub

    ''' <summary>
    ''' Print commands need both an installed printer and an open template; PrintOption is set on
    ''' the menu only.
    ''' </summary>
    Private Sub UpdatePrintTools()
        ''判断打印控件是否可用
        Dim bAvail As Boolean, iNrOfPrinters As Int16
        ''判断是否具有可供操作的打印机
        iNrOfPrinters = System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count
        bAvail = (iNrOfPrinters > 0)
        If (ActiveNote Is Nothing) Then bAvail = False

        With ABar.Tools
            .Item("Print").Enabled = bAvail
            .Item("PrintSetup").Enabled = bAvail
            .Item("PageSetup").Enabled = bAvail
            .Item("PrintView").Enabled = bAvail
        End With

        With gMainform.MenuItems
            .Item("Print").Enabled = bAvail
            .Item("PrintSetup").Enabled = bAvail
            .Item("PageSetup").Enabled = bAvail
            .Item("PrintView").Enabled = bAvail
            .Item("PrintOption").Enabled = bAvail
        End With
    End Sub
#End Region

    ''' <summary>
    ''' Keeps the close button at the tab strip's top-right corner, 4 pixels in. Example: a
    ''' 600-pixel-wide tab control and a 16-pixel button give Left 580.
    ''' </summary>
    Private Sub Tab_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tab.SizeChanged
        pcbClose.Left = Tab.Width - pcbClose.Width - 4
        pcbClose.Top = Tab.Top + 4
    End Sub

    ''' <summary>
    ''' Closes tabs one at a time through pcbClose_Click; if a close leaves the count unchanged, for
    ''' example after a failed save, the loop stops. The close is then cancelled and the form
    ''' hidden, so this instance stays alive.
    ''' </summary>
    Private Sub DesignForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            Dim nCount As Integer
            Do While Tab.TabPages.Count > 0
                nCount = Tab.TabPages.Count
                pcbClose_Click(pcbClose, New System.EventArgs())
                If Tab.TabPages.Count = nCount Then Exit Do
            Loop
            e.Cancel = True
            Me.Hide()
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try

    End Sub


#Region "检查文件是否已存在:1"

    ''' <summary>
    ''' Returns a path in the template folder that does not exist yet. Names shorter than 5
    ''' characters, the length of "x.ndf", give an empty result, and names without the folder get it
    ''' prepended. If taken, digits go before the extension: with A.ndf and A1.ndf present, the
    ''' result is A2.ndf. Errors give an empty string, which callers treat as failure.
    ''' </summary>
    Private Function CheckNDFFile(ByVal filename As String) As String
        ''功能:检查文件是否已存在
        Dim i As Int32
        Dim namePart As String

        If filename = String.Empty Or filename.Length < 5 Then
            Return String.Empty
        End If
        Try
            If filename.IndexOf(mdlDesign.NDFPath) = -1 Then
                filename = mdlDesign.NDFPath + filename '添加路径
            End If

            If Not System.IO.File.Exists(filename) Then '文件是否存在
                Return filename
            Else
                namePart = filename.Replace(".ndf", "")
                For i = 1 To Int32.MaxValue
                    If Not System.IO.File.Exists(namePart + i.ToString + ".ndf") Then Exit For
                Next
                filename = namePart + i.ToString + ".ndf"
                Return filename
            End If

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return ""

        End Try
    End Function

#End Region

End Class
