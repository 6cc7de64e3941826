' Shared helpers for the ledger-printing front end. The module holds the main MDI form, the flags
' behind the toolbar and adjacent-page options, and one cached ledger form per note type.
' getLdgForm hands those forms out, giving a form a fresh filter dialog each time it is not on
' screen. The remaining helpers cover page-entry arithmetic, DAO reads of template databases,
' compacting the data file, the status bar and a network check. On failure most helpers call
' WriteErrorLogs to append to Log.txt in the application folder, and some also open the MsgShow
' error dialog.
Option Explicit On 

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Microsoft.VisualBasic.Strings

Module PubModel

#Region "定义变量"
    Public MainUI As frmMainUI

    ''' <summary>
    ''' Main MDI window: the MDI parent of every form from getLdgForm, the owner of MsgShow dialogs
    ''' and the holder of the status bar and the "ToolBars" menu item.
    ''' </summary>
    Public gMainform As frmMain
    Public thSubLdg As Thread
    Public thItemGenLdg As Thread
    Public thAcctBalLdg As Thread
    Public thISubLdg As Thread
    Public thGenLdg As Thread
    Public thVchLdg As Thread
    Public thMcl As Thread
    ''' <summary>
    ''' Default caption for MsgShow when no title is given, and for the plain message boxes in this
    ''' module.
    ''' </summary>
    Friend Const msgTitle As String = "信息提示"
    Friend Const IconFile As String = "UnPrint.ico"

    Private mDataSourceOpened As Boolean
    Private mCheckedToolBar As Boolean

    ''' <summary>
    ''' Read by getPrevNextEntrys; when True, entry totals grow to allow for lines carried between
    ''' adjacent pages.
    ''' </summary>
    Private mCheckedPrevNext As Boolean

    ''' <summary>
    ''' One lazily created instance per ledger type, built and reused by getLdgForm. The three
    ''' frmSubLdg fields are told apart only by their NoteType and caption.
    ''' </summary>
    Private _GenForm As frmLdgGen
    Private _VoucherForm As frmldgVoucher
    Private _MCLForm As frmMCLdg
    Private _QtyForm As frmQtySLdg
    Private _SubForm As frmSubLdg
    Private _BankSub As frmSubLdg
    Private _CashSub As frmSubLdg
    Private _AcctBal As frmAcctBal
    Private _ItemGenForm As frmItemGen
    Private _ItemSubForm As frmItemSubLdg
    Private _CashForm As frmCashJnl
    Private _BankForm As frmBankJnl
    Private _AcctMBal As frmMAcctBal

#End Region

