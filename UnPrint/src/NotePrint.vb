' Hosts an embedded note-printing control named Note plus a toolbar, and prints host-supplied
' records onto a template chosen by note type. Setting NoteType or calling RefreshNDF loads the
' template and checks its printer, and ButtonClick drives print, preview, settings and design.
' Before printing or previewing, getRegStatus recomputes blnRegisted from the licence read at
' construction and the host's date range; SetRecordCount then reloads the template, applies its
' stored settings and asks the host for record and entry counts. Note's QueryData events are
' answered first by QueryCommonData and then by the host through the QueryData event, with
' placeholder text replacing some fields when blnRegisted is False. Navigation and other toolbar
' buttons are only forwarded to the host through BottonClick.
Imports System.IO
Imports System.Management
Imports AxNOTELib
Imports NOTELib

Public Class NotePrint
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The four actions that ButtonClick dispatches; toolbar buttons whose Tag carries the same
    ''' name are routed onto them.
    ''' </summary>
    Public Enum MenuValue
        Print
        PrintView
        PrintSet
        Design
    End Enum

    ''' <summary>
    ''' Selects which template getNoteTypeFile returns and which placeholder branch Note_QueryData
    ''' uses; it defaults to Voucher.
    ''' </summary>
    Private mNoteType As eNoteType = eNoteType.Voucher
    ''' <summary>
    ''' Becomes True as soon as any installed printer is enumerated and is never set back to False
    ''' in this class.
    ''' </summary>
    Private mHasPrinter As Boolean = False
    ''' <summary>
    ''' Id of the template row read last; it is compared in RefreshNDF and CallFrmPrintSet, filters
    ''' the settings in UseNotePrint and is handed to DesignNDF. It stays 0 until a template row has
    ''' been read.
    ''' </summary>
    Private mFFileID As Long = 0
    ''' <summary>
    ''' Recomputed by getRegStatus before each print or preview; while False, field values are
    ''' swapped for placeholder text.
    ''' </summary>
    Private blnRegisted As Boolean = False
    ''' <summary>
    ''' Full path of the loaded template; every SaveBinary call writes back to this path.
    ''' </summary>
    Private ndfFile As String

    Public Event BottonClick(ByVal btn As ButtonValue)
    ''' <summary>
    ''' The host fills rCounts with one entry count per record. The array is ByRef, so the host may
    ''' replace it with one of any length.
    ''' </summary>
    Public Event QueryRecordCounts(ByRef rCounts() As Long, ByVal PerEntrys As Integer)
    ''' <summary>
    ''' nRcdNo carries Note.PrintInfo("NotesInRcd") for the record being printed.
    ''' </summary>
    Public Event QueryData(ByVal szKey As String, ByVal nRecordNo As Long, ByVal nEntryNo As Long, ByRef szText As String, ByVal nRcdNo As Integer)
    ''' <summary>
    ''' The host reports the date span of the data; getRegStatus compares its end date with the
    ''' licence end date.
    ''' </summary>
    Public Event QueryDate(ByRef BeginDate As Date, ByRef EndDate As Date)

    ''' <summary>
    ''' Read once in the constructor and never reread, so a changed licence file is only seen by a
    ''' new instance.
    ''' </summary>
    Dim lic As LicInfo


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        lic = ReadLicFile()
    End Sub

#Region "控制属性"

    ''' <summary>
    ''' Shows or hides the separator and all four navigation buttons together; the getter reports
    ''' only the separator.
    ''' </summary>
    Public Property ShowDirection() As Boolean
        Get
            Return tbbSep.Visible
        End Get
        Set(ByVal Value As Boolean)
            tbbSep.Visible = Value
            tbbFirst.Visible = Value
            tbbPre.Visible = Value
            tbbNext.Visible = Value
            tbbLast.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' ShowFirst through ShowLast toggle Enabled, not Visible, so hidden buttons stay hidden
    ''' whatever these hold.
    ''' </summary>
    Public Property ShowFirst() As Boolean
        Get
            Return tbbFirst.Enabled
        End Get
        Set(ByVal Value As Boolean)
            tbbFirst.Enabled = Value
        End Set
    End Property

    Public Property ShowPre() As Boolean
        Get
            Return tbbPre.Enabled
        End Get
        Set(ByVal Value As Boolean)
            tbbPre.Enabled = Value
        End Set
    End Property

    Public Property ShowNext() As Boolean
        Get
            Return tbbNext.Enabled
        End Get
        Set(ByVal Value As Boolean)
            tbbNext.Enabled = Value
        End Set
    End Property
    Public Property ShowLast() As Boolean
        Get
            Return tbbLast.Enabled
        End Get
        Set(ByVal Value As Boolean)
            tbbLast.Enabled = Value
        End Set
    End Property

    Public Property ShowTreeBtn() As Boolean
        Get
            Return tbbShowTree.Visible
        End Get
        Set(ByVal Value As Boolean)
            tbbShowTree.Visible = Value
        End Set
    End Property

    Public Property ShowToolBar() As Boolean
        Get
            Return toolbar.Visible
        End Get
        Set(ByVal Value As Boolean)
            toolbar.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the button caption rather than its tooltip, unlike the four tip properties below.
    ''' </summary>
    Public WriteOnly Property TreeBtnTip() As String
        Set(ByVal Value As String)
            tbbShowTree.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the last two characters of the current tooltip with Value: "ABCD" with "XY" becomes
    ''' "ABXY". A Value longer than two characters is partly kept by the next call, and the existing
    ''' tooltip must have at least two characters.
    ''' </summary>
    Public WriteOnly Property FirstBtnTip() As String
        Set(ByVal Value As String)
            tbbFirst.ToolTipText = Microsoft.VisualBasic.Left(tbbFirst.ToolTipText, Len(tbbFirst.ToolTipText) - 2) & Value
        End Set
    End Property

    Public WriteOnly Property PreBtnTip() As String
        Set(ByVal Value As String)
            tbbPre.ToolTipText = Microsoft.VisualBasic.Left(tbbPre.ToolTipText, Len(tbbPre.ToolTipText) - 2) & Value
        End Set
    End Property

    Public WriteOnly Property NextBtnTip() As String
        Set(ByVal Value As String)
            tbbNext.ToolTipText = Microsoft.VisualBasic.Left(tbbNext.ToolTipText, Len(tbbNext.ToolTipText) - 2) & Value
        End Set
    End Property

    Public WriteOnly Property LastBtnTip() As String
        Set(ByVal Value As String)
            tbbLast.ToolTipText = Microsoft.VisualBasic.Left(tbbLast.ToolTipText, Len(tbbLast.ToolTipText) - 2) & Value
        End Set
    End Property
#End Region

#Region "Private Sub"
    ''' <summary>
    ''' Reads the template row for the type, shows its name and offsets, loads the file into Note
    ''' and checks the template's printer. Each failure shows a message and returns early, keeping
    ''' whatever Note held before. mFFileID is assigned before the file checks, so it changes even
    ''' when loading stops.
    ''' </summary>
    Private Sub LoadNoteInfo(ByVal type As eNoteType)
        '加载版式

        Try
            Dim row As DataRow = getNoteTypeFile(type)
            If (row Is Nothing) Then
                MessageBox.Show("无法读取模板信息，请检查套打设置。", "信息提示")
                Return
            End If
            '套打文件信息
            mFFileID = CType(row("FFileID"), Long)
            ' With name "N", FAdjustX 2 and FAdjustY -1 the label reads "N X:2 Y:-1"; system
            ' templates also get " W×Hmm" from FWidth and FHeight.
            Dim strPagenInfo As String = row("FNoteName") & " X:" & row("FAdjustX") & " Y:" & row("FAdjustY")
            If (CType(row("FIsSystem"), Boolean)) Then
                strPagenInfo &= " " & row("FWidth") & "×" & row("FHeight") & "mm"
            End If
            labPage.Text = strPagenInfo

            '载入套打文件
            ndfFile = CheckNoteFilePath(CType(row("FFileName"), String))
            If Not File.Exists(ndfFile) Then
                MessageBox.Show("文件" & row("FFileName") & "丢失，请恢复此文件。", "信息提示")
                Return
            End If
            ' A LoadFile result of zero or less counts as failure.
            If (Note.LoadFile(ndfFile) <= 0) Then
                MessageBox.Show("载入模板失败。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            Dim printer As String = Note.NotePrinterName

            '枚举已安装打印机
            Dim strPrinter As String
            Dim findPrint As Boolean = False '是否已安装打印机
            ' mHasPrinter is set on the first printer seen; the loop stops early only on an exact
            ' name match with the template's printer.
            For Each strPrinter In Printing.PrinterSettings.InstalledPrinters
                mHasPrinter = True
                If printer = strPrinter Then
                    findPrint = True
                    Exit For
                End If
            Next
            ' Even with no printers installed, the label still shows the printer name stored in
            ' the template.
            If Not mHasPrinter Then
                labPrint.Text = printer
                MessageBox.Show("您尚未安装打印机，请安装打印机之后再使用本软件。", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            Else
                '已安装打印机
                If findPrint Then
                    labPrint.Text = printer
                    Return
                Else
                    Dim dg As DialogResult = MessageBox.Show("打印机设置出错，是否恢复为默认打印机？", "信息提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If dg = Windows.Forms.DialogResult.No Then
                        Return
                    End If
                    '恢复为默认打印机
                    Dim default_printer As New Printing.PrintDocument
                    Note.NotePrinterName = default_printer.PrinterSettings.PrinterName
                    '保存套打文件
                    Note.SaveBinary(ndfFile)
                    default_printer = Nothing
                End If
            End If

        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString())

            PubModel.MsgShow(ex, "22020", "读取套打模板信息失败。", "")

        End Try
    End Sub

    ''' <summary>
    ''' Right-aligns both message labels 10 pixels from pnlLeft's right edge; a panel width of 400
    ''' and a label width of 120 give Left 270. Errors are skipped so a failed placement leaves the
    ''' label where it was.
    ''' </summary>
    Private Sub RefreshLocation()
        On Error Resume Next
        labMSG1.Left = pnlLeft.Width - labMSG1.Width - 10
        labMSG2.Left = pnlLeft.Width - labMSG2.Width - 10
    End Sub

    ''' <summary>
    ''' Applies the stored print settings for mFFileID to Note: first-layer visibility, origin
    ''' offsets, sequence offset, the table adjustment file and the previous/next flag. It must run
    ''' after LoadNoteInfo so that the settings act on the freshly loaded template.
    ''' </summary>
    Private Sub UseNotePrint()
        '套打设置
        '套打文件设置
        Try
            Dim NotePrintSetInfo As DataTable
            NotePrintSetInfo = getNDFFiles()
            If NotePrintSetInfo Is Nothing Then Exit Sub

            Dim rows() As DataRow = NotePrintSetInfo.Select("FFileID=" & mFFileID)
            If rows Is Nothing Then Exit Sub
            If rows.Length = 0 Then Exit Sub
            Dim idjX As Integer
            Dim idjY As Integer
            Dim sPiV As String
            ' Layer 1 is selected so that the following PartProp call acts on it; 0 hides it from
            ' printing and -1 (True) prints it.
            Note.SelectPart("Layer", 1)
            If rows(0)("FPrintFirstLayer") = 0 Then
                Note.PartProp("PrintVisible") = 0
            Else
                Note.PartProp("PrintVisible") = -1
            End If
            '计算当前打印机实际调整
            Dim rsPrinter As DataTable = getPrinterAdjust(Note.NotePrinterName)
            If rsPrinter IsNot Nothing AndAlso rsPrinter.Rows.Count > 0 Then
                ' Only a printer table with at least one row supplies the adjustment.
                idjX = VIsDBNulls(rsPrinter.Rows(0)("FAdjustX"), 1)
                idjY = VIsDBNulls(rsPrinter.Rows(0)("FAdjustY"), 1)
                '关闭记录集
                rsPrinter = Nothing
            End If
            ' The origin is the printer adjustment minus the file adjustment. A file FAdjustX of 3
            ' and a printer FAdjustX of 5 give StartX 2, and with no printer row idjX stays 0,
            ' giving -3.
            Note.StartX = 0 - VIsDBNulls(rows(0)("FAdjustX"), 1) + idjX
            Note.StartY = 0 - VIsDBNulls(rows(0)("FAdjustY"), 1) + idjY

            '该值用于设置被打印的套打纸的偏移量
            sPiV = VIsDBNulls(rows(0)("FInsPrintAdj"), 0)
            If Len(sPiV) > 0 Then
                Dim sParts() As String
                sParts = Split(sPiV, ",")
                Note.SetSequencePrintOffset(sParts(0), sParts(1))
            Else
                Note.SetSequencePrintOffset(0, 0)
            End If
            '该值用于设置表格的调整值
            sPiV = VIsDBNulls(rows(0)("FTableAdj"), 0)
            If Len(sPiV) > 0 Then
                Dim sParts() As String
                sParts = Split(sPiV, ",")
                setAdjustPrint(sParts(0), sParts(1))
            Else
                setAdjustPrint("", "")
            End If

            '设置继续打印
            Dim sql As String
            ' FPrevNext of this note type is copied to CheckedPrevNext; a missing or empty result
            ' leaves CheckedPrevNext unchanged.
            sql = "Select * From t_NoteType Where FNoteTypeID=" & rows(0)("FNoteTypeID") & ""

            Dim rsNull As DataTable = getNDFInfo(sql)
            If rsNull Is Nothing Then Exit Sub
            If rsNull.Rows.Count = 0 Then Exit Sub
            CheckedPrevNext = CType(rsNull.Rows(0)("FPrevNext"), Boolean)
            '关闭记录集
            rsNull = Nothing

        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString())

            PubModel.MsgShow(ex, "22022", "应用套打设置出错。", "")


        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the table adjustment file in a fixed folder under CommonProgramFiles. Any existing
    ''' file is always deleted first, and a new one is written only when both values are non-blank,
    ''' e.g. "[KDNote]", "TblVH=2", "TblVH_M=3". Errors are only logged, so the caller continues
    ''' either way.
    ''' </summary>
    Private Sub setAdjustPrint(ByRef vHopeValue As String, ByRef vFactValue As String)


        Try

            Const strBaseFile As String = "KDPrtA.ini" '基础文件
            Dim strPath As String
            strPath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) & "\kingdee\" & strBaseFile '默认目录

            '检查默认目录是否存在基础文件,存在则删除它
            If Dir$(strPath) <> "" Then
                Kill(strPath)
            End If

            '设置默认访问权限
            If Len(Trim(vHopeValue)) > 0 And Len(Trim(vFactValue)) > 0 Then
                '创建文件
                Dim fs As FileStream
                ' File.Create makes an empty file and is closed at once; AppendText then writes
                ' the whole text, and WriteLine adds a trailing line break.
                fs = File.Create(strPath)

                Dim strArr As String
                strArr = "[KDNote]" & vbCrLf
                strArr = strArr & "TblVH=" & vHopeValue & vbCrLf
                strArr = strArr & "TblVH_M=" & vFactValue
                '关闭文件流
                fs.Close()
                fs = Nothing

                '写入数据
                Dim sw As StreamWriter
                sw = System.IO.File.AppendText(strPath)
                sw.WriteLine(strArr)
                sw.Flush()
                sw.Close()
                sw = Nothing

            End If

        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Opens the settings dialog seeded with the current orientation and printer. On OK, if another
    ''' file was chosen, the template is reloaded first, so the printer and orientation are saved
    ''' into whatever file that reload resolves. A final reload refreshes the labels and repeats the
    ''' printer check.
    ''' </summary>
    Private Sub CallFrmPrintSet()
        '调用套打设置窗口
        Dim dlg As dlgPrintSet

        Try
            dlg = New dlgPrintSet(mNoteType)
            dlg.NewOrient = Note.NotePrintOrientation
            dlg.NewPrinterName = Note.NotePrinterName

            If dlg.ShowDialog(PubModel.gMainform.MdiParent) = DialogResult.OK Then
                ' SelectedValue is compared loosely with the Long id, so a numeric value equal to
                ' mFFileID counts as unchanged.
                If mFFileID <> dlg.cbxNDFs.SelectedValue Then
                    LoadNoteInfo(mNoteType)
                End If
                Note.NotePrinterName = dlg.NewPrinterName
                Note.NotePrintOrientation = dlg.NewOrient
                Note.SaveBinary(ndfFile)

                LoadNoteInfo(mNoteType)
            End If
            dlg = Nothing
        Catch ex As Exception

            PubModel.WriteErrorLogs(ex.ToString())

            PubModel.MsgShow(ex, "22021", "应用套打设置时出现错误。", "")

        End Try

    End Sub
    ''' <summary>
    ''' Every print or preview reloads the template and its settings and then asks the host for
    ''' counts.
    ''' </summary>
    Private Sub SetRecordCount()
        '设置记录、分录数
        Try
            ' Starts as a two-element array of zeros; if the host leaves it as it is, Note gets
            ' two records with no entries.
            Dim lCount(1) As Long
            Dim i As Integer


            '加载模板文件
            LoadNoteInfo(mNoteType)

            '使用套打文件套打设置
            UseNotePrint()

            RaiseEvent QueryRecordCounts(lCount, Note.EntrysPerNote)
            ' Note's records are numbered from 1, so array element i-1 feeds record i: {5,3} gives
            ' RecordCount 2, with 5 entries in record 1 and 3 in record 2.
            Note.RecordCount = lCount.Length
            For i = 1 To lCount.Length
                Note.EntrysInRecord(i) = lCount(i - 1)
            Next
        Catch ex As Exception

            PubModel.WriteErrorLogs(ex.ToString())

            PubModel.MsgShow(ex, "22021", "设置套打记录、分录数出错。", "")

        End Try

    End Sub

    ''' <summary>
    ''' blnRegisted becomes True only when the licence read succeeded, its code matches
    ''' getSoftwareCode, today lies within the licence dates and the host's end date is not after
    ''' the licence end date. If an exception occurs, blnRegisted keeps its previous value.
    ''' </summary>
    Private Sub getRegStatus()
        '判断是否授权和是否过期
        Try
            '读授权文件
            If lic.Result = ReadLicResult.Success Then
                If lic.SoftCode = getSoftwareCode() Then
                    Dim bDateLic As Integer, eDateLic As Integer, iEDate As Integer
                    Dim tDatetime As Date
                    Dim bDate As Date, eDate As Date '时间区
                    '检查是否超过授权时间
                    tDatetime = Now
                    ' Dates become eight-digit year-month-day integers, which sort in the same
                    ' order as the dates and can be compared with the licence fields.
                    bDateLic = tDatetime.ToString("yyyyMMdd")
                    If bDateLic < lic.bDate Or bDateLic > lic.eDate Then
                        blnRegisted = False
                        Exit Sub
                    End If
                    ' The host's range is swapped if given backwards, so eDate is always the later
                    ' date.
                    RaiseEvent QueryDate(bDate, eDate)
                    If bDate > eDate Then
                        Dim tmpV As Date
                        tmpV = bDate
                        bDate = eDate
                        eDate = tmpV
                    End If
                    bDateLic = bDate.ToString("yyyyMMdd")
                    eDateLic = eDate.ToString("yyyyMMdd")
                    tDatetime = bDate.AddYears(2)
                    iEDate = tDatetime.ToString("yyyyMMdd")
                    ' The empty Then branch sends an end date past the licence end down to the
                    ' False result; the start date is not checked against the licence.
                    If eDateLic > lic.eDate Then
                    Else
                        blnRegisted = True
                        Exit Sub
                    End If
                End If
            End If

            blnRegisted = False

        Catch ex As Exception

            PubModel.WriteErrorLogs(ex.ToString())

            PubModel.MsgShow(ex, "22023", "处理套打基础数据时出现错误。", "")

        End Try


    End Sub


