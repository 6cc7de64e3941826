''' <summary>
''' A dialog for editing the print settings of one note type: printer, orientation, template
''' offsets, continuous-feed offset, table-height correction, print user and accounting company. On
''' Load, LoadNodeFiles fills the template list from t_NoteFiles and reads the note type's current
''' file ID from t_NoteType, and then InitControls fills the controls for that file ID. After load,
''' picking another template in cbxNDFs reruns InitControls for that template. The printer name and
''' orientation live in m_sPrinterName and m_nOrient, which only the NewPrinterName and NewOrient
''' properties and btnOK assign. btnOK writes the template row, the note type row, the per-printer
''' offsets and INI values, and sets DialogResult.
''' </summary>
Public Class dlgPrintSet
    ''' <summary>
    ''' Note type given to the constructor; both t_NoteFiles and t_NoteType are filtered by it.
    ''' </summary>
    Private SelNoteID As eNoteType
    ''' <summary>
    ''' Set by LoadNodeFiles from t_NoteType.FFileID; it stays 0 if the note type has no row.
    ''' </summary>
    Private SelFileID As Integer
    ''' <summary>
    ''' Captured in InitControls; used as the fallback printer and to decide the default-printer
    ''' checkbox.
    ''' </summary>
    Private gDefaultPrinter As String    '默认打印机
    Private mNotePrint As New NotePrint

    Public Sub New(ByRef TempSelNoteID As eNoteType)
        ' The ByRef argument is only copied; the caller's variable is never changed.
        SelNoteID = TempSelNoteID

        InitializeComponent()
    End Sub

    Private Sub dlgPrintSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' LoadNodeFiles must run before InitControls, because it sets SelFileID.
        tab.SelectedIndex = 0
        LoadNodeFiles()
        InitControls(SelFileID)
        ' mChkcbxNDFs starts True so selection changes raised while LoadNodeFiles binds cbxNDFs do
        ' not run InitControls; clearing it here lets later user selections reload the controls.
        If mChkcbxNDFs Then
            mChkcbxNDFs = False
        End If
    End Sub

    ''' <summary>
    ''' Refills the printer list and loads the template settings for iFileID from getNDFFiles, then
    ''' the printer offsets, INI values and the company list from the license file.
    ''' </summary>
    Private Sub InitControls(ByRef iFileID As Integer)
        Try
            Dim i As Integer
            Dim bSetPrinter As Boolean


            Dim p As System.Drawing.Printing.PrintDocument
            cbxPrinter.Items.Clear()
            p = New System.Drawing.Printing.PrintDocument
            '打印机名称
            gDefaultPrinter = p.PrinterSettings.PrinterName
            p = Nothing

            Dim sname As String

            For Each sname In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                cbxPrinter.Items.Add(sname)
            Next
            ' The first pass looks for the saved printer; if it is missing, the name becomes the
            ' default printer and the loop runs once more. Example: saved "A" not installed,
            ' default "B": pass one finds nothing, the name becomes "B", and pass two selects it.
            ' If the default is not listed either, the loop exits on the name check with nothing
            ' selected.
            Do While True
                For i = 0 To cbxPrinter.Items.Count - 1
                    If m_sPrinterName = cbxPrinter.Items(i) Then
                        cbxPrinter.SelectedIndex = i
                        bSetPrinter = True
                    End If
                Next

                If bSetPrinter Then
                    Exit Do
                End If
                If m_sPrinterName = gDefaultPrinter Then
                    Exit Do
                End If
                m_sPrinterName = gDefaultPrinter
            Loop

            '根据凭证文件ID查当前模板记录
            Dim varFiles As DataTable = getNDFFiles()
            If varFiles Is Nothing Then Exit Sub
            Dim rows() As DataRow = varFiles.Select("FFileID=" & iFileID)
            ' With no matching template row, every later control, including the company list,
            ' keeps its previous contents.
            If rows.Length = 0 Then Exit Sub

            Dim varFile As DataRow = rows(0)
            cbxFirstLayer.Checked = varFile("FPrintFirstLayer")

            '打打印机名称
            If m_sPrinterName = gDefaultPrinter Then
                ckbDefaultPrint.Checked = True
            Else
                ckbDefaultPrint.Checked = False
            End If

            '打印方向
            If m_nOrient = DMORIENT_PORTRAIT Then
                rdbVer.Checked = True
            Else
                rdbHor.Checked = True
            End If

            '连打走纸偏差
            Dim s As String
            ' Stored as "pages,offset", as btnOK writes it; "3,1.5" gives txtPerPage "3" and an
            ' offset of 1.5. A value without a comma fails on values(1), and the Catch below
            ' handles it.
            s = IIf(IsDBNull(varFile("FInsPrintAdj")), "", varFile("FInsPrintAdj"))
            If Len(Trim(s)) > 0 Then
                Dim values() As String = Split(s, ",")
                txtPerPage.Text = values(0).ToString
                txtPagesOffSet.Value = CDec(values(1))
            Else
                txtPerPage.Text = ""
                txtPagesOffSet.Value = 0.0
            End If

            '模板偏差X
            s = IIf(IsDBNull(varFile("FAdjustX")), 0, varFile("FAdjustX"))
            If Len(Trim(s)) > 0 Then
                nupModelH.Value = s
            Else
                nupModelH.Value = 0.0
            End If

            '模板偏差Y
            s = IIf(IsDBNull(varFile("FAdjustY")), 0, varFile("FAdjustY"))
            If Len(Trim(s)) > 0 Then
                nupModelV.Value = s
            Else
                nupModelV.Value = 0.0
            End If

            '打印机偏移adjust
            Dim varAdjust As DataTable = getPrinterAdjust(m_sPrinterName)
            If Not varAdjust Is Nothing Then
                nupPrinterX.Value = GLApp.VIsDBNulls(varAdjust.Rows(0)("FAdjustX"), 1)
                nupPrinterY.Value = GLApp.VIsDBNulls(varAdjust.Rows(0)("FAdjustY"), 1)
                varAdjust = Nothing
            End If

            '表体打印精度调整
            s = IIf(IsDBNull(varFile("FTableAdj")), "", varFile("FTableAdj"))
            If Len(Trim(s)) > 0 Then
                Dim values() As String = Split(s, ",")
                txtHopeHeight.Text = values(0).ToString
                txtPrintHeight.Text = values(1).ToString
            Else
                txtHopeHeight.Text = ""
                txtPrintHeight.Text = ""
                ' txtExp is cleared only here; when both heights are filled, their TextChanged
                ' handlers recompute it.
                txtExp.Text = ""
            End If

            '打印人
            txtPrintUser.Text = getNotePrintINI(NotePrintINI.CommonInfo, "NoteMaker", "")
            '核算单位
            Dim lic As LicInfo
            lic = ReadLicFile() '读取校验文件

            Dim c As String

            c = getNotePrintINI(NotePrintINI.CommonInfo, "CompanyName", "")

            ' Unless the license read succeeds and its software code matches, only the sample
            ' company is offered and nothing is selected.
            If Not (lic.Result = ReadLicResult.Success AndAlso lic.SoftCode = getSoftwareCode()) Then
                cbxCompany.Items.Add("示例办公用品有限公司（打印测试）")
                Exit Sub
            End If
            If lic.AddInfo Is Nothing Or lic.AddInfo = "" Then
                cbxCompany.Items.Add("示例办公用品有限公司（打印测试）")
                Exit Sub
            End If
            '将核算单位添加到下拉列表中
            Dim Arr() As String = lic.AddInfo.Split(":")
            Dim j As Integer
            For j = 0 To Arr.Length - 1
                cbxCompany.Items.Add(Arr(j))
            Next

            '设置默认的核算单位
            If lic.AddInfo.IndexOf(c) >= 0 Then
                cbxCompany.SelectedIndex = cbxCompany.FindString(c)
            Else
                cbxCompany.SelectedIndex = 0
                Call setNotePrintINI(NotePrintINI.CommonInfo, "CompanyName", cbxCompany.Items(0))
            End If

        Catch oErr As Exception
            WriteErrorLogs(oErr.ToString)
            MsgShow(oErr, "22023", "加载套打设置出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Binds cbxNDFs to the templates of the selected note type, then selects the template that
    ''' t_NoteType marks as current.
    ''' </summary>
    Private Sub LoadNodeFiles()     '加载当前票据类型下的所有套打模板
        Try
            cbxNDFs.Items.Clear()
            Dim varNDFList As DataTable     '当前票据的所有模板
            varNDFList = getNDFInfo("Select * From t_NoteFiles Where FNoteTypeID= " & SelNoteID)
            If Not varNDFList Is Nothing Then
                ' With no templates it returns before reading t_NoteType, so SelFileID stays 0.
                If varNDFList.Rows.Count = 0 Then Exit Sub

                ' Setting the DataSource raises SelectedIndexChanged; during load mChkcbxNDFs
                ' suppresses that.
                cbxNDFs.DataSource = varNDFList
                cbxNDFs.DisplayMember = "FNoteName"
                cbxNDFs.ValueMember = "FFileID"
                varNDFList = Nothing
            End If

            Dim varNType As DataTable      '票据类型
            varNType = getNDFInfo("Select * From t_NoteType Where FNoteTypeID=" & SelNoteID)
            If Not varNType Is Nothing Then
                If varNType.Rows.Count = 0 Then Exit Sub
                SelFileID = varNType.Rows(0)("FFileID")
                '票据类型
                Dim FNoteTypeID As Integer = varNType.Rows(0)("FNoteTypeID")
                ' FSupportPrevNext decides whether the option can be changed, and FPrevNext gives
                ' its current state.
                cbPrevNext.Enabled = varNType.Rows(0)("FSupportPrevNext")
                cbPrevNext.Checked = varNType.Rows(0)("FPrevNext")
                cbxNDFs.SelectedValue = SelFileID
                varNType = Nothing
            End If

        Catch oErr As Exception
            WriteErrorLogs(oErr.ToString)
            MsgShow(oErr, "22024", "加载套打模板文件出错。", "")
        End Try
    End Sub

    ''' <summary>
    ''' While checked, the printer list is locked to the default printer's name.
    ''' </summary>
    Private Sub ckbDefaultPrint_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbDefaultPrint.CheckedChanged
        If ckbDefaultPrint.Checked = True Then
            cbxPrinter.Enabled = False
            cbxPrinter.Text = gDefaultPrinter
        Else
            cbxPrinter.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Each printer change reloads that printer's stored offsets. If none are stored, the previous
    ''' values stay on screen.
    ''' </summary>
    Private Sub cbxPrinter_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxPrinter.SelectedValueChanged
        labPrinter.Text = "当前打印机：" & cbxPrinter.Text
        '打印机偏移adjust
        Dim varAdjust As DataTable = getPrinterAdjust(cbxPrinter.Text)
        If Not varAdjust Is Nothing Then
            nupPrinterX.Value = GLApp.VIsDBNulls(varAdjust.Rows(0)("FAdjustX"), 1)
            nupPrinterY.Value = GLApp.VIsDBNulls(varAdjust.Rows(0)("FAdjustY"), 1)
            varAdjust = Nothing
        End If
    End Sub

    Private Sub rdbVer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbVer.CheckedChanged
        setpicVisible()
    End Sub
    ''' <summary>
    ''' Hides both preview pictures, then shows the one that matches the checked orientation.
    ''' </summary>
    Private Sub setpicVisible()
        pcbVer.Visible = False
        pcbHor.Visible = False
        If rdbHor.Checked = True Then
            pcbHor.Visible = True
        End If
        If rdbVer.Checked = True Then
            pcbVer.Visible = True
        End If
    End Sub
    Private Sub rdbHor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbHor.CheckedChanged
        setpicVisible()
    End Sub


    Public Property NewPrinterName() As String '打印机名称
        Get
            NewPrinterName = m_sPrinterName
        End Get
        Set(ByVal Value As String)
            m_sPrinterName = Value
        End Set
    End Property

    ''' <summary>
    ''' The String value is converted to and from the integer orientation field.
    ''' </summary>
    Public Property NewOrient() As String '方向
        Get
            NewOrient = m_nOrient
        End Get
        Set(ByVal Value As String)
            m_nOrient = Value
        End Set
    End Property
    Private m_sPrinterName As String = String.Empty
    Private m_nOrient As Integer

    ''' <summary>
    ''' Builds one SET clause for the selected template row, then updates the note type, the INI and
    ''' the printer offsets.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Any failing step stops the save, logs the error and leaves the dialog open without
        ' returning OK.
        On Error GoTo ErrHandler
        Dim i As Integer, j As Integer
        m_sPrinterName = cbxPrinter.Text   '保存打印机名称
        If rdbVer.Checked Then
            m_nOrient = DMORIENT_PORTRAIT
        Else
            m_nOrient = DMORIENT_LANDSCAPE
        End If
        ' VB's True is -1, so v and z store -1 for checked and 0 for unchecked.
        Dim v As Integer = 0, z As Integer = -1
        If (cbPrevNext.Checked = True) Then
            v = -1
        End If
        If (cbxFirstLayer.Checked = False) Then
            z = 0
        End If
        Dim sql As String
        '表体打印精度调整
        If Len(Trim(txtHopeHeight.Text)) > 0 And Len(Trim(txtPrintHeight.Text)) > 0 Then
            sql = "FTableAdj='" & txtHopeHeight.Text & "," & txtPrintHeight.Text & "'"
        Else
            sql = "FTableAdj=''"
        End If
        '连打走纸偏差
        If Len(Trim(txtPerPage.Text)) > 0 And Len(Trim(txtPagesOffSet.Text)) > 0 Then
            sql = sql & ",FInsPrintAdj ='" & txtPerPage.Text & "," & txtPagesOffSet.Text & "'"
        Else
            sql = sql & ",FInsPrintAdj=''"
        End If
        '模板偏移
        i = nupModelH.Text    '水平偏差
        j = nupModelV.Text    '垂直偏差
        sql = sql & ",FAdjustX=" & i & ",FAdjustY=" & j & ",FPrintFirstLayer=" & z
        '更新
        UpdateNoteInfo(cbxNDFs.SelectedValue, sql)
        ' Also points the note type at the selected template, so InitControls picks that template
        ' next time the dialog opens.
        UpdateNoteType(SelNoteID, "FPrevNext=" & v & ",FFileID=" & cbxNDFs.SelectedValue)
        setNotePrintINI(NotePrintINI.CommonInfo, "NoteMaker", txtPrintUser.Text)
        '打印机的偏差
        If m_sPrinterName <> "" Then
            i = nupPrinterX.Text    '水平偏差
            j = nupPrinterY.Text    '垂直偏差
            setPrinterAdjust(m_sPrinterName, i, j)
        End If

        ' OK is set before the company is saved; if that save fails, the handler resets it to
        ' None.
        DialogResult = DialogResult.OK
        '保存核算单位信息
        Call setNotePrintINI(NotePrintINI.CommonInfo, "CompanyName", cbxCompany.Text)
        Exit Sub
ErrHandler:
        WriteErrorLogs(Err.GetException().ToString)
        DialogResult = DialogResult.None
        MsgBox("保存套打设置出错。" & vbCrLf & Err.Description, MsgBoxStyle.Exclamation)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub txtPerPage_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPerPage.TextChanged
        ' Non-numeric text is cleared, and ValidNumeric handles a leading zero.
        If IsNumeric(txtPerPage.Text) = False Then
            txtPerPage.Text = ""
        Else
            ValidNumeric(txtPerPage.Text)
        End If
    End Sub

    Private Sub txtHopeHeight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHopeHeight.TextChanged
        If IsNumeric(txtHopeHeight.Text) = False Then
            txtHopeHeight.Text = ""
        Else
            ValidNumeric(txtHopeHeight.Text)
            If txtHopeHeight.Text = "" Or txtPrintHeight.Text = "" Then
                txtExp.Text = ""
            Else
                If CDbl(txtPrintHeight.Text) <> 0 Then
                    ' Percentage difference of expected against printed height. Example: expected
                    ' 100 and printed 98 give (2/98)*100 = 2.04, shown as "2.0%". When printed is
                    ' 0, txtExp keeps its old text.
                    txtExp.Text = Format(((CDbl(txtHopeHeight.Text) - CDbl(txtPrintHeight.Text)) / CDbl(txtPrintHeight.Text)) * 100, "###.0") & "%"
                End If
            End If
        End If
    End Sub
    Private Sub ValidNumeric(ByRef Str As String)
        ' When text starts with "0" followed by a digit, the ByRef argument is set to "0", and VB
        ' copies that back into the Text property, so "07" becomes "0".
        If Mid(Str, 1, 1) = "0" And Mid(Str, 2, 1) >= "0" And Mid(Str, 2, 1) <= "9" Then
            Str = 0
        End If
    End Sub

    Private Sub txtPrintHeight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPrintHeight.TextChanged
        If IsNumeric(txtPrintHeight.Text) = False Then
            txtPrintHeight.Text = ""
        Else
            ValidNumeric(txtPrintHeight.Text)
            If txtHopeHeight.Text = "" Or txtPrintHeight.Text = "" Then
                txtExp.Text = ""
            Else
                If CDbl(txtPrintHeight.Text) <> 0 Then
                    txtExp.Text = Format(((CDbl(txtHopeHeight.Text) - CDbl(txtPrintHeight.Text)) / CDbl(txtPrintHeight.Text)) * 100, "###.0") & "%"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Digits and backspace are accepted unless the text already contains "."; other keys are
    ''' blocked unless the text already contains "-".
    ''' </summary>
    Private Sub txtPerPage_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPrintHeight.KeyPress, txtPerPage.KeyPress, txtHopeHeight.KeyPress
        On Error Resume Next
        If Char.IsDigit(e.KeyChar) Or e.KeyChar = ChrW(8) Then
            If InStr(CType(sender, TextBox).Text, ".") > 0 Then
                e.Handled = True
                Exit Sub
            End If
            e.Handled = False
        Else
            If InStr(CType(sender, TextBox).Text, "-") > 0 Then
                e.Handled = False
                Exit Sub
            End If
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' True until Load has finished, so template selection events raised while the list is bound do
    ''' not reload the controls.
    ''' </summary>
    Private mChkcbxNDFs As Boolean = True
    Private Sub cbxNDFs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxNDFs.SelectedIndexChanged
        If Not mChkcbxNDFs Then
            InitControls(cbxNDFs.SelectedValue)
        End If
    End Sub

    Private Sub nupModelH_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nupPrinterX.LostFocus, nupPrinterY.LostFocus, nupModelV.LostFocus, nupModelH.LostFocus, txtPagesOffSet.LostFocus
        On Error Resume Next
        ' Empty NumericUpDown text is reset to 0 when focus leaves the control.
        If Trim(CType(sender, NumericUpDown).Text) = "" Then CType(sender, NumericUpDown).Text = 0
    End Sub

    Private Sub dlgPrintSet_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        On Error Resume Next
        ' The NotePrint instance belongs to this dialog and is released when the dialog closes.
        mNotePrint.Dispose()
        mNotePrint = Nothing
        GC.Collect()
    End Sub
End Class
