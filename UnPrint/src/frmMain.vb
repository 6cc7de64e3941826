Option Strict On
Option Explicit On 

Imports System.IO
Imports System.Threading
Imports Microsoft.Win32
Imports UnPrint.Utility

Partial Public Class frmMain

    ''' <summary>
    ''' Keyed collection of every menu item that LoadMenuItem creates. All other code finds items by
    ''' key string (for example "BackUp" or "Jan"), so renaming a key in LoadMenuItem means renaming
    ''' every lookup too. It is declared WithEvents so that its Click event reaches MenuItems_Click,
    ''' which reads the clicked item from sender.
    ''' </summary>
    Public WithEvents MenuItems As UnPrint.MenuItemArray	'菜单数组

    ''' <summary>
    ''' Runs the designer setup, fills the title, status panels and icon, resets the SQL connection
    ''' settings, builds the menus, and then whitens the MDI area. The status panels shown here keep
    ''' their values until OpenDataSource_SysAcctInfo overwrites them after a backup data source is
    ''' opened.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '该调用是 Windows Form 设计器所必需的。
        InitializeComponent()

        ' Only the captions and the icon are inside this Try. If loading the icon fails, the error
        ' is logged and construction still goes on to the SQL reset and the menu build.
        Try
            '初始化状态栏信息
            Me.Text = ("通用查询平台")
            ' DataSource.Text is reused later as the subject of the confirmation prompts in
            ' CallGetDataBaseFrm and CloseDataSource, so after this point it always holds some
            ' text.
            Me.CopmanyName.Text = ("示例企业")
            Me.DataSource.Text = ("http://www.vendor.example")
            Me.AcctDateTime.Text = ("电话：010-5550 0100")
            Me.Icon = PubModel.GetIcon()
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
        End Try

        '初始化SQL类
        InitializeConnSql()

        '加载菜单
        LoadMenuItem()
        ' The MDI client area is a child control of the form, and setting the form's own BackColor
        ' does not colour it. Matching on the full type name finds that child so it can be painted
        ' white.
        Dim ctl As Control
        For Each ctl In Me.Controls
            If ctl.GetType.FullName = "System.Windows.Forms.MdiClient" Then
                ctl.BackColor = Color.White
            End If
        Next ctl
    End Sub

    '载入菜单
    Private Sub LoadMenuItem()
        ' Builds the menu tree in two guarded phases. The first phase creates the System menu and
        ' its data-source tree from dtSoftInfo and dtSoftVer. The second phase creates the fixed
        ' menus and attaches the top-level items to MainMenu. Each item is first registered in
        ' MenuItems under a key and only later attached to its parent by lookup, so every key must
        ' be added before any line attaches it.
        Dim iDRV() As DataRow, iCid, i, j As Integer
        Dim iDR() As DataRow, v As Integer, sOldName, sName, sVName, sNewName, icName As String
        Dim iSid, m As Integer
        Dim iSid2, nn As Integer, N2 As String, Na2 As String
        Try
            MenuItems = New MenuItemArray
            icName = String.Empty
            ' iDRV holds the stored "gSoftMI" entries whose FKeyValue names versions that should
            ' also appear directly in the System menu. It stays Nothing when dtSoftVer is missing
            ' or empty, so both loops that read it are skipped.
            If dtSoftVer Is Nothing OrElse dtSoftVer.Rows.Count = 0 Then
                iDRV = Nothing
            Else
                iDRV = GetdrIni("gSoftMI")
            End If
            sOldName = ""
            sName = ""
            With MenuItems
                .Add("System", "系统(&S)")
                .Add("DataSource", "连接数据源(&D)")
                If Not iDRV Is Nothing Then
                    ' For each stored entry, the loop scans dtSoftVer for the row whose VerNameID
                    ' joined with gSoftMI equals that entry's FKeyValue. Only the first matching
                    ' row adds an item; Exit For stops the inner scan there, so later rows with
                    ' the same name are ignored.
                    For i = 0 To iDRV.Length - 1
                        sOldName = CStr(iDRV(i)("FKeyValue"))
                        For j = 0 To dtSoftVer.Rows.Count - 1
                            icName = CStr(dtSoftVer.Rows(j)("VerNameID"))
                            iCid = CInt(dtSoftVer.Rows(j)("SoftID"))
                            sName = CStr(dtSoftVer.Rows(j)("SoftVerName"))
                            If icName & gSoftMI = sOldName Then
                                .Add(icName & gSoftMI, sName)
                                ' The Tag holds SoftID as text. MenuItems_Click turns it back into
                                ' g_SoftTag with CInt, so the Tag must stay numeric for any item
                                ' whose key contains an underscore.
                                .Item(icName & gSoftMI).Tag = CStr(iCid)     '加载选择的数据源类型SoftID
                                Exit For
                            End If
                        Next j
                    Next i
                End If
                ' These fixed System entries are only registered here. They are attached to the
                ' System menu in the second With block, which runs only if the data-source tree is
                ' built without jumping away.
                .Add("OpenBackUp", "打开备份数据源(&O)...")
                .Add("BackUp", "备份当前数据源(&B)...")
                .Add("CloseDS", "关闭当前数据源(&C)")
                .Add("ChangeUser", "重新登录(&R)")
                .Add("GroupUser", "用户管理(&U)")
                .Add("ClearConnInfo", "清除数据库连接信息(&D)")
                .Add("ExitSystem", "退出系统(&E)")
            End With
            ' If either product table is missing or empty, control jumps past both the data-source
            ' tree and the System menu assembly. In that case System reaches the menu bar with no
            ' children, and DataSource is never attached anywhere.
            If dtSoftInfo Is Nothing OrElse dtSoftInfo.Rows.Count = 0 OrElse dtSoftVer Is Nothing Then GoTo hasNoMenu

            sNewName = ""
            sVName = ""
            ' Each dtSoftInfo row is one product group. A row with a nonzero ClassID gets a
            ' submenu under DataSource, keyed by NameID, with ClassID in its Tag. Every dtSoftVer
            ' row with the same ClassID then becomes a child of that submenu.
            For m = 0 To dtSoftInfo.Rows.Count - 1
                sNewName = CStr(dtSoftInfo.Rows(m)("NameID"))
                sVName = CStr(dtSoftInfo.Rows(m)("SoftName"))
                iSid = CInt(dtSoftInfo.Rows(m)("ClassID"))
                If iSid <> 0 Then
                    MenuItems.Add(sNewName, sVName)
                    MenuItems.Item(sNewName).Tag = CStr(iSid)
                    MenuItems.Item("DataSource").MenuItems.Add(MenuItems.Item(sNewName))
                End If
                ' The filter uses DataTable expression syntax, and the quoted value is converted
                ' to the column's type when compared. For example, iSid 3 gives "ClassID='3'".
                ' When no row matches, Select returns an empty array, so the inner loop simply
                ' runs zero times.
                iDR = dtSoftVer.Select("ClassID='" & iSid & "'")
                If iDR Is Nothing Then GoTo hasNoMenu
                N2 = "" : Na2 = ""
                For nn = 0 To iDR.Length - 1
                    iSid2 = CInt(iDR(nn)("SoftID"))
                    N2 = CStr(iDR(nn)("VerNameID"))
                    Na2 = CStr(iDR(nn)("SoftVerName"))
                    ' Version items are keyed by VerNameID alone, so these values must be unique
                    ' across all groups. MenuItems_Click treats any key containing "_" as a
                    ' data-source choice, and CallGetDataBaseFrm switches on the part after the
                    ' first underscore. For example, a VerNameID of "K_4" leads to the Access
                    ' branch.
                    MenuItems.Add(N2, Na2)
                    MenuItems.Item(N2).Tag = CStr(iSid2)     '加载选择的数据源类型SoftID
                    MenuItems.Item(sNewName).MenuItems.Add(MenuItems.Item(N2))
                    MenuItems.Item(N2).Checked = False
                Next nn
            Next m

            ' Attaches the System menu's children in display order: first the DataSource tree,
            ' then the same stored shortcuts found in the first pass, then backup and close, then
            ' the user items, and finally exit. The search is repeated here so that the shortcuts
            ' appear in iDRV order.
            With MenuItems.Item("System").MenuItems
                .Add(MenuItems.Item("DataSource"))
                If Not iDRV Is Nothing Then
                    For iy As Integer = 0 To iDRV.Length - 1
                        sOldName = CStr(iDRV(iy)("FKeyValue"))
                        For v = 0 To dtSoftVer.Rows.Count - 1
                            icName = CStr(dtSoftVer.Rows(v)("VerNameID"))
                            If icName & gSoftMI = sOldName Then
                                .Add(MenuItems.Item(icName & gSoftMI))
                                Exit For
                            End If
                        Next v
                    Next iy
                End If
                .Add(MenuItems.Item("BackUp"))
                .Add(MenuItems.Item("OpenBackUp"))
                .Add(MenuItems.Item("CloseDS"))
                ' Adding the caption "-" inserts a separator line rather than a clickable item.
                .Add("-")
                .Add(MenuItems.Item("GroupUser"))
                .Add(MenuItems.Item("ChangeUser"))
                .Add(MenuItems.Item("ClearConnInfo"))
                .Add(MenuItems.Item("ExitSystem"))
            End With
        Catch ex As Exception
            ' The error is shown under code 15010. Control then falls through to hasNoMenu, so the
            ' fixed menus are still built even if the product tables are malformed.
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "15010", "读菜单配置文件出错！", "")
        End Try

' Reached either in normal order after the System phase or through the GoTo when the product
' tables are unusable. Everything below runs in both cases.
hasNoMenu:

        Try
            With MenuItems
                .Add("File", "文件(&F)")
                .Add("New", "新建(&N)")
                ' Shortcut values attach keyboard accelerators. These work only while the item is
                ' visible and enabled, and ChangeMenuState hides the whole File menu outside
                ' template design.
                .Item("New").Shortcut = Shortcut.CtrlN
                .Add("Open", "打开模板(&O)...")
                .Item("Open").Shortcut = Shortcut.CtrlO
                .Add("Save", "保存模板(&S)")
                .Item("Save").Shortcut = Shortcut.CtrlS
                .Add("SaveAs", "另存为(&A)")
                .Add("Close", "关闭模板(&C)")
                .Add("Import", "引入模板(&I)...")
                .Add("Export", "引出模板(&E)...")
                .Add("PageSetup", "页面设置(&G)...")
                .Add("PrintSetup", "打印设置(&T)...")
                .Add("PrintView", "打印预览(&V)...")
                .Add("Print", "打印测试(&P)...")
                .Item("Print").Shortcut = Shortcut.CtrlP
                .Add("PrintOption", "打印选项(&R)...")
            End With
            With MenuItems.Item("File").MenuItems
                .Add(MenuItems.Item("New"))
                .Add(MenuItems.Item("Open"))
                .Add(MenuItems.Item("Save"))
                .Add(MenuItems.Item("SaveAs"))
                .Add(MenuItems.Item("Close"))
                .Add("-")
                .Add(MenuItems.Item("Import"))
                .Add(MenuItems.Item("Export"))
                .Add("-")
                .Add(MenuItems.Item("PageSetup"))
                .Add(MenuItems.Item("PrintSetup"))
                .Add("-")
                .Add(MenuItems.Item("PrintView"))
                .Add(MenuItems.Item("Print"))
                .Add(MenuItems.Item("PrintOption"))
            End With
            With MenuItems
                .Add("Look", "查看(&L)")
                .Add("Filter", "过滤(&F)")
                .Add("ShowTree", "树型操作(&S)")
                ' This Add overload takes the shortcut directly. It gives the same result as
                ' setting the Shortcut property afterwards, as the other items do.
                .Add("Refresh", "刷新(&R)", Shortcut.F9)
                .Add("First", "第一科目(&O)")
                .Add("Pre", "前一科目(&P)")
                .Add("Next", "后一科目(&N)")
                .Add("Last", "最末科目(&L)")
                ' The four item-navigation entries are hidden at the start of every
                ' ChangeMenuState call and are shown again only for the ItemSubLdg state.
                .Add("ItemFirst", "第一项目(&O)")
                .Add("ItemPre", "前一项目(&P)")
                .Add("ItemNext", "后一项目(&N)")
                .Add("ItemLast", "最末项目(&L)")
                .Add("VSubLdg", "明细账(&D)")
                .Add("LedgerFont", "表格字体(&F)")
                .Add("ResetColWidth", "恢复预设列宽")
                .Add("ToolBars", "隐藏工具栏(&T)")
            End With
            With MenuItems.Item("Look").MenuItems
                .Add(MenuItems.Item("Filter"))
                .Add(MenuItems.Item("ShowTree"))
                .Add(MenuItems.Item("Refresh"))
                .Add(MenuItems.Item("First"))
                .Add(MenuItems.Item("Pre"))
                .Add(MenuItems.Item("Next"))
                .Add(MenuItems.Item("Last"))
                .Add(MenuItems.Item("ItemFirst"))
                .Add(MenuItems.Item("ItemPre"))
                .Add(MenuItems.Item("ItemNext"))
                .Add(MenuItems.Item("ItemLast"))
                .Add(MenuItems.Item("VSubLdg"))
                .Add(MenuItems.Item("LedgerFont"))
                .Add(MenuItems.Item("ResetColWidth"))
                .Add(MenuItems.Item("ToolBars"))
            End With
            With MenuItems
                .Add("Note", "操作(&O)")
                .Add("NotePrintSet", "套打设置(&P)")
                .Add("Design", "设计模板(&S)")
                .Add("NotePrintSetup", "打印(&T)...")
                .Add("NotePrintView", "打印预览(&V)...")
                .Add("NotePrintViewNext", "连续打印预览(&N)...")
                .Add("ExportExcel", "引出")
            End With
            With MenuItems.Item("Note").MenuItems
                .Add(MenuItems.Item("NotePrintSet"))
                .Add(MenuItems.Item("Design"))
                .Add("-")
                .Add(MenuItems.Item("NotePrintSetup"))
                .Add(MenuItems.Item("NotePrintView"))
                .Add(MenuItems.Item("NotePrintViewNext"))
                .Add(MenuItems.Item("ExportExcel"))
            End With
            With MenuItems
                .Add("Voucher", "凭证查询(&V)")
                .Add("VoucherFilter", "条件查询(&F)")
                ' The month keys Jan to Dec have three other uses. They are the month string
                ' passed to CallFrmVoucher, they form the fixed list in VoucherPeriod_Prop, and
                ' they are the names that FiltrateVouch maps periods 1 to 12 onto. Changing one
                ' key means changing all three places.
                .Add("Jan", "一月")
                .Add("Feb", "二月")
                .Add("Mar", "三月")
                .Add("Apr", "四月")
                .Add("May", "五月")
                .Add("Jun", "六月")
                .Add("Jul", "七月")
                .Add("Aug", "八月")
                .Add("Sep", "九月")
                .Add("Oct", "十月")
                .Add("Nov", "十一月")
                .Add("Dec", "十二月")
            End With
            With MenuItems.Item("Voucher").MenuItems
                .Add(MenuItems.Item("VoucherFilter"))
                .Add("-")
                .Add(MenuItems.Item("Jan"))
                .Add(MenuItems.Item("Feb"))
                .Add(MenuItems.Item("Mar"))
                .Add(MenuItems.Item("Apr"))
                .Add(MenuItems.Item("May"))
                .Add(MenuItems.Item("Jun"))
                .Add(MenuItems.Item("Jul"))
                .Add(MenuItems.Item("Aug"))
                .Add(MenuItems.Item("Sep"))
                .Add(MenuItems.Item("Oct"))
                .Add(MenuItems.Item("Nov"))
                .Add(MenuItems.Item("Dec"))
            End With
            With MenuItems
                .Add("Ledger", "账簿查询(&F)")
                .Add("Genldg", "总分类账(&G)")
                .Add("Subldg", "明细分类账(&S)")
                .Add("AcctBal", "科目余额表(&A)")
                .Add("QtySubBal", "数量金额明细账(&Q)")
                .Add("CashJournal", "现金日记账(&C)")
                .Add("BankJournal", "银行存款日记账(&B)")
                .Add("MCLedger", "多栏明细账(&M)")
                .Add("ItemGenldg", "核算项目分类总账(&L)")
                .Add("ItemSubldg", "核算项目明细账(&I)")
            End With
            With MenuItems.Item("Ledger").MenuItems
                .Add(MenuItems.Item("Genldg"))
                .Add(MenuItems.Item("Subldg"))
                .Add(MenuItems.Item("AcctBal"))
                .Add(MenuItems.Item("QtySubBal"))
                .Add(MenuItems.Item("CashJournal"))
                .Add(MenuItems.Item("BankJournal"))
                .Add(MenuItems.Item("MCLedger"))
                .Add(MenuItems.Item("ItemGenldg"))
                .Add(MenuItems.Item("ItemSubldg"))
            End With
            With MenuItems
                .Add("Cashier", "出纳账查询(&C)")
                .Add("CashJnl", "现金日记账(&C)")
                .Add("BankJnl", "银行存款日记账(&B)")
            End With
            With MenuItems.Item("Cashier").MenuItems
                .Add(MenuItems.Item("CashJnl"))
                .Add(MenuItems.Item("BankJnl"))
            End With
            With MenuItems
                .Add("Windows", "窗口(&W)")
                ' MdiList makes the Windows menu add a list of the open MDI child windows under
                ' its own items, so the user can switch between them.
                .Item("Windows").MdiList = True
                .Add("WindowCascade", "层叠")
                .Add("WindowTileHor", "横向平铺")
                .Add("WindowTileVer", "纵向平铺")
                .Add("WindowArrange", "排列图标")
                .Add("WindowCloseAll", "全部关闭")
            End With
            With MenuItems.Item("Windows").MenuItems
                .Add(MenuItems.Item("WindowCascade"))
                .Add(MenuItems.Item("WindowTileHor"))
                .Add(MenuItems.Item("WindowTileVer"))
                .Add(MenuItems.Item("WindowArrange"))
                .Add(MenuItems.Item("WindowCloseAll"))
            End With
            With MenuItems
                .Add("Help", "帮助(&H)")
                .Add("About", "关于(&A)")
                .Add("HelpDoc", "使用手册")
                .Item("HelpDoc").Shortcut = Shortcut.F1
                .Add("Regist", "注册产品(&R)")
            End With
            With MenuItems.Item("Help").MenuItems
                .Add(MenuItems.Item("About"))
                .Add(MenuItems.Item("HelpDoc"))
                .Add("-")
                .Add(MenuItems.Item("Regist"))
            End With
            With MenuItems
                .Add("Edit", "编辑(&E)")
                .Add("Undo", "撤消(&U)")
                .Item("Undo").Shortcut = Shortcut.CtrlZ
                .Add("Redo", "重做(&R)")
                .Item("Redo").Shortcut = Shortcut.CtrlY
                .Add("Cut", "剪切(&T)")
                .Item("Cut").Shortcut = Shortcut.CtrlX
                .Add("Copy", "复制(&C)")
                .Item("Copy").Shortcut = Shortcut.CtrlC
                .Add("Paste", "粘贴(&P)")
                .Item("Paste").Shortcut = Shortcut.CtrlV
                .Add("Clear", "清除(&L)")
                .Item("Clear").Shortcut = Shortcut.Del
                .Add("SelectAll", "选择全部对象(&A)")
                .Item("SelectAll").Shortcut = Shortcut.CtrlA
                .Add("SelectPart", "选择指定对象(&S)...")
                .Add("Property", "对象属性(&O)")
            End With
            With MenuItems.Item("Edit").MenuItems
                .Add(MenuItems.Item("Undo"))
                .Add(MenuItems.Item("Redo"))
                .Add("-")
                .Add(MenuItems.Item("Cut"))
                .Add(MenuItems.Item("Copy"))
                .Add(MenuItems.Item("Paste"))
                .Add(MenuItems.Item("Clear"))
                .Add("-")
                .Add(MenuItems.Item("SelectAll"))
                .Add(MenuItems.Item("SelectPart"))
                .Add("-")
                .Add(MenuItems.Item("Property"))
            End With
            With MenuItems
                .Add("View", "视图(&V)")
                .Add("ToolBar", "工具栏(&T)")
                .Add("ZoomScale", "显示比例(&Z)...")
                .Add("SquareMode", "直角模式(&Q)")
                .Add("DashTextBorder", "显示文本虚框(&V)")
                .Add("TransSelect", "通过边框选择(&B)")
                .Add("WholeSetup", "套打设置(&N)...")
            End With
            With MenuItems.Item("View").MenuItems
                .Add(MenuItems.Item("ToolBar"))
                .Add(MenuItems.Item("ZoomScale"))
                .Add("-")
                .Add(MenuItems.Item("SquareMode"))
                .Add(MenuItems.Item("DashTextBorder"))
                .Add(MenuItems.Item("TransSelect"))
                .Add("-")
                .Add(MenuItems.Item("WholeSetup"))
            End With
            With MenuItems
                .Add("Draw", "绘制(&D)")
                .Add("Select", "选择(&S)")
                .Add("Line", "直线(&L)")
                .Add("Rect", "矩形(&R)")
                .Add("Text", "文本(&T)")
            End With
            With MenuItems.Item("Draw").MenuItems
                .Add(MenuItems.Item("Select"))
                .Add(MenuItems.Item("Line"))
                .Add(MenuItems.Item("Rect"))
                .Add(MenuItems.Item("Text"))
            End With
            With MenuItems
                .Add("Operate", "操作(&O)")
                .Add("AlignLeft", "左对齐(&L)")
                .Add("AlignRight", "右对齐(&R)")
                .Add("AlignTop", "上对齐(&T)")
                .Add("AlignBottom", "下对齐(&B)")
                .Add("SameHeight", "等高(&H)")
                .Add("SameWidth", "等宽(&W)")
                .Add("SameBoth", "相同大小(&S)")
                .Add("EvenlyHorz", "水平等距分布(&O)")
                .Add("EvenlyVert", "垂直等距分布(&V)")
                .Add("FullHeight", "高度扩充(&D)")
            End With
            With MenuItems.Item("Operate").MenuItems
                .Add(MenuItems.Item("AlignLeft"))
                .Add(MenuItems.Item("AlignRight"))
                .Add(MenuItems.Item("AlignTop"))
                .Add(MenuItems.Item("AlignBottom"))
                .Add("-")
                .Add(MenuItems.Item("SameHeight"))
                .Add(MenuItems.Item("SameWidth"))
                .Add(MenuItems.Item("SameBoth"))
                .Add("-")
                .Add(MenuItems.Item("EvenlyHorz"))
                .Add(MenuItems.Item("EvenlyVert"))
                .Add(MenuItems.Item("FullHeight"))
            End With
            ' Clears any existing top-level items before attaching the new ones. The order of the
            ' Add calls below is the left-to-right order of the menu bar.
            Me.MainMenu.MenuItems.Clear()
            With Me.MainMenu.MenuItems
                .Add(MenuItems.Item("System"))
                .Add(MenuItems.Item("File"))
                .Add(MenuItems.Item("Look"))
                .Add(MenuItems.Item("Note"))
                .Add(MenuItems.Item("Voucher"))
                .Add(MenuItems.Item("Ledger"))
                .Add(MenuItems.Item("Cashier"))
                .Add(MenuItems.Item("Edit"))
                .Add(MenuItems.Item("View"))
                .Add(MenuItems.Item("Draw"))
                .Add(MenuItems.Item("Operate"))
                .Add(MenuItems.Item("Windows"))
                .Add(MenuItems.Item("Help"))
            End With
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "15001", "菜单载入失败。", "")
        End Try
    End Sub

    '更新菜单状态
    Friend Sub ChangeMenuState(ByVal aState As MenuState)
        ' Works in two phases. The first phase resets the top-level menus: the template-design and
        ' report menus (File, Edit, View, Draw, Operate, Look, Note) are hidden, and every other
        ' menu is shown and enabled. The second phase applies the state given by aState. Only
        ' top-level items are reset, so nested items such as ShowTree or First keep whatever the
        ' previous state left them at. That is why each report state sets them all explicitly.
        Dim mi As UMenuItem
        Try
            ' Each top-level item is cast to UMenuItem. A failed cast or lookup is logged under
            ' 15002, and the second Try still applies the requested state.
            For Each mi In MainMenu.MenuItems
                Select Case mi.Name
                    Case "File", "Edit", "View", "Draw", "Operate", "Look", "Note"
                        mi.Visible = False
                    Case Else
                        mi.Visible = True
                        mi.Enabled = True
                End Select
            Next
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "15002", "恢复菜单状态失败。", "")
        End Try

        Try
            MenuItems.Item("ItemFirst").Visible = False
            MenuItems.Item("ItemPre").Visible = False
            MenuItems.Item("ItemNext").Visible = False
            MenuItems.Item("ItemLast").Visible = False
            Select Case aState
                ' Used at startup and whenever the data source is closed. It hides the query
                ' menus, backup, close and the Windows menu, and disables the matching toolbar
                ' buttons. MainUI is tested for Nothing because frmMain_Load makes this call
                ' before it creates MainUI.
                Case MenuState.CloseDataSource
                    MenuItems.Item("Voucher").Visible = False
                    MenuItems.Item("Ledger").Visible = False
                    MenuItems.Item("Cashier").Visible = False
                    MenuItems.Item("BackUp").Visible = False
                    MenuItems.Item("CloseDS").Visible = False
                    MenuItems.Item("Windows").Visible = False
                    If Not PubModel.MainUI Is Nothing Then
                        PubModel.MainUI.ImgBtnEnabled(False)
                        PubModel.MainUI.eFSystem.BackupDS.Enabled = False           '备份当前数据源(&B)...
                        PubModel.MainUI.eFSystem.CloseDS.Enabled = False            '关闭当前数据源(&C)
                        PubModel.MainUI.eFSystem.OpenBakMdb.Enabled = True          '打开备份数据源(&O)...
                    End If
                Case MenuState.OpenDataSource
                    MenuItems.Item("Voucher").Visible = True
                    MenuItems.Item("Ledger").Visible = True
                    MenuItems.Item("Cashier").Visible = True
                    MenuItems.Item("BackUp").Visible = True
                    MenuItems.Item("CloseDS").Visible = True
                    MenuItems.Item("Windows").Visible = True
                    If Not PubModel.MainUI Is Nothing Then
                        PubModel.MainUI.ImgBtnEnabled(True)
                        PubModel.MainUI.eFSystem.BackupDS.Enabled = True            '备份当前数据源(&B)...
                        PubModel.MainUI.eFSystem.CloseDS.Enabled = True             '关闭当前数据源(&C)
                        PubModel.MainUI.eFSystem.OpenBakMdb.Enabled = True          '打开备份数据源(&O)...
                    End If
                ' Used when no report window is in front: from frmMain_Activated when there are no
                ' MDI children, and after "close all windows". Visibility follows
                ' DataSourceOpened, but BackUp is enabled or disabled instead of shown or hidden.
                ' Look and Note are hidden again even though the reset phase already hid them.
                Case MenuState.MainFormActive
                    Dim iMV As Boolean = PubModel.DataSourceOpened
                    MenuItems.Item("Voucher").Visible = iMV
                    MenuItems.Item("Ledger").Visible = iMV
                    MenuItems.Item("Cashier").Visible = iMV
                    MenuItems.Item("BackUp").Enabled = iMV
                    If Not PubModel.MainUI Is Nothing Then
                        PubModel.MainUI.ImgBtnEnabled(iMV)
                        PubModel.MainUI.eFSystem.BackupDS.Enabled = iMV             '备份当前数据源(&B)...
                        PubModel.MainUI.eFSystem.CloseDS.Enabled = iMV              '关闭当前数据源(&C)
                        PubModel.MainUI.eFSystem.OpenBakMdb.Enabled = True          '打开备份数据源(&O)...
                    End If
                    MenuItems.Item("Look").Visible = False
                    MenuItems.Item("Note").Visible = False
                ' The report states hide the System menu while a report window is active and show
                ' its print and view menus. Each state differs only in which navigation and tree
                ' items it allows.
                Case MenuState.Voucher                                              '凭证
                    MenuItems.Item("System").Visible = False
                    MenuItems.Item("Note").Visible = True
                    MenuItems.Item("Look").Visible = True
                    MenuItems.Item("ShowTree").Visible = True
                    MenuItems.Item("First").Visible = False
                    MenuItems.Item("Pre").Visible = False
                    MenuItems.Item("Next").Visible = False
                    MenuItems.Item("Last").Visible = False
                    MenuItems.Item("VSubLdg").Visible = False
                    MenuItems.Item("NotePrintViewNext").Visible = False

                Case MenuState.GenLdg                                               '总分类账
                    MenuItems.Item("System").Visible = False
                    MenuItems.Item("Note").Visible = True
                    MenuItems.Item("Look").Visible = True
                    MenuItems.Item("VSubLdg").Visible = True
                    MenuItems.Item("ShowTree").Visible = False
                    MenuItems.Item("First").Visible = False
                    MenuItems.Item("Pre").Visible = False
                    MenuItems.Item("Next").Visible = False
                    MenuItems.Item("Last").Visible = False
                    MenuItems.Item("NotePrintViewNext").Visible = False


                Case MenuState.ItemSubLdg                                           '核算项目明细账
                    MenuItems.Item("System").Visible = False
                    MenuItems.Item("Note").Visible = True
                    MenuItems.Item("Look").Visible = True
                    MenuItems.Item("ShowTree").Visible = True
                    MenuItems.Item("First").Visible = False
                    MenuItems.Item("Pre").Visible = False
                    MenuItems.Item("Next").Visible = False
                    MenuItems.Item("Last").Visible = False
                    MenuItems.Item("ItemFirst").Visible = True
                    MenuItems.Item("ItemPre").Visible = True
                    MenuItems.Item("ItemNext").Visible = True
                    MenuItems.Item("ItemLast").Visible = True
                    MenuItems.Item("VSubLdg").Visible = False
                    MenuItems.Item("NotePrintViewNext").Visible = True

                ' Subsidiary ledger and quantity ledger share account navigation. Continuous print
                ' preview is first hidden for both and then shown again only for SubLdg.
                Case MenuState.SubLdg, MenuState.QtySubLdg
                    MenuItems.Item("System").Visible = False
                    MenuItems.Item("Note").Visible = True
                    MenuItems.Item("Look").Visible = True
                    MenuItems.Item("ShowTree").Visible = True
                    MenuItems.Item("First").Visible = True
                    MenuItems.Item("Pre").Visible = True
                    MenuItems.Item("Next").Visible = True
                    MenuItems.Item("Last").Visible = True
                    MenuItems.Item("VSubLdg").Visible = False
                    MenuItems.Item("NotePrintViewNext").Visible = False
                    If aState = MenuState.SubLdg Then MenuItems.Item("NotePrintViewNext").Visible = True

                Case MenuState.AcctBal, MenuState.MCLdg                             '科目余额表、多栏明细账
                    MenuItems.Item("System").Visible = False
                    MenuItems.Item("Note").Visible = True
                    MenuItems.Item("Look").Visible = True
                    MenuItems.Item("ShowTree").Visible = False
                    MenuItems.Item("First").Visible = False
                    MenuItems.Item("Pre").Visible = False
                    MenuItems.Item("Next").Visible = False
                    MenuItems.Item("Last").Visible = False
                    MenuItems.Item("VSubLdg").Visible = False
                    MenuItems.Item("NotePrintViewNext").Visible = False

                ' Template design shows only the drawing menus. The Windows and Help menus stay
                ' visible because the reset phase left them on.
                Case MenuState.DesignNDF
                    MenuItems.Item("System").Visible = False
                    MenuItems.Item("Note").Visible = False
                    MenuItems.Item("Voucher").Visible = False
                    MenuItems.Item("Ledger").Visible = False
                    MenuItems.Item("Cashier").Visible = False
                    MenuItems.Item("Look").Visible = False
                    MenuItems.Item("File").Visible = True
                    MenuItems.Item("Edit").Visible = True
                    MenuItems.Item("View").Visible = True
                    MenuItems.Item("Draw").Visible = True
                    MenuItems.Item("Operate").Visible = True

            End Select
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "15003", "重置菜单状态失败。", "")
        End Try
    End Sub

    '获取是否当前子窗口
    Friend Function ISActiveChild(ByVal frm As Form) As Boolean
        ' Compares object references, so the result is True only for the exact form instance that
        ' is the active MDI child.
        Return ActiveMdiChild Is frm
    End Function

    ''' <summary>
    ''' Dispatches on the clicked item's key. After the Select, a separate check treats any key
    ''' containing "_" as a data-source choice. The report cases all follow one pattern: get the
    ''' form from getLdgForm; if it is already visible, bring it forward and stop; otherwise show
    ''' its filter dialog and, only on OK, show, load and maximize it. An Exit Sub inside a case
    ''' also skips the data-source check, which those keys do not need because they contain no
    ''' underscore.
    ''' </summary>
    Private Sub MenuItems_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItems.Click
        Dim mi As UMenuItem
        Dim mParam() As String
        Dim mForm As frmLdgGen, mFlt As frmStart
        Dim mAcctBal As frmAcctBal
        Dim mQtySLdg As frmQtySLdg
        Dim mMCLdg As frmMCLdg
        Dim mItemGen As frmItemGen
        Dim mItemSubLdg As frmItemSubLdg
        Dim frmCash As frmCashJnl, frmBank As frmBankJnl
        Dim frmUserGL As frmUsers
        Dim frmVersion As frmAbout
        Try
            mi = CType(sender, UMenuItem)
            If mi Is Nothing Then Exit Sub
            Select Case mi.Name
                Case "OpenBackUp" '打开备份数据
                    OpenBackUpData()        '打开备份文件 (*.UPD) ----------------

                Case "CloseDS"              '关闭当前数据源(&C)-------------
                    CloseDataSource()

                Case "ChangeUser"                   '重新登录(&R)
                    ' The login dialog comes first. The current data source is closed only if the
                    ' user confirms with OK, and cancelling leaves everything as it was.
                    mFlt = New frmStart
                    mFlt.Readied = True
                    If mFlt.ShowDialog() <> DialogResult.OK Then Exit Sub
                    ReOpenDataSource()
                Case "ClearConnInfo"
                    ClearConnectionsInfo()
                Case "ExitSystem"                   '退出系统(&E)
                    Me.Close()
                Case "BackUp"
                    BackUpDataBase()

                Case "VoucherFilter"                       '凭证条件过滤
                    CallFrmVoucher(idsFilter, 0)

                Case "Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", _
                     "Sep", "Oct", "Nov", "Dec"
                    ' Clears the shared strSqlWhere before a month query. The VoucherFilter branch
                    ' does not clear it.
                    strSqlWhere = ""
                    '凭证查询
                    CallFrmVoucher(CStr(mi.Name), 1)
                    ' CallFrmVoucher begins by clearing every month check, so after this line only
                    ' the clicked month stays checked.
                    mi.Checked = True

                Case "Genldg"                                           '总分类账
                    ' In a single-line If, every statement after Then that is joined by a colon
                    ' belongs to the If. So Exit Sub runs only when the form is already visible.
                    mForm = CType(PubModel.getLdgForm(eNoteType.GenLdg, ""), frmLdgGen)
                    If mForm.Visible Then mForm.Activate() : Exit Sub
                    ' The filter dialog belongs to the ledger form. Cancelling it leaves the form
                    ' hidden and loads nothing.
                    If mForm.GlFltTemp.ShowDialog() <> DialogResult.OK Then Exit Sub
                    mForm.Show()
                    mForm.LoadRefreshGenLdg()
                    mForm.WindowState = FormWindowState.Maximized

                Case "Subldg"                           '明细分类账
                    ' Subsidiary ledger, cash journal and bank journal all use the same frmSubLdg
                    ' path. CallFrmSubLdg adjusts the filter dialog according to the type passed
                    ' in.
                    CallFrmSubLdg(eNoteType.SubLdg)


                Case "CashJournal"  '现金日记账
                    CallFrmSubLdg(eNoteType.CashJournal)

                Case "BankJournal"  '银行存款日记账
                    CallFrmSubLdg(eNoteType.BankJournal)

                Case "AcctBal"                                      '余额表
                    mAcctBal = CType(PubModel.getLdgForm(eNoteType.AcctBal, ""), frmAcctBal)
                    If mAcctBal.Visible Then mAcctBal.Activate() : Exit Sub
                    If mAcctBal.AcctBalFltTemp.ShowDialog() <> DialogResult.OK Then Exit Sub
                    mAcctBal.Show()
                    mAcctBal.LoadRefreshAccBalLdg()
                    mAcctBal.WindowState = FormWindowState.Maximized

                Case "QtySubBal"                    '数量金额明细账
                    mQtySLdg = CType(PubModel.getLdgForm(eNoteType.QtySubLdg, ""), frmQtySLdg)
                    If mQtySLdg.Visible Then mQtySLdg.Activate() : Exit Sub
                    If mQtySLdg.QSlFilterTemp.ShowDialog() <> DialogResult.OK Then Exit Sub
                    mQtySLdg.Show()
                    mQtySLdg.LoadRefreshQtySLdg()
                    mQtySLdg.WindowState = FormWindowState.Maximized

                Case "MCLedger"                     '多栏明细账
                    mMCLdg = CType(PubModel.getLdgForm(eNoteType.MCLdg, ""), frmMCLdg)
                    If mMCLdg.Visible Then mMCLdg.Activate() : Exit Sub
                    If mMCLdg.MCFilterTemp.ShowDialog() <> DialogResult.OK Then Exit Sub
                    mMCLdg.Show()
                    mMCLdg.LoadRefreshMCLdg()
                    mMCLdg.WindowState = FormWindowState.Maximized

                Case "ItemGenldg"                       '核算项目分类总账
                    mItemGen = CType(PubModel.getLdgForm(eNoteType.ItemGenLdg, ""), frmItemGen)
                    If mItemGen.Visible Then mItemGen.Activate() : Exit Sub
                    If mItemGen.ItemGlFltTemp.ShowDialog() <> DialogResult.OK Then Exit Sub
                    mItemGen.Show()
                    mItemGen.LoadRefreshItemGenLdg()
                    mItemGen.WindowState = FormWindowState.Maximized

                Case "ItemSubldg"                       '核算项目明细账
                    mItemSubLdg = CType(PubModel.getLdgForm(eNoteType.ItemSubLdg, ""), frmItemSubLdg)
                    If mItemSubLdg.Visible Then mItemSubLdg.Activate() : Exit Sub
                    If mItemSubLdg.ItemSubFtTemp.ShowDialog() <> DialogResult.OK Then Exit Sub
                    mItemSubLdg.Show()
                    mItemSubLdg.LoadRefreshItemSubLdg("")
                    mItemSubLdg.WindowState = FormWindowState.Maximized

                Case "CashJnl" '现金日记账
                    frmCash = CType(PubModel.getLdgForm(eNoteType.CashJnl, ""), frmCashJnl)
                    If frmCash.Visible Then frmCash.Activate() : Exit Sub
                    If frmCash.CJnlFltTemp.ShowDialog() <> DialogResult.OK Then Exit Sub
                    frmCash.Show()
                    frmCash.LoadRefreshCJnlLdg()
                    frmCash.WindowState = FormWindowState.Maximized

                Case "BankJnl" '银行存款日记账
                    frmBank = CType(PubModel.getLdgForm(eNoteType.BankJnl, ""), frmBankJnl)
                    If frmBank.Visible Then frmBank.Activate() : Exit Sub
                    ' The bank journal form uses the same filter field and load method names as
                    ' the cash journal form.
                    If frmBank.CJnlFltTemp.ShowDialog() <> DialogResult.OK Then Exit Sub
                    frmBank.Show()
                    frmBank.LoadRefreshCJnlLdg()
                    frmBank.WindowState = FormWindowState.Maximized

                Case "GroupUser"                   '用户管理(&U)--
                    frmUserGL = New frmUsers
                    frmUserGL.ShowDialog(Me)
                    ' Shown modally with this form as owner, so the main window is blocked until
                    ' the user dialog is closed.
                    frmUserGL = Nothing

                Case "WindowCascade"    '层叠
                    LayoutMdi(MdiLayout.Cascade)

                Case "WindowTileHor"    '横向平铺
                    LayoutMdi(MdiLayout.TileHorizontal)

                Case "WindowTileVer"    '纵向平铺
                    LayoutMdi(MdiLayout.TileVertical)

                Case "WindowArrange"    '排列图标
                    LayoutMdi(MdiLayout.ArrangeIcons)

                ' Child windows are hidden rather than closed, and frmMainUI is skipped. Because
                ' they are not visible, the report branches above will show their filter dialogs
                ' again on the next request.
                Case "WindowCloseAll" '关闭全部，隐藏全部子窗口
                    Dim mfm As Form
                    For Each mfm In Me.MdiChildren
                        If mfm.Name <> "frmMainUI" Then mfm.Hide()
                    Next
                    ' After hiding the children, the month checks are cleared and the menus are
                    ' returned to the main-window state.
                    VoucherPeriod_Prop(Utility.Period_Prop.m_Checked)
                    ChangeMenuState(MenuState.MainFormActive)

                Case "Regist"       ''注册
                    Call mdlReg.ShowRegForm()
                Case "About"     '关于
                    frmVersion = New frmAbout
                    frmVersion.ShowDialog()
                    frmVersion = Nothing
                Case "HelpDoc"    '帮助文档
                    ' AppPath is joined directly to the file name, so it must end with a path
                    ' separator. The same join is used for main.dll in frmMain_Load.
                    If Not File.Exists(PubModel.AppPath() & "help.chm") Then
                        MessageBox.Show("帮助文件丢失，请尝试重新安装软件。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        ' Starts the help file by name from the application folder. This relies on
                        ' shell execution to open the .chm file in its associated viewer.
                        Dim newProcess As New Process()
                        Dim psi As New ProcessStartInfo()
                        With psi
                            .WorkingDirectory = PubModel.AppPath
                            .FileName = "help.chm"          '打开“帮助文档” help.chm
                        End With
                        newProcess.StartInfo = psi
                        newProcess.Start()
                    End If

            End Select

            '连接数据源
            mParam = mi.Name.Split("_"c)
            ' Handles data-source items. For example, the key "K_4" splits into two parts, so its
            ' Tag, caption and key are copied into the globals that CallGetDataBaseFrm reads. A
            ' key such as "GroupUser" splits into one part and skips this block.
            If mParam.Length > 1 Then
                g_SoftTag = CInt(mi.Tag)
                g_SoftName = mi.Text
                g_SoftNameID = mi.Name

                ' The Boolean result only decides whether to stop here; nothing else follows in
                ' this handler.
                If Not CallGetDataBaseFrm() Then Exit Sub
            End If
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "15004", "调用功能模块失败。", "")
        End Try
    End Sub

    '调用凭证界面
    Sub CallFrmVoucher(ByRef iStrMon As String, Optional ByVal iVch As Integer = 0)
        ' iStrMon is either idsFilter (a condition query) or one of the month keys. When iVch is
        ' 0, the filter dialog is shown first. Any other value shows and loads the form directly.
        ' Unlike the ledger cases, a visible form is activated but not returned from, so clicking
        ' a month again reloads the open voucher window with that month.
        Dim mForm As frmldgVoucher
        Try
            ' Clears the month checks before loading. The month branch of MenuItems_Click checks
            ' the chosen month again after this call returns.
            VoucherPeriod_Prop(Utility.Period_Prop.m_Checked)
            mForm = CType(PubModel.getLdgForm(eNoteType.Voucher, iStrMon), frmldgVoucher)
            If mForm.Visible Then mForm.Activate()
            If iVch = 0 Then
                If mForm.VchFilterTemp.ShowDialog() <> DialogResult.OK Then Exit Sub
                If Not mForm.Visible Then mForm.Show()
                mForm.LoadVoucherLedger(iStrMon)
                mForm.WindowState = FormWindowState.Maximized
            Else
                mForm.Show()
                mForm.WindowState = FormWindowState.Maximized
                mForm.LoadVoucherLedger(iStrMon)
            End If
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "15008", "调用凭证功能失败！", "")
        End Try
    End Sub

    '调用明细账界面
    Sub CallFrmSubLdg(ByVal type As eNoteType)
        ' Gets one frmSubLdg per note type from getLdgForm and configures its filter dialog. A
        ' subsidiary ledger shows account combo boxes, lookup buttons and the subsidiary options.
        ' Cash and bank journals show plain text boxes instead, and the dialog is compacted to
        ' fixed pixel sizes.
        Dim mForm As frmSubLdg, mFlt As dlgSLFilter, bIsSub As Boolean
        Try
            mForm = CType(PubModel.getLdgForm(type, ""), frmSubLdg)
            If mForm.Visible Then mForm.Activate() : Exit Sub
            mFlt = mForm.SlFilterTemp
            bIsSub = (type = eNoteType.SubLdg)
            With mFlt
                .btnLookStartAcct.Visible = bIsSub
                .btnLookEndAcct.Visible = bIsSub
                .cbStartAcct.Visible = bIsSub
                .cbEndAcct.Visible = bIsSub
                .txtStartAcct.Visible = Not bIsSub
                .txtEndAcct.Visible = Not bIsSub
                .lblStartAcct.Visible = bIsSub
                .lblEndAcct.Visible = bIsSub
                .grbSub.Visible = bIsSub
                .chkShowAcctID2.Visible = bIsSub
                ' These sizes and positions are hard-coded pixels that match the dialog's designer
                ' layout. They must be changed together with that layout. Nothing here restores
                ' the larger SubLdg layout.
                If Not bIsSub Then
                    .GBPeriod.Size = New Size(248, 91)
                    .GBPeriod.Location = New Point(9, 33)
                    .chkOnlyShowDC.Location = New Point(10, 135)
                    .TabControl1.Size = New Size(274, 255)
                    .btnEnter.Location = New Point(114, 261)
                    .Butexit.Location = New Point(213, 261)
                    .Size = New Size(295, 328)
                End If
            End With
            If mFlt.ShowDialog() <> DialogResult.OK Then Exit Sub
            mForm.Show()
            mForm.LoadRefreshSubLdg("")
            mForm.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "15009", "调用明细账功能失败！", "")
        End Try
    End Sub

    '重新打开当前数据源
    Private Sub ReOpenDataSource()
        ' Closes the current data source without opening a new one. It hides every child window
        ' except frmMainUI, closes the connection, clears DataSourceOpened, switches the menus to
        ' the closed state and clears the month checks. With On Error Resume Next, each step runs
        ' even if an earlier one fails.
        Dim mform As Form
        On Error Resume Next
        For Each mform In Me.MdiChildren
            If mform.Name <> "frmMainUI" Then mform.Hide()
        Next
        mform = Nothing
        System.GC.Collect()
        GLApp.ClosedConnection()
        DataSourceOpened = False
        ChangeMenuState(MenuState.CloseDataSource)
        VoucherPeriod_Prop(Utility.Period_Prop.m_Checked)
    End Sub

    '初始化SQL类
    Private Sub InitializeConnSql()
        ' Clears the server, user and password and sets WinOrSqlSer to False, so no connection
        ' details remain in the shared ConnSQL settings at startup.
        ConnSQL.StrServ = ""
        ConnSQL.StrUser = ""
        ConnSQL.StrPassword = ""
        ConnSQL.WinOrSqlSer = False
    End Sub

#Region " 数据库连接处理 "

    Private Sub CallFrmGetSql()
        Dim mFrmSql As FrmSQLG
        ' Any error from creating or showing the dialog is ignored, and the caller continues as if
        ' the dialog had closed.
        On Error Resume Next
        mFrmSql = New FrmSQLG
        mFrmSql.ShowDialog()
        mFrmSql = Nothing
    End Sub

    Private Sub CallFrmGetAccess()
        Dim mFrmAccess As FrmAccessG
        On Error Resume Next
        mFrmAccess = New FrmAccessG
        mFrmAccess.ShowDialog()
        mFrmAccess = Nothing
    End Sub

    ''' <summary>
    ''' Requires g_SoftNameID, g_SoftTag and g_SoftName to be set first, either by MenuItems_Click
    ''' or by eGetData. If a source is open, it asks to close it first; the default answer is No,
    ''' which returns False. It then chooses a dialog by the code after the first underscore: "1" or
    ''' "7" opens the SQL dialog, "4" the Access path, and "3" the SQL dialog with stored path keys.
    ''' Exit Function returns False, the default Boolean value. Unknown codes fall through and
    ''' return True.
    ''' </summary>
    Public Function CallGetDataBaseFrm() As Boolean
        Dim sPath As String
        Dim mFrmAccess As FrmAccessG
        Dim mfrmfp As FrmFPath
        Dim mFrmSql As FrmSQLG
        Dim pFrm As FrmFPath
        Try
            sPath = String.Empty
            If DataSourceOpened Then
                If MessageBox.Show(DataSource.Text & "已经打开，确定要重新打开新数据源吗？", "信息提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    ReOpenDataSource()
                Else
                    Return False
                End If
            End If
            CheckSqlConn = True
            ' Indexing element 1 throws when g_SoftNameID has no underscore. That exception is
            ' caught below and reported as 15007.
            Select Case g_SoftNameID.Split("_"c)(1)
                Case CStr(1), CStr(7)
                    CallFrmGetSql()
                Case CStr(4)
                    mFrmAccess = New FrmAccessG
                    mfrmfp = New FrmFPath
                    ' Sets g_SIniKeyName and, if that key is empty, tries to discover and store a
                    ' path under it. Its result is not checked here. ReadIni then reads back the
                    ' same key.
                    CheckGLSoftZTPaths()
                    If mFrmAccess.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Function
                    sPath = ReadIni(g_SIniKeyName, "")
                    ' If no path is stored yet, the user picks one in FrmFPath, and the Access
                    ' form then reloads its information with LoadGLSoftInfo.
                    If sPath = "" Then
                        If mfrmfp.ShowDialog() <> DialogResult.OK Then Exit Function
                        mFrmAccess.LoadGLSoftInfo()
                    End If
                Case CStr(3)
                    ' Sets the two global key names before the SQL dialog opens. They are read
                    ' right after it closes.
                    g_SIniKeyName = "U8AFilePath"               '帐套路径
                    g_SIniSysKeyNa = "U8ASysFilePath"           '系统库路径
                    mFrmSql = New FrmSQLG
                    If mFrmSql.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Function
                    sPath = ReadIni(g_SIniKeyName, "")
                    ' Or does not short-circuit, so both keys are always read. If either one is
                    ' empty, the path dialog is shown and then LoadDataBaseGL runs.
                    If sPath = "" Or ReadIni(g_SIniSysKeyNa, "") = "" Then
                        pFrm = New FrmFPath
                        If pFrm.ShowDialog() <> DialogResult.OK Then Exit Function
                        mFrmSql.LoadDataBaseGL()
                    End If
            End Select
            Return True
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "15007", "连接数据源失败。", "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads the ini XML together with its schema, deletes every row of the "Ini" table that
    ''' matches the filter in mSel, and writes the file back with its schema. mSel uses DataTable
    ''' expression syntax, so callers double single quotes. For example, the user o'b becomes
    ''' 'SQLSrvNameo''b'.
    ''' </summary>
    Private Sub ClearIni(ByVal mSel As String)
        Dim h As Integer
        Dim iFDs As DataSet
        Dim iFRs() As DataRow
        Dim pTable As DataTable
        Try
            iFDs = New DataSet
            iFDs.ReadXml(IniPath, XmlReadMode.ReadSchema)
            If iFDs Is Nothing Then Exit Sub
            pTable = iFDs.Tables("Ini")
            iFRs = pTable.Select(mSel)
            If iFRs.Length > 0 Then
                For h = 0 To iFRs.Length - 1
                    pTable.Rows.Remove(iFRs(h))
                Next h
            End If
            ' Rows.Remove takes the rows out of the table immediately, so the file written next no
            ' longer contains them.
            iFDs.AcceptChanges()
            iFDs.WriteXml(IniPath, XmlWriteMode.WriteSchema)
            iFDs.Dispose()
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "150020", "清除数据错误。", "")
        End Try
    End Sub

    '关闭当前数据源
    Sub CloseDataSource()
        ' Does nothing when no source is open. ReOpenDataSource does the actual closing, and any
        ' error is swallowed without being logged.
        Try
            If DataSourceOpened Then
                If MessageBox.Show(DataSource.Text & "已经打开，确定要关闭当前数据源吗？", "信息提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    ReOpenDataSource()
                Else
                    Exit Sub
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' After a confirmation that defaults to No, the three stores are cleared in order. Each helper
    ''' rethrows its error, so a failure in one skips the ones after it and shows code 150020.
    ''' </summary>
    Public Sub ClearConnectionsInfo()
        Try
            If MessageBox.Show("确定要清除数据库连接信息吗？", "信息提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit Sub
            ClearConnInfo()
            ClearConnInfo2()
            ClearConnInfo3()
            ModSysAcc.Alert("清除已完毕。")
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "150020", "清除数据库连接信息错误。", "")
        End Try
    End Sub


    ''' <summary>
    ''' Decrypts FInfoPath in place, reads its XML, and removes the saved connections of the user
    ''' stored in "SelUserName". Then it appends a default row for that user, writes the file and
    ''' encrypts it again. bDecrypted and the Finally block make sure the file is re-encrypted on
    ''' every exit after decryption. That includes the early Exit Sub when a table or the user name
    ''' is missing, because Finally also runs on Exit Sub.
    ''' </summary>
    Private Sub ClearConnInfo()
        Dim iFDs As DataSet
        Dim bDecrypted As Boolean = False
        Dim iFRs() As DataRow, iFRs2() As DataRow, sUserName As String
        Dim dtDB As DataTable, dtDBD As DataTable
        Dim newRow As DataRow
        Try
            If Not File.Exists(FInfoPath) Then Exit Sub
            iFDs = New DataSet
            ' A new Rijndael Encrypto is stored in the shared ModSysAcc.Crypt and pointed at the
            ' file. The later EncryptFile calls use that same instance.
            ModSysAcc.Crypt = New Encrypto("Rijndael")
            ModSysAcc.Crypt.SourceFileName = FInfoPath
            ModSysAcc.Crypt.DecryptFile(InfoKeys)
            bDecrypted = True
            iFDs.ReadXml(FInfoPath, XmlReadMode.ReadSchema)
            dtDB = iFDs.Tables("SQLServerIni")
            dtDBD = iFDs.Tables("OraIni")
            If dtDB Is Nothing Then Exit Sub
            If dtDBD Is Nothing Then Exit Sub
            sUserName = ReadIni("SelUserName", "")
            If sUserName = "" Then Exit Sub
            ' UCase makes the check case-insensitive, so "admin" and "Admin" also clear every row
            ' in both tables and every SQLSrvName and OraDBName ini key.
            If UCase(sUserName) = "ADMIN" Then
                dtDB.Rows.Clear()
                dtDBD.Rows.Clear()
                '清空 SQLSrvName_Admin OraDBName_admin
                ClearIni("FKeyName like 'SQLSrvName%' Or FKeyName like 'OraDBName%'")
            Else
                '清空 SQLSrvName_XXXXX、OraDBName_XXXXX
                ClearIni("FKeyName in('SQLSrvName" & Replace(sUserName, "'", "''") & "','OraDBName" & Replace(sUserName, "'", "''") & "')")
                iFRs = dtDBD.Select("FUserName='" & Replace(sUserName, "'", "''") & "'")
                If iFRs Is Nothing Then Exit Sub
                For Each newRow In iFRs
                    dtDBD.Rows.Remove(newRow)
                Next
                iFRs2 = dtDB.Select("UserName='" & Replace(sUserName, "'", "''") & "'")
                If iFRs2 Is Nothing Then Exit Sub
                For Each newRow In iFRs2
                    ' The per-row ini key joins the user name and the row's SoftNameID with no
                    ' separator. For example, user "bob" and SoftNameID "X_1" give
                    ' FKeyName='SQLSrvNamebobX_1'.
                    ClearIni("FKeyName='SQLSrvName" & Replace(sUserName & newRow("SoftNameID").ToString, "'", "''") & "'")
                    ' Removing rows inside this loop is allowed because iFRs2 is a separate array
                    ' returned by Select, not the table's Rows collection.
                    dtDB.Rows.Remove(newRow)
                Next
            End If
            ' Adds a default entry for the user with server "(local)" and empty credentials. The
            ' column names must match the stored schema exactly, or the write will fail.
            newRow = dtDB.NewRow
            newRow.BeginEdit()
            newRow("UserName") = sUserName
            newRow("SoftNameID") = ""
            newRow("Server") = "(local)"
            newRow("User") = ""
            newRow("Password") = ""
            newRow("Tusted") = "false"
            newRow.EndEdit()
            dtDB.Rows.Add(newRow)
            iFDs.AcceptChanges()
            iFDs.WriteXml(FInfoPath, XmlWriteMode.WriteSchema)
            ' The file is encrypted right after writing, and the flag is cleared so the Finally
            ' block does not encrypt it a second time.
            ModSysAcc.Crypt.EncryptFile(InfoKeys)
            bDecrypted = False
            If Not iFDs Is Nothing Then iFDs = Nothing
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            ' Rethrows after logging, so ClearConnectionsInfo shows the error and the remaining
            ' stores are not cleared.
            Throw
        Finally
            If bDecrypted Then ModSysAcc.Crypt.EncryptFile(InfoKeys)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps as ClearConnInfo but works on FConnPath with ConnKeys. Per-user ini
    ''' keys here use the prefix "SQLSrvNameInfo". For ADMIN, the prefix pattern 'SQLSrvName%' also
    ''' matches these longer keys.
    ''' </summary>
    Private Sub ClearConnInfo2()
        Dim iFDs As DataSet
        Dim iFRs() As DataRow, iFRs2() As DataRow, sUserName As String
        Dim dtDB As DataTable, dtDBD As DataTable
        Dim newRow As DataRow
        Dim bDecrypted As Boolean = False
        Try
            If Not File.Exists(FConnPath) Then Exit Sub
            iFDs = New DataSet
            ModSysAcc.Crypt = New Encrypto("Rijndael")
            ModSysAcc.Crypt.SourceFileName = FConnPath
            ModSysAcc.Crypt.DecryptFile(ConnKeys)
            bDecrypted = True
            iFDs.ReadXml(FConnPath, XmlReadMode.ReadSchema)
            dtDB = iFDs.Tables("SQLServerIni")
            dtDBD = iFDs.Tables("OraIni")
            If dtDB Is Nothing Then Exit Sub
            If dtDBD Is Nothing Then Exit Sub
            sUserName = ReadIni("SelUserName", "")
            If sUserName = "" Then Exit Sub
            If UCase(sUserName) = "ADMIN" Then
                dtDB.Rows.Clear()
                dtDBD.Rows.Clear()
                '清空 SQLSrvName_Admin OraDBName_admin
                ClearIni("FKeyName like 'SQLSrvName%' Or FKeyName like 'OraDBName%'")
            Else
                '清空 SQLSrvName_XXXXX、OraDBName_XXXXX
                ClearIni("FKeyName in('SQLSrvNameInfo" & Replace(sUserName, "'", "''") & "','OraDBName" & Replace(sUserName, "'", "''") & "')")
                iFRs = dtDBD.Select("FUserName='" & Replace(sUserName, "'", "''") & "'")
                If iFRs Is Nothing Then Exit Sub
                For Each newRow In iFRs
                    dtDBD.Rows.Remove(newRow)
                Next
                iFRs2 = dtDB.Select("UserName='" & Replace(sUserName, "'", "''") & "'")
                If iFRs2 Is Nothing Then Exit Sub
                For Each newRow In iFRs2
                    ClearIni("FKeyName='SQLSrvNameInfo" & Replace(sUserName & newRow("SoftNameID").ToString, "'", "''") & "'")
                    dtDB.Rows.Remove(newRow)
                Next
            End If
            newRow = dtDB.NewRow
            newRow.BeginEdit()
            newRow("UserName") = sUserName
            newRow("SoftNameID") = ""
            newRow("Server") = "(local)"
            newRow("User") = ""
            newRow("Password") = ""
            newRow("Tusted") = "false"
            newRow.EndEdit()
            dtDB.Rows.Add(newRow)
            iFDs.AcceptChanges()
            iFDs.WriteXml(FConnPath, XmlWriteMode.WriteSchema)
            ModSysAcc.Crypt.EncryptFile(ConnKeys)
            bDecrypted = False
            If Not iFDs Is Nothing Then iFDs = Nothing
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            Throw
        Finally
            If bDecrypted Then ModSysAcc.Crypt.EncryptFile(ConnKeys)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps on FSIniPath with SIniKeys, but there is only one table, "SQLConfig",
    ''' and no Oracle table. Per-user keys use the prefix "SQLSrvNameInfo2". The default row has a
    ''' "dbname" column and no trusted-connection column.
    ''' </summary>
    Private Sub ClearConnInfo3()
        Dim iFDs As DataSet
        Dim iFRs2() As DataRow, sUserName As String
        Dim dtDB As DataTable
        Dim newRow As DataRow
        Dim bDecrypted As Boolean = False
        Try
            If Not File.Exists(FSIniPath) Then Exit Sub
            iFDs = New DataSet
            ModSysAcc.Crypt = New Encrypto("Rijndael")
            ModSysAcc.Crypt.SourceFileName = FSIniPath
            ModSysAcc.Crypt.DecryptFile(SIniKeys)
            bDecrypted = True
            iFDs.ReadXml(FSIniPath, XmlReadMode.ReadSchema)
            dtDB = iFDs.Tables("SQLConfig")
            If dtDB Is Nothing Then Exit Sub
            sUserName = ReadIni("SelUserName", "")
            If sUserName = "" Then Exit Sub
            If UCase(sUserName) = "ADMIN" Then
                dtDB.Rows.Clear()
                '清空 SQLSrvName_Admin OraDBName_admin
                ClearIni("FKeyName like 'SQLSrvName%' Or FKeyName like 'OraDBName%'")
            Else
                '清空 SQLSrvName_XXXXX
                ClearIni("FKeyName in('SQLSrvNameInfo2" & Replace(sUserName, "'", "''") & "')")
                iFRs2 = dtDB.Select("UserName='" & Replace(sUserName, "'", "''") & "'")
                If iFRs2 Is Nothing Then Exit Sub
                For Each newRow In iFRs2
                    ClearIni("FKeyName='SQLSrvNameInfo2" & Replace(sUserName & newRow("SoftNameID").ToString, "'", "''") & "'")
                    dtDB.Rows.Remove(newRow)
                Next
            End If
            newRow = dtDB.NewRow
            newRow.BeginEdit()
            newRow("UserName") = sUserName
            newRow("SoftNameID") = ""
            newRow("Server") = "(local)"
            newRow("dbname") = ""
            newRow("User") = ""
            newRow("Password") = ""
            newRow.EndEdit()
            dtDB.Rows.Add(newRow)
            iFDs.AcceptChanges()
            iFDs.WriteXml(FSIniPath, XmlWriteMode.WriteSchema)
            ModSysAcc.Crypt.EncryptFile(SIniKeys)
            bDecrypted = False
            If Not iFDs Is Nothing Then iFDs = Nothing
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            Throw
        Finally
            If bDecrypted Then ModSysAcc.Crypt.EncryptFile(SIniKeys)
        End Try
    End Sub

    '检查金蝶产品的账套文件或数据库
    Private Function CheckGLSoftZTPaths() As Boolean
        ' Chooses an ini key from g_SoftTag (2 or 14, 15, or 27) and stores it in g_SIniKeyName.
        ' If that key already has a value, nothing is checked and the function returns True.
        ' Otherwise it reads an install path from the local machine registry, looks for data files
        ' in it, alerts if none are found, and saves the path. Any other tag returns True and
        ' leaves g_SIniKeyName unchanged. An exception is logged and the function falls off its
        ' end, returning False.
        Dim sAPath As String, sSPath As String, h As Integer
        Dim mRS As RegistryKey
        Dim sZTPath As String, sKeys() As String
        Dim iFiles() As FileInfo, iDir As DirectoryInfo        '查询账套文件
        Dim D3Files() As FileInfo, D3Dir As DirectoryInfo
        Dim AAFiles() As FileInfo, AADir As DirectoryInfo
        Try
            sAPath = String.Empty
            sSPath = String.Empty
            Select Case g_SoftTag
                Case 2, 14
                    g_SIniKeyName = "KISAFilePath"
                    sSPath = ReadIni(g_SIniKeyName, "")
                    If sSPath = "" Then '通过注册表获取账套数据库的路径
                        ' Builds three candidate subkey names by joining them with ":" and
                        ' splitting again. The first subkey that exists wins. For example, if the
                        ' first is missing and the second exists, the loop stops at h = 1 and uses
                        ' that key's "Path" value.
                        sZTPath = "KDKIS_BZB" & ":" & "KDKIS_MNB" & ":" & "KDKIS_XZ"
                        sKeys = sZTPath.Split(":"c)
                        For h = 0 To sKeys.Length - 1
                            mRS = Registry.LocalMachine.OpenSubKey("SOFTWARE" & "\Kingdee\" & sKeys(h), False)
                            If Not mRS Is Nothing Then
                                ' If the key exists but has no "Path" value, GetValue returns
                                ' Nothing and ToString throws. The Catch then logs the error and
                                ' the function returns False.
                                sAPath = mRS.GetValue("Path").ToString
                                mRS.Close()
                                Exit For
                            End If
                        Next h
                        If sAPath = "" Then Return False
                        iDir = New DirectoryInfo(sAPath)                '定位到账套目录
                        ' GetFiles throws if the directory does not exist, which also ends in the
                        ' Catch. An existing folder with no matching files gets the alert instead.
                        iFiles = iDir.GetFiles("*.ais")                 '获取账套目录下的文件列表
                        If iFiles.Length = 0 Then
                            ModSysAcc.Alert("没有找到" & g_SoftName & "的账套(*.AIS)数据库文件。")
                            Return False                                '找不到帐套文件
                        End If
                        If Not WriteIni(g_SIniKeyName, sAPath, "") Then Return False
                    End If
                Case 15
                    g_SIniKeyName = "gasoftPath"
                    sSPath = ReadIni(g_SIniKeyName, "")
                    If sSPath = "" Then '通过注册表获取账套数据库的路径
                        mRS = Registry.LocalMachine.OpenSubKey("SOFTWARE" & "\gasoft\AC", False)
                        If Not mRS Is Nothing Then
                            sAPath = mRS.GetValue("PATH").ToString
                        End If
                        If sAPath = "" Then Return False
                        ' The files are searched in the "data" subfolder, and the path saved to
                        ' the ini includes that subfolder.
                        D3Dir = New DirectoryInfo(sAPath & "\data")     '定位到账套目录
                        D3Files = D3Dir.GetFiles("*.GDB")               '获取账套目录下的文件列表
                        If D3Files.Length = 0 Then
                            ModSysAcc.Alert("没有找到" & g_SoftName & "的账套(*.GDB)数据库文件。")
                            Return False                                '找不到帐套文件
                        End If
                        If Not WriteIni(g_SIniKeyName, sAPath & "\data", "") Then Return False
                    End If

                Case 27
                    g_SIniKeyName = "A9CWXTbzPath"
                    sSPath = ReadIni(g_SIniKeyName, "")
                    If sSPath = "" Then '通过注册表获取账套数据库的路径
                        ' The program folder is read from the executable's App Paths entry. Its
                        ' "PATH" value is the folder that contains the "Database" subfolder.
                        mRS = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\A9CWXT.exe", False)
                        If Not mRS Is Nothing Then
                            sAPath = mRS.GetValue("PATH").ToString
                        End If
                        If sAPath = "" Then Return False
                        AADir = New DirectoryInfo(sAPath & "\Database")     '定位到账套目录
                        AAFiles = AADir.GetFiles("ZT*.MDB")                 '获取账套目录下的文件列表
                        If AAFiles.Length = 0 Then
                            ModSysAcc.Alert("没有找到" & g_SoftName & "的账套数据库文件。")
                            Return False                                '找不到帐套文件
                        End If
                        If Not WriteIni(g_SIniKeyName, sAPath & "\Database", "") Then Return False
                    End If
            End Select
            Return True
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
        End Try
    End Function

    '2011-08-23
    '备份当前数据源(&B)...
    Sub BackUpDataBase()
        ' Asks for a password for the backup, stores it encrypted in the PwVal table of the live
        ' database, and then copies dbDesFilePath to the chosen file. The password row is written
        ' before the copy, so the backup carries it and OpenBackUpData can check it.
        Dim mSaveFD As New SaveFileDialog
        Dim pFrm As FrmValPw
        Try
            Dim sDataBackPath As String = ReadIni("BackUpFilePath", "")
            With mSaveFD
                .Title = "备份数据"
                .Filter = "备份文件 (*.UPD)|*.UPD|所有文件 (*.*)|*.*"
                .DefaultExt = "UPD"
                ' With no saved path, the wildcard name filters the dialog's first view. Otherwise
                ' the last backup path is offered as the file name.
                If sDataBackPath = "" Then
                    .FileName = "*.UPD"
                Else
                    .FileName = sDataBackPath
                End If
                .InitialDirectory = sDataBackPath
            End With
            pFrm = New FrmValPw
            ' Shows only the fields for setting a password and hides the open-password fields.
            ' OpenBackUpData uses the opposite layout.
            With pFrm
                .labOpw.Visible = False
                .txtOpenPw.Visible = False
                .labPw.Visible = True
                .labPW2.Visible = True
                .txtPassWord.Visible = True
                .txtPW.Visible = True
                .chkEmpty.Visible = True
                .txtPassWord.Focus()
                If .ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            End With
            ' Rewrites PwVal as a single row: BPw encrypted with GLApp.PwEncryptKey, followed by
            ' that key. The insert has no column list, so the values must follow the table's
            ' column order. OpenBackUpData reads the cipher text from PwValidate and the key from
            ' PwKeys.
            If Not oOlecon Is Nothing Then
                ExecuteAccess("delete from PwVal", True)
                Dim Crypto As clsEncrypt = New clsEncrypt(GLApp.PwEncryptKey)
                If Not Crypto Is Nothing Then
                    ExecuteAccess("insert into PwVal values('" & Replace(Crypto.EncryptData(BPw), "'", "''") & "','" & Replace(GLApp.PwEncryptKey, "'", "''") & "')", True)
                    Crypto = Nothing
                End If
            End If
            If mSaveFD.ShowDialog() <> DialogResult.OK Then Exit Sub
            ' Any existing target file is deleted first because File.Copy with overwrite set to
            ' False throws when the target already exists.
            If File.Exists(mSaveFD.FileName) Then File.Delete(mSaveFD.FileName)
            If File.Exists(dbDesFilePath) Then File.Copy(dbDesFilePath, mSaveFD.FileName, False)
            If Not WriteIni("BackUpFilePath", mSaveFD.FileName, "") Then Exit Sub
            ModSysAcc.Alert("备份完成，请妥善保存备份的数据。")
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "15012", "备份数据源失败。", "")
        Finally
            mSaveFD = Nothing
        End Try
    End Sub

    '2011-08-23
    '打开备份数据源(&O)...
    Sub OpenBackUpData()
        ' Lets the user pick a backup file and closes any open source after confirmation. It
        ' checks that the file has a version table and that its version equals that of
        ' dbTFilePath, then replaces the working database dbDesFilePath with a copy and compacts
        ' it. Next it asks for the file's password if one is set, fills the status panels and
        ' month menus, and finally marks the source open and switches the menus.
        Dim mOpenFD As New OpenFileDialog
        Dim pFrm As FrmValPw, iTable As DataTable
        Try
            Dim sDataBackPath As String = ReadIni("OpenFilePath", "")
            With mOpenFD
                .Title = "打开数据"
                .Filter = "备份文件 (*.UPD)|*.UPD|所有文件 (*.*)|*.*"
                .DefaultExt = "UPD"
                .CheckFileExists = True         '检查是否存在
                If sDataBackPath = "" Then
                    .FileName = "*.UPD"
                Else
                    .FileName = sDataBackPath
                End If
                .InitialDirectory = sDataBackPath
            End With
            If mOpenFD.ShowDialog() <> DialogResult.OK Then Exit Sub
            If DataSourceOpened Then
                If MessageBox.Show("当前数据源已经打开，确定要重新打开另一数据源吗？", "信息提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    ReOpenDataSource()
                Else
                    Exit Sub
                End If
            End If
            ' The current source has already been closed at this point, so a rejected file leaves
            ' no source open.
            If Not PubModel.JudgeVerTable(mOpenFD.FileName, "TemplateVer") Then Exit Sub

            '对比程序与账套的版本号
            Dim sNewVer As String = PubModel.getVerValue(mOpenFD.FileName)
            Dim sOldVer As String = PubModel.getVerValue(dbTFilePath)
            ' The versions are compared as exact strings, so any difference in text blocks the
            ' open.
            If sNewVer <> sOldVer Then
                MessageBox.Show("打开数据源失败；" & vbCrLf & vbCrLf & "程序与备份数据源版本不相同，请重新取数。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            '允许打开
            GLApp.ClosedConnection()
            If File.Exists(dbDesFilePath) Then File.Delete(dbDesFilePath)
            File.Copy(mOpenFD.FileName, dbDesFilePath, False)
            If Not WriteIni("OpenFilePath", mOpenFD.FileName, "") Then Exit Sub
            '检查数据密码------------------------------------
            CompactDatabase()
            ' Reads the stored password row. If a row exists and its decrypted value is not empty,
            ' the open-password dialog is shown. An empty decrypted value or no row skips the
            ' prompt.
            iTable = SelectRecord("select top 1 * from PwVal").Tables(0)
            If Not iTable Is Nothing Then
                If iTable.Rows.Count > 0 Then
                    Dim Crypto As clsEncrypt = New clsEncrypt(CStr(iTable.Rows(0)("PwKeys")))
                    If Not Crypto Is Nothing Then
                        Dim sData As String = Crypto.DecryptData(CStr(iTable.Rows(0)("PwValidate")))
                        If sData <> "" Then
                            pFrm = New FrmValPw
                            With pFrm
                                .labOpw.Visible = True                  '输入打开密码
                                .txtOpenPw.Visible = True
                                .labPw.Visible = False
                                .labPW2.Visible = False
                                .txtPassWord.Visible = False
                                .txtPW.Visible = False
                                .chkEmpty.Visible = False
                                .Size = New Size(327, 110)
                                .Text = "打开数据密码"
                                .txtOpenPw.Focus()
                            End With
                            ' Cancelling, or a wrong OPw, stops here. The working file has already
                            ' been replaced, but DataSourceOpened stays False, so the menus remain
                            ' in the closed state.
                            If pFrm.ShowDialog(Me) <> DialogResult.OK Then
                                DataSourceOpened = False
                                Exit Sub
                            End If
                            If OPw <> sData Then
                                ModSysAcc.Alert("密码错误！")
                                Exit Sub
                            End If
                        End If
                        Crypto = Nothing
                    End If
                End If
                iTable = Nothing
            End If
            ' The status panels are filled before the month check. FiltrateVouch(True) returns
            ' False when V_Vchdate has no rows or fails, and in that case the source is not marked
            ' open.
            OpenDataSource_SysAcctInfo()
            If Not FiltrateVouch(True) Then
                ModSysAcc.Alert("数据源无数据。")
                Exit Sub
            End If
            DataSourceOpened = True
            ChangeMenuState(MenuState.OpenDataSource)  '加载菜单
            ' g_SoftTag is refreshed from the opened database's own system parameter, replacing
            ' whatever value the last menu or event set.
            g_SoftTag = CInt(GLApp.glGetSysParam(SysParam.glSoftTag))             'tag只能获取一次，以确保任何时候不会获取到空值
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "15008", "打开数据源失败。", "")
        Finally
            mOpenFD = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Copies company, year, data-source name and date from the opened database into the status
    ''' panels. Failures are only logged, so the old captions may remain.
    ''' </summary>
    Private Sub OpenDataSource_SysAcctInfo()
        Try
            Me.CopmanyName.Text = GLApp.glGetSysParam(SysParam.glCompany)
            Me.AcctYear.Text = GLApp.glGetSysParam(SysParam.glYear)
            Me.DataSource.Text = GLApp.glGetSysParam(SysParam.glDataSourceName)
            Me.AcctDateTime.Text = GLApp.glGetSysParam(SysParam.glFDate)
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
        End Try
    End Sub
#End Region

    '凭证菜单加载设置
    Friend Sub VoucherPeriod_Prop(ByVal iPeriod_Prop As Period_Prop)
        ' Uses the same twelve keys as LoadMenuItem. m_Checked clears every month check, m_Visible
        ' hides every month, and any other value does nothing. Callers clear the checks before
        ' marking one month, and hide all months before FiltrateVouch reveals the months that have
        ' data.
        Dim sArray() As String = "Jan:Feb:Mar:Apr:May:Jun:Jul:Aug:Sep:Oct:Nov:Dec".Split(":"c)
        Dim j As Integer
        For j = 0 To sArray.Length - 1
            Select Case iPeriod_Prop
                Case Period_Prop.m_Checked  '取消所有会计月菜单的勾选状态
                    MenuItems.Item(sArray(j)).Checked = False
                Case Period_Prop.m_Visible  '设置所有会计月菜单不可见
                    MenuItems.Item(sArray(j)).Visible = False
            End Select

        Next j
    End Sub

    '维护凭证菜单
    Public Function FiltrateVouch(ByVal MenuVouch As Boolean) As Boolean
        ' Hides every month menu and disables every month toolbar button. When MenuVouch is True,
        ' it then reads V_Vchdate and enables only the periods that appear there. It returns False
        ' for an empty result, an error, or a missing MainUI (Exit Function gives False).
        ' frmMain_Load calls it before MainUI exists, so at startup it only hides the month menus.
        Dim iMon As String = "", J As Integer, pTab As DataTable
        Try
            '设置菜单
            VoucherPeriod_Prop(Period_Prop.m_Visible)
            If PubModel.MainUI Is Nothing Then Exit Function
            '设置工具按钮
            With PubModel.MainUI.eFVoucher
                .FJan.Enabled = False
                .FFeb.Enabled = False
                .FMar.Enabled = False
                .FApr.Enabled = False
                .FMay.Enabled = False
                .FJun.Enabled = False
                .FJul.Enabled = False
                .FAug.Enabled = False
                .FSep.Enabled = False
                .FOct.Enabled = False
                .FNov.Enabled = False
                .FDec.Enabled = False
            End With
            If MenuVouch Then
                pTab = SelectRecord("select * from V_Vchdate").Tables(0)
                If Not pTab Is Nothing Then
                    ' False is returned only when the query gives a table with no rows. A Nothing
                    ' table still falls through to return True.
                    If pTab.Rows.Count = 0 Then Return False
                    For J = 0 To pTab.Rows.Count - 1
                        ' The period is compared as text. For example, a value of 11 becomes "11"
                        ' and matches the November case. Values outside 1 to 12 match no case, and
                        ' a repeated period just sets the same items again.
                        iMon = CStr(pTab.Rows(J)("Period"))
                        Select Case iMon
                            Case CStr(1)
                                MenuItems.Item("Jan").Visible = True
                                PubModel.MainUI.eFVoucher.FJan.Enabled = True
                            Case CStr(2)
                                MenuItems.Item("Feb").Visible = True
                                PubModel.MainUI.eFVoucher.FFeb.Enabled = True
                            Case CStr(3)
                                MenuItems.Item("Mar").Visible = True
                                PubModel.MainUI.eFVoucher.FMar.Enabled = True
                            Case CStr(4)
                                MenuItems.Item("Apr").Visible = True
                                PubModel.MainUI.eFVoucher.FApr.Enabled = True
                            Case CStr(5)
                                MenuItems.Item("May").Visible = True
                                PubModel.MainUI.eFVoucher.FMay.Enabled = True
                            Case CStr(6)
                                MenuItems.Item("Jun").Visible = True
                                PubModel.MainUI.eFVoucher.FJun.Enabled = True
                            Case CStr(7)
                                MenuItems.Item("Jul").Visible = True
                                PubModel.MainUI.eFVoucher.FJul.Enabled = True
                            Case CStr(8)
                                MenuItems.Item("Aug").Visible = True
                                PubModel.MainUI.eFVoucher.FAug.Enabled = True
                            Case CStr(9)
                                MenuItems.Item("Sep").Visible = True
                                PubModel.MainUI.eFVoucher.FSep.Enabled = True
                            Case CStr(10)
                                MenuItems.Item("Oct").Visible = True
                                PubModel.MainUI.eFVoucher.FOct.Enabled = True
                            Case CStr(11)
                                MenuItems.Item("Nov").Visible = True           '更新十一月菜单是否可用
                                PubModel.MainUI.eFVoucher.FNov.Enabled = True
                            Case CStr(12)
                                MenuItems.Item("Dec").Visible = True            '更新十二月菜单是否可用
                                PubModel.MainUI.eFVoucher.FDec.Enabled = True
                        End Select
                    Next J
                    pTab = Nothing
                End If
            End If
            Return True
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "15010", "凭证菜单加载出错。", "")
            Return False
        End Try
    End Function

    '预加载事件
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Runs in a fixed order: the title with the version, month reset, user name, closed-state
        ' menus, then the creation of MainUI. The calls before MainUI exists rely on their own
        ' Nothing checks. After MainUI is created, its events are subscribed, it becomes an MDI
        ' child, it receives the status bar, and it is shown.
        Try
            ' Adds the executable file's major and minor version to the title. For example, major
            ' 3 and minor 2 give a title ending in "3.2".
            Me.Text = "通用查询平台 " & CStr(FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileMajorPart) & "." & CStr(FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileMinorPart)
            Call FiltrateVouch(False)
            sbUsers.Text = ReadIni("SelUserName", "")
            ChangeMenuState(MenuState.CloseDataSource)
            PubModel.MainUI = New frmMainUI
            AddHandler PubModel.MainUI.eGetData, AddressOf eGetData   '订阅事件
            ' Closing frmMainUI goes through frmMain_FormClosing, so closing that child asks to
            ' exit the whole program. If the user answers No, e.Cancel keeps the child open.
            AddHandler PubModel.MainUI.FormClosing, AddressOf Me.frmMain_FormClosing   '订阅窗体事件
            PubModel.MainUI.MdiParent = Me
            PubModel.MainUI.sbpMSG = Me.tbStatus
            PubModel.MainUI.Show()
            ' Paints a white bitmap the size of the form at load time and draws the image from
            ' main.dll near the bottom-right corner. For example, a 1024×768 form and a 200×100
            ' image put the image at (809, 584), which is 15 pixels from the right and 84 pixels
            ' above the bottom. Later resizing does not redraw it.
            Dim bmp As New Bitmap(Me.Width, Me.Height)
            Dim imgBK As Image
            Dim g As Graphics = Graphics.FromImage(bmp)
            g.FillRectangle(Brushes.White, 0, 0, bmp.Width, bmp.Height)
            ' Image.FromFile reads the file as an image whatever its extension, and the file must
            ' be in an image format Image can read.
            imgBK = Image.FromFile(PubModel.AppPath & "main.dll")

            g.DrawImage(imgBK, bmp.Width - imgBK.Width - 15, bmp.Height - imgBK.Height - 84, imgBK.Width, imgBK.Height)
            ' Disposing the loaded image releases the file that Image.FromFile keeps open. The
            ' bitmap itself is not disposed because it becomes the background image.
            imgBK.Dispose()
            g.Dispose()
            Me.BackgroundImage = bmp
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Handler for MainUI's eGetData. It does the same work as the data-source block of
    ''' MenuItems_Click. _guid must be numeric text for CInt, and _vid must contain an underscore
    ''' followed by the type code that CallGetDataBaseFrm switches on.
    ''' </summary>
    Private Sub eGetData(ByVal _name As String, _guid As String, _vid As String)
        Try
            g_SoftTag = CInt(_guid)
            g_SoftName = _name
            g_SoftNameID = _vid
            If Not CallGetDataBaseFrm() Then Exit Sub
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the closing of both this form and frmMainUI. The Static mExiting flag survives
    ''' between calls: after the user confirms, it is set and Me.Close raises FormClosing again, and
    ''' the guard then returns at once so the prompt is not shown a second time.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            Static mExiting As Boolean = False
            If mExiting Then Exit Sub
            ' Unlike the other confirmations in this form, the default button here is Yes.
            If MessageBox.Show("是否确认退出通用查询平台？", "信息提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                e.Cancel = True
                Exit Sub
            End If
            ' Each background worker in PubModel that has not stopped gets 10 ms to finish. If it
            ' is still alive, it is aborted and joined, so no worker is running when the temporary
            ' database files are deleted.
            If Not PubModel.thSubLdg Is Nothing Then
                If thSubLdg.ThreadState <> ThreadState.Stopped Then
                    Thread.Sleep(10)
                    If thSubLdg.IsAlive Then
                        thSubLdg.Abort()
                        thSubLdg.Join()
                    End If
                End If
            End If
            If Not PubModel.thItemGenLdg Is Nothing Then
                If thItemGenLdg.ThreadState <> ThreadState.Stopped Then
                    Thread.Sleep(10)
                    If thItemGenLdg.IsAlive Then
                        thItemGenLdg.Abort()
                        thItemGenLdg.Join()
                    End If
                End If
            End If
            If Not PubModel.thAcctBalLdg Is Nothing Then
                If thAcctBalLdg.ThreadState <> ThreadState.Stopped Then
                    Thread.Sleep(10)
                    If thAcctBalLdg.IsAlive Then
                        thAcctBalLdg.Abort()
                        thAcctBalLdg.Join()
                    End If
                End If
            End If
            If Not PubModel.thISubLdg Is Nothing Then
                If thISubLdg.ThreadState <> ThreadState.Stopped Then
                    Thread.Sleep(10)
                    If thISubLdg.IsAlive Then
                        thISubLdg.Abort()
                        thISubLdg.Join()
                    End If
                End If
            End If
            If Not PubModel.thGenLdg Is Nothing Then
                If thGenLdg.ThreadState <> ThreadState.Stopped Then
                    Thread.Sleep(10)
                    If thGenLdg.IsAlive Then
                        thGenLdg.Abort()
                        thGenLdg.Join()
                    End If
                End If
            End If
            If Not PubModel.thVchLdg Is Nothing Then
                If thVchLdg.ThreadState <> ThreadState.Stopped Then
                    Thread.Sleep(10)
                    If thVchLdg.IsAlive Then
                        thVchLdg.Abort()
                        thVchLdg.Join()
                    End If
                End If
            End If

            If Not PubModel.thMcl Is Nothing Then
                If thMcl.ThreadState <> ThreadState.Stopped Then
                    Thread.Sleep(10)
                    If thMcl.IsAlive Then
                        thMcl.Abort()
                        thMcl.Join()
                    End If
                End If
            End If

            mExiting = True
            ' The temporary files are deleted only after every worker has been stopped.
            DelTempDBFiles()
            GC.Collect()
            Me.Close()
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            PubModel.MsgShow(ex, "15011", "退出系统出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when the form has no MDI children. While a source is open, it resets the menus to
    ''' the main-window state, and On Error Resume Next ignores any failure.
    ''' </summary>
    Private Sub frmMain_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        On Error Resume Next
        If Me.MdiChildren.Length <> 0 Then Exit Sub
        If PubModel.DataSourceOpened Then ChangeMenuState(MenuState.MainFormActive)

    End Sub

End Class