#End Region

#Region "Public property"
    Public WriteOnly Property NoteName() As String
        Set(ByVal Value As String)
            labNoteName.Text = Value
        End Set
    End Property

    Public WriteOnly Property AcctMSG() As String
        Set(ByVal Value As String)
            labMainMSG.Text = Value
        End Set
    End Property

    Public WriteOnly Property MSG1() As String
        Set(ByVal Value As String)
            labMSG1.Text = Value
        End Set
    End Property

    Public WriteOnly Property MSG2() As String
        Set(ByVal Value As String)
            labMSG2.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the type loads its template immediately, except in the designer.
    ''' </summary>
    Public Property NoteType() As eNoteType
        Set(ByVal Value As eNoteType)
            mNoteType = Value
            If Me.DesignMode Then Return
            LoadNoteInfo(mNoteType)
        End Set
        Get
            NoteType = mNoteType
        End Get
    End Property

#End Region
    Private Sub NotePrint_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The control's height is fixed at 85 after any resize.
        Me.Height = 85
    End Sub


    Private Sub pnlLeft_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlLeft.Resize
        RefreshLocation()
    End Sub
#Region "公共方法"

    ''' <summary>
    ''' Reloads only when the given id is the template currently loaded; other ids are ignored.
    ''' </summary>
    Public Sub RefreshNDF(ByVal fileid As Integer)
        If mFFileID <> fileid Then Return
        LoadNoteInfo(mNoteType)
    End Sub

    ''' <summary>
    ''' For Print and PrintView the order matters: blnRegisted must be current and the counts set
    ''' before Action starts Note, because masking and entry limits are read while Note requests
    ''' data.
    ''' </summary>
    Public Sub ButtonClick(ByVal menu As MenuValue)
        'Avalibe value: Print,PrintView,PrintSet,Design
        Select Case menu
            Case MenuValue.Print
                getRegStatus()
                SetRecordCount()
                Note.Action = NOTELib.KN_ACTION.KN_PRINT
            Case MenuValue.PrintView
                getRegStatus()
                SetRecordCount()
                Note.Action = NOTELib.KN_ACTION.KN_PREVIEW
            Case MenuValue.PrintSet
                CallFrmPrintSet()
            Case MenuValue.Design
                DesignNDF(mFFileID, Me)
        End Select
    End Sub
#End Region


#Region "Toolbar 事件"
    ''' <summary>
    ''' Tags are matched by name; an unknown or missing Tag matches no case and the click does
    ''' nothing.
    ''' </summary>
    Private Sub toolbar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles toolbar.ButtonClick
        Dim tag As String
        tag = e.Button.Tag

        Select Case tag
            Case "Filter"
                RaiseEvent BottonClick(ButtonValue.Filter)
            Case "ShowTree"
                RaiseEvent BottonClick(ButtonValue.ShowTree)
            Case "Refresh"
                RaiseEvent BottonClick(ButtonValue.Refresh)
            Case "First"
                RaiseEvent BottonClick(ButtonValue.First)
            Case "Pre"
                RaiseEvent BottonClick(ButtonValue.Pre)
            Case "Next"
                RaiseEvent BottonClick(ButtonValue.Next)
            Case "Last"
                RaiseEvent BottonClick(ButtonValue.Last)
            Case "Exit"
                RaiseEvent BottonClick(ButtonValue.Exit)
            Case "Print"
                ButtonClick(MenuValue.Print)
            Case "PrintView"
                ButtonClick(MenuValue.PrintView)
            Case "PrintSet"
                ButtonClick(MenuValue.PrintSet)
            Case "Design"
                ButtonClick(MenuValue.Design)
        End Select

    End Sub
#End Region


    Private Sub Note_FormatValue(ByVal sender As Object, ByVal e As AxNOTELib._DNoteEvents_FormatValueEvent) Handles Note.FormatValue
        ' Only text Note has already produced is reformatted, so blank fields stay blank.
        If e.szText <> "" Then
            e.szText = NPFormat(e.dfValue, e.szFormat)
        End If
    End Sub

    ''' <summary>
    ''' Clears the text, skips entries beyond the record's entry count, tries the common keys and
    ''' otherwise asks the host. Any Return in the first Try leaves the whole Sub, so common keys
    ''' and skipped entries never reach the masking block. An error in the lookup is caught
    ''' separately, so masking still runs for host keys.
    ''' </summary>
    Private Sub Note_QueryData(ByVal sender As System.Object, ByVal e As AxNOTELib._DNoteEvents_QueryDataEvent) Handles Note.QueryData
        With e
            Try
                .szText = String.Empty
                If .nEntryNo > Note.EntrysInRecord(.nRecordNo) Then Return

                '从模板中取公共数据
                If QueryCommonData(.szKey, .nRecordNo, .nEntryNo, .szText) Then Return

                ' The text is passed ByRef through the event, so the host writes the value
                ' straight into Note's request.
                RaiseEvent QueryData(.szKey, .nRecordNo, .nEntryNo, .szText, Note.PrintInfo("NotesInRcd"))
                If .szText = String.Empty Then
                    Console.WriteLine(.szKey & vbTab & ":The value is empty.")
                End If
                If .szKey = "VchAcctExt" Or .szKey = "VchAcctItem" Then
                    Console.WriteLine(.szText)
                End If
            Catch ex As Exception

                PubModel.WriteErrorLogs(ex.ToString())

                PubModel.MsgShow(ex, "22019", "套打请求数据出错。", "")

                Console.WriteLine("The error key:" & .szKey)
            End Try
            Try
                '根据授权判断数据
                If blnRegisted Then Exit Sub
                Dim iI As Short
                ' Position of the entry within one note: with EntrysPerNote 5, entry 6 gives 1,
                ' entry 7 gives 2 and entry 5 gives 0, which no branch changes.
                iI = .nEntryNo Mod Note.EntrysPerNote
                ' For these three types only keys containing "Acct" are masked, at positions 1 to
                ' 3; other types mask VchNo on entry 1 and Exp at positions 1 and 2.
                If Me.NoteType = eNoteType.Voucher Or Me.NoteType = eNoteType.GenLdg Or Me.NoteType = eNoteType.AcctBal Then
                    '只有在总帐，余额表，综合帐中才使用该逻辑修改值
                    If .szKey.IndexOf("Acct") = -1 Then Exit Sub
                    If iI = 1 Then .szText = "打印测试－金蝶配套公司"
                    If iI = 2 Then .szText = "您的软件授权已过期或未授权"
                    If iI = 3 Then .szText = "授权用户可以打印授权起始日期两年前到授权终止日期内的单据"
                Else
                    If .szKey.Trim = "VchNo" Then
                        If .nEntryNo = 1 Then
                            .szText = "打印测试"
                        End If
                    End If
                    If .szKey.Trim = "Exp" Then
                        If iI = 1 Then .szText = "您的软件授权已过期或未授权"
                        If iI = 2 Then .szText = "授权用户可以打印授权起始日期两年前到授权终止日期内的单据"
                    End If
                End If
            Catch ex As Exception

                PubModel.WriteErrorLogs(ex.ToString())

            End Try
        End With
    End Sub

    ''' <summary>
    ''' Returns True when the key is handled and szText is set, and False for any other key so the
    ''' caller asks the host. An exception is logged and shown, and the function then returns False,
    ''' so the host is asked instead.
    ''' </summary>
    Private Function QueryCommonData(ByVal szKey As String, ByVal nRecordNo As Long, ByVal nEntryNo As Long, ByRef szText As String) As Boolean

        Try
            Select Case szKey
                Case "CurDate"
                    szText = Format(Now, "yyyy-MM-dd")
                Case "CurDate1"
                    szText = Format(Now, "yyyy年MM月dd日")
                Case "NoteName"
                    szText = Note.NoteName
                Case "NoteMaker" '制单
                    szText = getNotePrintINI(NotePrintINI.CommonInfo, "NoteMaker", "")
                Case "NoteNo" '第页
                    szText = Note.PrintInfo("PageNo").ToString
                Case "TotalNote" '总页
                    szText = Note.PrintInfo("PageCount").ToString
                Case "Entries"
                    szText = Note.EntrysInRecord(nRecordNo)
                Case "EntryID"
                    szText = nEntryNo
                ' Without registration or licence extra info, fixed placeholder text is returned.
                ' Otherwise the extra info is a colon-separated list: "A:B" with the stored name
                ' "B" gives "B", while a stored "X" or a partial match such as "Bx" gives "A" and
                ' saves "A" back as the stored name.
                Case "CompanyName"   '单位名称
                    '一个Key对应多个单位时，每次随机取其中的一个
                    Dim CoName As String
                    CoName = getNotePrintINI(NotePrintINI.CommonInfo, "CompanyName", "")
                    If blnRegisted = False Then
                        szText = "打印测试-金蝶配套公司(授权已过期或未授权)"
                        Return True
                    End If
                    If lic.AddInfo Is Nothing Or lic.AddInfo = "" Then
                        szText = "打印测试-金蝶配套公司(您的授权文件发生错误,请重新下载)"
                        Return True
                    End If
                    Dim ArrayCoName() As String
                    ArrayCoName = lic.AddInfo.Split(":")
                    If lic.AddInfo.IndexOf(CoName) >= 0 Then
                        Dim blnFind As Boolean = False
                        Dim ij As Integer = 0
                        For ij = 0 To ArrayCoName.Length - 1
                            If CoName = ArrayCoName(ij) Then
                                blnFind = True
                                Exit For
                            End If
                        Next
                        If blnFind Then
                            szText = ArrayCoName(ij)
                        Else
                            szText = ArrayCoName(0)
                            setNotePrintINI(NotePrintINI.CommonInfo, "CompanyName", ArrayCoName(0))
                        End If
                    Else
                        szText = ArrayCoName(0)
                        setNotePrintINI(NotePrintINI.CommonInfo, "CompanyName", ArrayCoName(0))
                    End If
                Case "CurYear"
                    szText = Year(Now)
                Case "CurMonth"
                    szText = Month(Now)
                Case "CurDay"
                    szText = DateAndTime.Day(Now)
                ' Unlike NoteNo, which is the page number over the whole job, this gives the
                ' note's place within its record, e.g. "2/3".
                Case "PageNo"
                    szText = Note.PrintInfo("NoteNoInRcd").ToString & "/" & Note.PrintInfo("NotesInRcd")
                Case Else
                    Return False
            End Select
            Return True
        Catch ex As Exception

            PubModel.WriteErrorLogs(ex.ToString())

            PubModel.MsgShow(ex, "22018", "套打时取公用数据出错。", "")

        End Try


    End Function


    ''' <summary>
    ''' The link opens the same settings dialog as the PrintSet button.
    ''' </summary>
    Private Sub linklabPrintSet_LinkClicked(ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linklabPrintSet.LinkClicked
        CallFrmPrintSet()
    End Sub

    ''' <summary>
    ''' A change in a label's size moves its right edge, so both labels are aligned again.
    ''' </summary>
    Private Sub labMSG1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labMSG1.Resize
        RefreshLocation()
    End Sub

    Private Sub labMSG2_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labMSG2.Resize
        RefreshLocation()
    End Sub
End Class