#Region "标准函数接口"
    ''' <summary>
    ''' Flips the flag and sets the note's ShowToolBar to the flag's old value, so after each call
    ''' the flag is the opposite of what was just set. The menu check mark then copies the new flag,
    ''' which means gMainform must already be assigned.
    ''' </summary>
    Public Sub ShowToolBars(ByVal note As NotePrint)
        If mCheckedToolBar Then
            note.ShowToolBar = True
            mCheckedToolBar = False
        Else
            note.ShowToolBar = False
            mCheckedToolBar = True
        End If
        gMainform.MenuItems("ToolBars").Checked = mCheckedToolBar
    End Sub

    ''' <summary>
    ''' Tested as a bit mask against the flags that InternetGetConnectedState writes back in
    ''' ConnectIneternet.
    ''' </summary>
    Const INTERNET_CONNECTION_OFFLINE As Integer = &H20 '连接失败时为真

    <DllImport("winInet.dll", EntryPoint:="InternetGetConnectedState")> _
    Public Function InternetGetConnectedState( _
                                              ByRef connectionDescription As Long, _
                                              ByVal reservedValue As Integer _
                                              ) As Boolean
    End Function

    <DllImport("User32.dll", EntryPoint:="SetForegroundWindow")> _
    Public Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

    '外部函数打印横向
    Friend DMORIENT_LANDSCAPE As Integer = &H2
    '外部函数打印纵向
    Friend DMORIENT_PORTRAIT As Integer = &H1

    ''' <summary>
    ''' Setting this directly changes only the flag ShowToolBars flips; neither the toolbar nor the
    ''' menu check mark is touched.
    ''' </summary>
    Public Property CheckedToolBar() As Boolean
        Get
            Return mCheckedToolBar
        End Get
        Set(ByVal Value As Boolean)
            mCheckedToolBar = Value
        End Set
    End Property

    Public Property DataSourceOpened() As Boolean
        Get
            Return mDataSourceOpened
        End Get
        Set(ByVal Value As Boolean)
            mDataSourceOpened = Value
        End Set
    End Property

    Public Property CheckedPrevNext() As Boolean
        Get
            Return mCheckedPrevNext
        End Get
        Set(ByVal Value As Boolean)
            mCheckedPrevNext = Value
        End Set
    End Property
    ''' <summary>
    ''' 获取系统的图标
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetIcon() As Icon
        Try
            ' Any failure to load the embedded icon is logged and turned into Nothing, so callers
            ' must allow for a missing icon.
            Return My.Resources.Resources.UnPrint
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return Nothing
        End Try
    End Function

    '设置状态栏的显示值
    Public Sub SetMsgString(ByVal strText As String)
        If gMainform Is Nothing Then Exit Sub
        ' An empty string shows the default ready text in the first status panel. IIf evaluates
        ' both branches, which is harmless here because both are plain strings.
        gMainform.tbStatus.Panels.Item(0).Text = CStr(IIf(strText = "", "就绪", strText))
    End Sub

    Private mAppPath As String = String.Empty
    ''' <summary>
    ''' Computed once, then served from mAppPath. Forward slashes become backslashes and a trailing
    ''' backslash is ensured, so "X/Y" becomes "X\Y\" and callers can append a file name directly.
    ''' </summary>
    Public Function AppPath() As String
        Try
            '应用程序的路径
            If mAppPath = String.Empty Then
                mAppPath = System.AppDomain.CurrentDomain.BaseDirectory
                mAppPath = Replace(mAppPath, "/", "\")
                mAppPath = CStr(IIf(Right(mAppPath, 1) = "\", mAppPath, mAppPath & "\"))
            End If
            AppPath = mAppPath
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Call MsgShow(ex, "01001", "文件路径错误！")
            AppPath = ""
        End Try
    End Function
    ''' <summary>
    ''' 获取行次的张数
    ''' </summary>
    ''' <param name="iEntryNo"></param>
    ''' <param name="mPerEntrys"></param>
    ''' <param name="mRcdNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getCounts(ByRef iEntryNo As Integer, ByRef mPerEntrys As Integer, ByRef mRcdNo As Integer) As Integer
        '获取张数
        Dim I As Integer
        Dim idafault As Integer
        If mRcdNo = 0 Then Return 0
        If (iEntryNo = mPerEntrys) Then Return iEntryNo - 1
        For I = 1 To mRcdNo - 1
            ' Example with mPerEntrys=10 and mRcdNo=3. For iEntryNo=15, only I=1 matches (12 <= 15
            ' < 22), giving 15-3 = 12. For iEntryNo=25, only I=2 matches (22 <= 25 < 42), giving
            ' 25-6+1 = 20.
            If (iEntryNo >= mPerEntrys * I + 2) And (iEntryNo < mPerEntrys * I * 2 + 2) Then
                '获得张数
                idafault = iEntryNo - 3 * I
                If (I > 1) Then
                    idafault = idafault + (I - 1)
                End If
            End If
        Next
        Return idafault
    End Function
    ''' <summary>
    ''' 相邻页面的位置数
    ''' </summary>
    ''' <param name="AllEntrys"></param>
    ''' <param name="PerEntrys"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '每个行次
    Public Function getPrevNextEntrys(ByVal AllEntrys As Long, ByVal PerEntrys As Integer) As Long
        Dim pageCount As Long = 0
        Dim remainEntrys As Long = 0
        Dim remainCount As Long = 0
        ' A zero count or zero page size returns 0 before any division, which keeps the integer
        ' divisions below safe.
        If (AllEntrys = 0) Or (PerEntrys = 0) Then Return 0
        '计算每页的行数
        If CheckedPrevNext And (AllEntrys > PerEntrys) Then
            '处理相邻两页的连续页码的情况
            'remainEntry表示到总共结束后列多少行
            'pageCount 页码的位置（与实际的张数差1）
            pageCount = AllEntrys \ PerEntrys
            ' Each full page adds two extra entries, plus the leftover entries of the last partial
            ' page. Example: 25 entries at 10 per page gives pageCount=2 and remainEntrys = 4+5 =
            ' 9.
            remainEntrys = pageCount * 2 + (AllEntrys Mod PerEntrys)
            ' The extra entries can themselves fill pages, which add two more each, so the fold
            ' repeats until the remainder fits on one page. Example: for 45 entries at 10 per
            ' page, 8+5 = 13 folds into 1 more page and 2+3 = 5, so the result is 5*10+5 = 55; for
            ' 25 entries the result is 2*10+9 = 29.
            While remainEntrys > PerEntrys
                remainCount = remainEntrys \ PerEntrys
                remainEntrys = remainCount * 2 + remainEntrys Mod PerEntrys
                pageCount += remainCount
            End While
            '下一页最后一个位置
            getPrevNextEntrys = CLng(pageCount * PerEntrys + remainEntrys)
        Else
            ' With the option off, or with everything on one page, the count is returned
            ' unchanged.
            getPrevNextEntrys = AllEntrys
        End If
    End Function
    ''' <summary>
    ''' 显示系统型错误信息
    ''' </summary>
    ''' <param name="ex"></param>
    ''' <param name="NO"></param>
    ''' <param name="title"></param>
    ''' <remarks></remarks>
    Public Sub MsgShow(ByRef ex As Exception, ByVal NO As String, Optional ByVal info As String = "", Optional ByVal title As String = "")
        Try
            Dim frm As frmMsg

            If (title = "") Then
                title = PubModel.msgTitle
            End If

            ' The dialog is modal and is owned by the main form when one exists, so it stays above
            ' it. Without a main form it opens unowned, which lets errors during startup still be
            ' shown.
            frm = New frmMsg(ex, NO, info, title)
            If (Not gMainform Is Nothing) Then
                frm.ShowDialog(gMainform)
            Else
                frm.ShowDialog()
            End If
            frm.Dispose()
            frm = Nothing
            ' The dialog is disposed, then a full collection and finalizer wait run before
            ' returning to the caller.
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()

        Catch ex1 As Exception
            ' If the custom dialog itself fails, the secondary error is shown in a plain message
            ' box instead and the original exception is not displayed.
            MessageBox.Show(ex1.ToString, PubModel.msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' 获取数据库连接
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getDAOConnDB(ByVal mFilePath As String) As dao.Database
        '用dao连接数据库
        On Error Resume Next
        ' Under On Error Resume Next any failing step is skipped silently, so db can stay Nothing.
        ' Both callers below test for Nothing before use.
        Dim db As dao.Database
        Dim _dbEngine As dao.DBEngine
        ' Engine settings come from ModSetVal: a workgroup system database plus a default user and
        ' password, which are applied before any database is opened.
        _dbEngine = New dao.DBEngine : _dbEngine.SystemDB = ModSetVal.dbSysTFilePath
        _dbEngine.DefaultUser = ModSetVal.TUserName
        _dbEngine.DefaultPassword = ModSetVal.TPassword
        Dim dbs As dao.Workspace
        ' Workspace 0 is the engine's default workspace, and it carries the credentials set above.
        dbs = _dbEngine.Workspaces(0)
        Dim errCount As Integer
        errCount = dbs.Errors.Count
        db = dbs.OpenDatabase(mFilePath)

        getDAOConnDB = db
    End Function

    ''' <summary>
    '''获取模版版本号
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getVerValue(ByVal mFilePath As String) As String
        Try
            Dim ConnDB As dao.Database
            getVerValue = String.Empty
            ConnDB = getDAOConnDB(mFilePath)
            If (ConnDB Is Nothing) Then Return ""
            ' Only the first row of TemplateVer is read. No connection, no rows or any exception
            ' all give an empty string, so an empty result cannot be told apart from a blank
            ' version value.
            Dim rsld As dao.Recordset = ConnDB.OpenRecordset("select top 1 * from TemplateVer")
            If Not rsld Is Nothing Then
                If (rsld.RecordCount = 0) Then
                    rsld.Close()
                    ConnDB.Close()
                    Return ""
                End If
                ' The TVer field of that row is taken as the version string. Recordset and
                ' database are closed on every path that opens them without throwing.
                getVerValue = CStr(rsld.Fields("TVer").Value)
                rsld.Close()
                ConnDB.Close()
            End If
            Return getVerValue
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 判断是否存在指定的表
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function JudgeVerTable(ByVal mFilePath As String, ByVal mctable As String) As Boolean
        Try
            Dim ConnDB As dao.Database
            ConnDB = getDAOConnDB(mFilePath)
            If (ConnDB Is Nothing) Then Return False
            ' Access lists its objects in MSysObjects; Type=1 with Flags=0 selects ordinary local
            ' tables. Single quotes in the name are doubled so the name stays one SQL literal.
            Dim rsld As dao.Recordset = ConnDB.OpenRecordset("SELECT Name FROM MSysObjects where Flags=0 and Type=1 and Name='" & Replace(mctable, "'", "''") & "'")
            If Not rsld Is Nothing Then
                If (rsld.RecordCount = 0) Then
                    rsld.Close()
                    ConnDB.Close()
                    Return False
                End If
                rsld.Close()
                ConnDB.Close()
            End If
            ' Reached when the table was found, and also when OpenRecordset returned Nothing.
            Return True
        Catch ex As Exception
            ' After logging, the function ends without a Return, so it yields the Boolean default
            ' False.
            WriteErrorLogs(ex.ToString)
        End Try
    End Function

    Public Function LabelValue(ByRef strLab As String) As String
        Dim strRight As String = String.Empty
        Dim iLen As Integer
        ' Returns the text after the first full-width colon if there is one, otherwise after the
        ' first ASCII colon, otherwise an empty string. The full-width colon wins even when it
        ' comes later: "a:b：c" gives "c", and "Name:Abc" gives "Abc".
        iLen = InStr(strLab, "：")
        If iLen > 0 Then
            strRight = Mid(strLab, iLen + 1)
        Else
            iLen = InStr(strLab, ":")
            If iLen > 0 Then
                strRight = Mid(strLab, iLen + 1)
            End If
        End If
        LabelValue = strRight
    End Function

    Public Function getLdgForm(ByVal type As eNoteType, Optional ByVal VchAddInfo As String = "") As frmCommon
        ' Each case creates its form once and reuses it afterwards. Whenever the form is hidden it
        ' gets a new filter dialog, so filter state from an earlier session is not reused.
        ' MdiParent is set again on every call. On the very first call both branches run: the
        ' freshly built form is not yet visible, so the dialog given to its constructor is
        ' replaced immediately.
        Select Case type
            Case eNoteType.Voucher
                If (_VoucherForm Is Nothing) Then
                    Dim vchFilter As FrmFindVch = New FrmFindVch
                    _VoucherForm = New frmldgVoucher(vchFilter, VchAddInfo)
                End If
                ' Voucher, general ledger and the three frmSubLdg cases dispose the old filter
                ' dialog before assigning the new one.
                If Not _VoucherForm.Visible Then
                    _VoucherForm.VchFilterTemp.Dispose()
                    _VoucherForm.VchFilterTemp = Nothing

                    Dim vchFilter As FrmFindVch = New FrmFindVch
                    _VoucherForm.VchFilterTemp = vchFilter
                End If
                _VoucherForm.MdiParent = gMainform
                getLdgForm = _VoucherForm
            Case eNoteType.GenLdg
                If (_GenForm Is Nothing) Then
                    Dim glf As FrmGLFilter = New FrmGLFilter
                    _GenForm = New frmLdgGen(glf)
                End If
                If Not _GenForm.Visible Then
                    _GenForm.GlFltTemp.Dispose()
                    _GenForm.GlFltTemp = Nothing

                    Dim glf As FrmGLFilter = New FrmGLFilter
                    _GenForm.GlFltTemp = glf
                End If
                _GenForm.MdiParent = gMainform
                getLdgForm = _GenForm
            Case eNoteType.SubLdg
                ' Subsidiary ledger, bank journal and cash journal share the frmSubLdg class. The
                ' title string is given to both the filter dialog and the form caption, and
                ' NoteType is what tells the three instances apart.
                Dim subfilterName As String = "明细分类账"
                If (_SubForm Is Nothing) Then
                    Dim sf As dlgSLFilter = New dlgSLFilter(subfilterName)

                    _SubForm = New frmSubLdg(sf)
                    _SubForm.NoteType = eNoteType.SubLdg
                    _SubForm.Text = subfilterName
                End If
                If Not _SubForm.Visible Then
                    _SubForm.SlFilterTemp.Dispose()
                    _SubForm.SlFilterTemp = Nothing

                    Dim sf As dlgSLFilter = New dlgSLFilter(subfilterName)
                    _SubForm.SlFilterTemp = sf
                End If
                _SubForm.MdiParent = gMainform
                getLdgForm = _SubForm
            Case eNoteType.BankJournal
                Dim subfilterName As String = "银行存款日记账"
                If (_BankSub Is Nothing) Then
                    Dim sf As dlgSLFilter = New dlgSLFilter(subfilterName)

                    _BankSub = New frmSubLdg(sf)
                    _BankSub.NoteType = eNoteType.BankJournal
                    _BankSub.Text = subfilterName
                End If
                If Not _BankSub.Visible Then
                    _BankSub.SlFilterTemp.Dispose()
                    _BankSub.SlFilterTemp = Nothing

                    Dim sf As dlgSLFilter = New dlgSLFilter(subfilterName)
                    _BankSub.SlFilterTemp = sf
                End If
                _BankSub.MdiParent = gMainform
                getLdgForm = _BankSub
            Case eNoteType.CashJournal
                Dim subfilterName As String = "现金日记账"
                If (_CashSub Is Nothing) Then
                    Dim sf As dlgSLFilter = New dlgSLFilter(subfilterName)
                    _CashSub = New frmSubLdg(sf)
                    _CashSub.NoteType = eNoteType.CashJournal
                    _CashSub.Text = subfilterName
                End If
                If Not _CashSub.Visible Then
                    _CashSub.SlFilterTemp.Dispose()
                    _CashSub.SlFilterTemp = Nothing

                    Dim sf As dlgSLFilter = New dlgSLFilter(subfilterName)
                    _CashSub.SlFilterTemp = sf
                End If
                _CashSub.MdiParent = gMainform
                getLdgForm = _CashSub
            Case eNoteType.QtySubLdg
                If (_QtyForm Is Nothing) Then
                    Dim qtyfilter As dlgQSLFilter = New dlgQSLFilter()
                    _QtyForm = New frmQtySLdg(qtyfilter)
                End If
                ' Quantity, balance, multi-column and item cases swap in a new dialog through
                ' their own property. Unlike the cases above, no Dispose call is made here.
                If Not _QtyForm.Visible Then
                    Dim qtyfilter As dlgQSLFilter = New dlgQSLFilter()
                    _QtyForm.QSlFilterTemp = qtyfilter
                End If
                _QtyForm.MdiParent = gMainform
                getLdgForm = _QtyForm
            Case eNoteType.AcctBal
                If (_AcctBal Is Nothing) Then
                    Dim abf As dlgAcctBalFilter = New dlgAcctBalFilter()
                    _AcctBal = New frmAcctBal(abf)
                End If
                If Not _AcctBal.Visible Then
                    Dim abf As dlgAcctBalFilter = New dlgAcctBalFilter()
                    _AcctBal.AcctBalFltTemp = abf
                End If
                _AcctBal.MdiParent = gMainform
                getLdgForm = _AcctBal
            Case eNoteType.AcctMdbBal
                If (_AcctMBal Is Nothing) Then
                    Dim mabf As dlgMActBalFilter = New dlgMActBalFilter()
                    _AcctMBal = New frmMAcctBal(mabf)
                End If
                If Not _AcctMBal.Visible Then
                    Dim mabf As dlgMActBalFilter = New dlgMActBalFilter()
                    _AcctMBal.AcctBalFltTemp = mabf
                End If
                _AcctMBal.MdiParent = gMainform
                getLdgForm = _AcctMBal
            Case eNoteType.MCLdg
                If (_MCLForm Is Nothing) Then
                    Dim mclFilter As dlgMCFilter = New dlgMCFilter()
                    _MCLForm = New frmMCLdg(mclFilter)
                End If
                If Not _MCLForm.Visible Then
                    Dim mclFilter As dlgMCFilter = New dlgMCFilter()
                    _MCLForm.MCFilterTemp = mclFilter
                End If
                _MCLForm.MdiParent = gMainform
                getLdgForm = _MCLForm
            Case eNoteType.ItemGenLdg
                If (_ItemGenForm Is Nothing) Then
                    Dim iglfilter As dlgItemGenFilter = New dlgItemGenFilter()
                    _ItemGenForm = New frmItemGen(iglfilter)
                End If
                If Not _ItemGenForm.Visible Then
                    Dim iglfilter As dlgItemGenFilter = New dlgItemGenFilter()
                    _ItemGenForm.ItemGlFltTemp = iglfilter
                End If
                _ItemGenForm.MdiParent = gMainform
                getLdgForm = _ItemGenForm
            Case eNoteType.ItemSubLdg
                If (_ItemSubForm Is Nothing) Then
                    Dim iglfilter As dlgItemSLFilter = New dlgItemSLFilter()
                    _ItemSubForm = New frmItemSubLdg(iglfilter)
                End If
                If Not _ItemSubForm.Visible Then
                    Dim iglfilter As dlgItemSLFilter = New dlgItemSLFilter()
                    _ItemSubForm.ItemSubFtTemp = iglfilter
                End If
                _ItemSubForm.MdiParent = gMainform
                getLdgForm = _ItemSubForm
            Case eNoteType.CashJnl
                Dim subfilterName As String = "现金日记账"
                ' brc stays Nothing when the form already exists and is visible. In that case no
                ' new dialog is made and the NoteType assignment below is skipped.
                Dim brc As dlgBClFilter = Nothing
                If (_CashForm Is Nothing) Then
                    brc = New dlgBClFilter(subfilterName)
                    _CashForm = New frmCashJnl(brc)
                End If
                If Not _CashForm.Visible Then
                    brc = New dlgBClFilter(subfilterName)
                    _CashForm.CJnlFltTemp = brc
                End If
                ' The note type is set on the filter dialog rather than on the form; the cash and
                ' bank variants share the dlgBClFilter class.
                If (brc IsNot Nothing) Then
                    brc.NoteType = eNoteType.CashJnl
                End If
                _CashForm.MdiParent = gMainform
                getLdgForm = _CashForm
            Case eNoteType.BankJnl
                Dim subfilterName As String = "银行存款日记账"
                Dim brc As dlgBClFilter = Nothing
                If (_BankForm Is Nothing) Then
                    brc = New dlgBClFilter(subfilterName)
                    _BankForm = New frmBankJnl(brc)
                End If
                If Not _BankForm.Visible Then
                    brc = New dlgBClFilter(subfilterName)
                    _BankForm.CJnlFltTemp = brc
                End If
                If (brc IsNot Nothing) Then
                    brc.NoteType = eNoteType.BankJnl
                End If
                _BankForm.MdiParent = gMainform
                getLdgForm = _BankForm
            Case Else
                ' Any other note type gets no form, so callers must check for Nothing.
                Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' 获取资源图片
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Enum ImgName
        Start = 0
        About = 1
        Start_LD = 10
        About_LD = 11
    End Enum
    Public Function GetImgSource(ByVal SrcName As ImgName) As Image
        ' Being Static, the resource manager is built on the first call only and shared by later
        ' calls. It reads the "UnPrint.Image" resources embedded in this assembly.
        Static res As Resources.ResourceManager = New Resources.ResourceManager("UnPrint.Image", Reflection.Assembly.GetExecutingAssembly())
        Try
            Dim strImg As String = ""
            Select Case SrcName
                Case ImgName.Start
                    strImg = "Start"
                Case ImgName.Start_LD
                    strImg = "Start_LD"
                Case ImgName.About
                    strImg = "About"
                Case ImgName.About_LD
                    strImg = "About_LD"
            End Select
            ' The enum's numeric values play no part in the lookup; only the mapped name is used
            ' as the resource key.
            Return CType(res.GetObject(strImg), Image)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "00001", "加载图片资源出错！")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' 压缩数据库
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CompactDatabase() As Boolean
        Try
            Dim strPSFile As String
            Dim args As Object()
            Dim objJro As Object
            Dim FILE_NEW_TEMP As String
            ' A missing data file is reported to the user and stops the compaction before any
            ' connection is closed.
            If System.IO.File.Exists(dbDesFilePath) = False Then
                MessageBox.Show("指定的文件不存在！", msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            '关闭正在使用的数据库
            If (Not oOlecon Is Nothing) Then
                If Not oOlecon.State = ConnectionState.Closed Then oOlecon.Close()
            End If
            ' {0} is filled in twice, once with the source path and once with the destination
            ' path. The same workgroup file and credentials are used for both connection strings.
            strPSFile = "Provider=Microsoft.Jet.OLEDB.4.0;" + "Data Source={0};" + "Jet OLEDB:System Database=" + dbSysTFilePath + ";" + _
            "User ID=" + TUserName + ";" + _
            "Password=" + TPassword + ";"
            ' GetTempFileName creates an empty file. It is deleted and renamed to .mdb so the
            ' compacted copy can be written to a path where no file exists yet.
            Dim tmpFileName As String = System.IO.Path.GetTempFileName
            System.IO.File.Delete(tmpFileName)
            FILE_NEW_TEMP = tmpFileName.Replace(".tmp", ".mdb")

            args = New Object() {String.Format(strPSFile, dbDesFilePath), String.Format(strPSFile, FILE_NEW_TEMP)}
            ' JRO is created late-bound from its ProgID, and CompactDatabase is called through
            ' reflection with the two connection strings as arguments.
            objJro = Activator.CreateInstance(Type.GetTypeFromProgID("JRO.JetEngine"))
            objJro.GetType.InvokeMember("CompactDatabase", System.Reflection.BindingFlags.InvokeMethod, Nothing, objJro, args)
            '删掉原文件并重命名临时的数据文件：
            System.IO.File.Delete(dbDesFilePath)
            System.IO.File.Move(FILE_NEW_TEMP, dbDesFilePath)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objJro)
            objJro = Nothing

            '重新打开数据库连接
            Call GLApp.getConnection()
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 写log文件
    ''' </summary>
    ''' <param name="_ex"></param>
    ''' <remarks></remarks>
    Sub WriteErrorLogs(ByVal _ex As String)
        Try
            Dim _err As String
            Dim filepath As String
            Dim fs As FileStream
            ' Each entry is a timestamp line, the message, then a blank line.
            _err = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + Environment.NewLine
            _err = _err + _ex + Environment.NewLine
            _err = _err + Environment.NewLine
            filepath = AppPath() + "Log.txt"

            ' An existing Log.txt is appended to; otherwise it is created first. Failures of the
            ' logger itself only go to debug output, so logging never raises.
            If System.IO.File.Exists(filepath) Then
                File.AppendAllText(filepath, _err)
            Else
                fs = File.Create(filepath)
                fs.Close()
                File.WriteAllText(filepath, _err)
            End If

        Catch ex1 As Exception
            Debug.WriteLine(ex1.ToString)
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' 连接失败时为false
    ''' </summary>
    ''' <param name="_showMessagebox">是否显示消息框</param>
    ''' <returns>连接失败时为False</returns>
    Public Function ConnectIneternet(Optional ByVal _showMessagebox As Boolean = True) As Boolean
        Try
            Dim isConnect As Long = 0
            ' False when the call itself reports no connection; isConnect receives the connection
            ' flags.
            If Not InternetGetConnectedState(isConnect, 0) Then
                If _showMessagebox Then
                    MessageBox.Show("连接失败啦！请检查网络连接状态。", msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                Return False
            Else
                ' Even when the call succeeds, the offline bit counts as a failure and produces
                ' the same message and the same False result.
                If (isConnect And INTERNET_CONNECTION_OFFLINE) = INTERNET_CONNECTION_OFFLINE Then
                    If _showMessagebox Then
                        MessageBox.Show("连接失败啦！请检查网络连接状态。", msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    Return False
                Else
                    Return True
                End If
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "44003")
            Return False
        End Try
    End Function
#End Region
End Module
