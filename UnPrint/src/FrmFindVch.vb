' Builds the voucher-search dialog: up to six condition rows, each a field, comparison and value
' combo, are joined by five And/Or connector combos, and the result is turned into a SQL WHERE
' clause. Load publishes the form's controls into ModVoucher's shared arrays, fills the field
' catalogue, then loads saved schemes. Choosing a scheme re-applies its stored control states. A
' scheme is stored in GLQueryScheme as one row per control, keyed by form ID, scheme type and
' name. OK validates the visible values, builds the clause into Utility.strSqlWhere, remembers the
' scheme name in the ini file and closes the dialog with OK.
Option Strict Off
Option Explicit On
Public Class FrmFindVch
    Inherits System.Windows.Forms.Form

    '查询方案标识 2=VoucherQuery
    Dim Cm_FID As Integer = 2
    ''' <summary>
    ''' Together with Cm_FID, this scheme type is part of every SELECT, INSERT and DELETE on
    ''' GLQueryScheme in this form, so rows that belong to other query forms sharing the table are
    ''' left alone.
    ''' </summary>
    Dim Cm_strSchemeType As String = "凭证查询"
    ''' <summary>
    ''' FillScheme stores the current rows under this name when the form has no schemes yet, and
    ''' btnDeleteScheme refuses to delete a scheme with this name.
    ''' </summary>
    Dim Cg_strDefaultSchemeName As String = "（缺省方案）"

    ''' <summary>
    ''' Upper bound of g_VchCriteriaFields, giving 20 entries. Entry 0 is the "(无)" placeholder and
    ''' entries 1 to 19 are searchable voucher columns. Every field combo lists them in this same
    ''' order, so a field combo's SelectedIndex is also the index into the catalogue.
    ''' </summary>
    Dim MAX_FIELD As Integer = 19
    ''' <summary>
    ''' Upper bound of the condition rows: rows 0 to 5 each have a field, comparison, value and
    ''' placeholder-value combo. Only five connector combos exist (0 to 4), and connector i joins
    ''' row i to row i+1.
    ''' </summary>
    Dim MaxlField As Integer = 5

    Dim blFilterOrSorter As Boolean = True
    Dim strObjectName As String
    Dim lObjectIndex As Long
    Dim strObjectType As String
    Dim strValueType As String
    Dim strValue As String
    Dim blVisible As Boolean
    Dim blEnabled As Boolean

    Dim vchCriteriaFilter() As ModVoucher.T_VCHCRITERIA

    ''' <summary>
    ''' Field catalogue, rebuilt by FillLstField. Each entry's Type drives validation in
    ''' CheckSelectValue and value formatting in SqlWhere: 4 numeric, 5 date, 1 text, 2 currency, 3
    ''' account, and -1 for the placeholder.
    ''' </summary>
    Dim g_VchCriteriaFields(MAX_FIELD) As ModVoucher.T_VCHCRITERIAFIELD

    ''' <summary>
    ''' True until the first Load has wired the control arrays. Any later Load takes the branch that
    ''' only empties the item lists of free-text value boxes.
    ''' </summary>
    Dim ChkLoadScheme As Boolean = True

    ''' <summary>
    ''' InsertSchemeToDB sets this flag when an insert fails. SaveScheme clears it before its insert
    ''' loop and checks it afterwards, so a failure of any one of the scheme's rows rolls back the
    ''' whole scheme.
    ''' </summary>
    Dim blInsertFailed As Boolean = False

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    ''' <summary>
    ''' 窗口装载
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Private Sub FrmFindVch_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            ' The first load fills ModVoucher's shared control arrays before anything else.
            ' FillLstField, FillScheme and the scheme it selects (through ApplyScheme) all reach
            ' the controls only through these arrays.
            If ChkLoadScheme Then
                ReDim g_VchCriteriaFields(MAX_FIELD)
                ReDim ModVoucher.lstfield(MaxlField)
                ModVoucher.lstfield(0) = lstField0
                ModVoucher.lstfield(1) = lstField1
                ModVoucher.lstfield(2) = lstField2
                ModVoucher.lstfield(3) = lstField3
                ModVoucher.lstfield(4) = lstField4
                ModVoucher.lstfield(5) = lstField5
                ' The connector array has one element fewer than the others because connectors sit
                ' between rows.
                ReDim ModVoucher.lstMore(MaxlField - 1)
                ModVoucher.lstMore(0) = lstMore1
                ModVoucher.lstMore(1) = lstMore2
                ModVoucher.lstMore(2) = lstMore3
                ModVoucher.lstMore(3) = lstMore4
                ModVoucher.lstMore(4) = lstMore5
                ReDim ModVoucher.lstCompare(MaxlField)
                ModVoucher.lstCompare(0) = lstCompare0
                ModVoucher.lstCompare(1) = lstCompare1
                ModVoucher.lstCompare(2) = lstCompare2
                ModVoucher.lstCompare(3) = lstCompare3
                ModVoucher.lstCompare(4) = lstCompare4
                ModVoucher.lstCompare(5) = lstCompare5
                ReDim ModVoucher.lstValue(MaxlField)
                ModVoucher.lstValue(0) = lstValue0
                ModVoucher.lstValue(1) = lstValue1
                ModVoucher.lstValue(2) = lstValue2
                ModVoucher.lstValue(3) = lstValue3
                ModVoucher.lstValue(4) = lstValue4
                ModVoucher.lstValue(5) = lstValue5

                ' Placeholder value boxes: LstCompareSelectIndexChanged shows one in place of the
                ' real value box when the comparison is "blank" or "not blank".
                ReDim ModVoucher.TemplstValue(MaxlField)
                ModVoucher.TemplstValue(0) = TemplstValue0
                ModVoucher.TemplstValue(1) = TemplstValue1
                ModVoucher.TemplstValue(2) = TemplstValue2
                ModVoucher.TemplstValue(3) = TemplstValue3
                ModVoucher.TemplstValue(4) = TemplstValue4
                ModVoucher.TemplstValue(5) = TemplstValue5

                ' The flag is cleared before the fills, so a Load raised again takes the else
                ' branch and does not rebuild the arrays.
                ChkLoadScheme = False

                Call FillLstField()  '装载搜索条件选项

                Call FillScheme()  '加载用户定义的方案列表、包括默认方案
            Else

                Dim i As Integer
                For i = 0 To MaxlField
                    ' Simple-style boxes are free-text value boxes, so their stale item lists are
                    ' dropped. Drop-down boxes keep the lists that FillValList gave them.
                    If ModVoucher.lstValue(i).DropDownStyle = ComboBoxStyle.Simple Then
                        ModVoucher.lstValue(i).Items.Clear()
                    End If
                Next i

            End If

        Catch ex As Exception
            ' The error is logged and shown with code 12001. The form stays open with whatever
            ' setup finished before the failure.
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "12001", "加载失败。", "信息提示")

        End Try
    End Sub

    ''' <summary>
    ''' 装载过滤条件选项
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillLstField()
        ' Rebuilds the catalogue and the items of the field and connector combos. Both
        ' clear-then-add passes can be repeated without duplicating items.
        Dim i, j As Integer

        ' The combos are cleared first. Rows 0 to 4 also own a connector, which is why the extra
        ' bound check is needed.
        For i = 0 To MaxlField
            If i <= (MaxlField - 1) Then
                ModVoucher.lstMore(i).Items.Clear()
            End If
            ModVoucher.lstfield(i).Items.Clear()
        Next i

        ' Each pass defines catalogue entry i and then appends its Desc to all six field combos.
        ' This keeps combo item i equal to entry i, which CheckSelectValue,
        ' lstFieldSelectIndexChanged and SqlWhere rely on.
        For i = 0 To MAX_FIELD
            Select Case i
                Case 0
                    With g_VchCriteriaFields(0)
                        ' The placeholder has no Table. SqlWhere only handles rows whose field
                        ' index is above 0, so this entry never reaches SQL.
                        .Field = Utility.idsEmpty
                        .Desc = "(无)"
                        .Type = -1
                    End With
                Case 1
                    With g_VchCriteriaFields(1)
                        ' SqlWhere writes Table and Field as "Table.Field" directly into the
                        ' clause, so both must be real column and table names.
                        .Field = "dtdate" '与数据库字段一致，不可随意修改
                        .Desc = "日期"
                        .Type = 5
                        .Table = ModVoucher.TABLE_VOUCHER '表名与数据库一致，不可随意修改
                    End With
                Case 2
                    With g_VchCriteriaFields(2)
                        .Field = "FYear"
                        .Desc = "会计年度"
                        .Type = 4
                        .Table = ModVoucher.TABLE_VOUCHER
                    End With
                Case 3
                    With g_VchCriteriaFields(3)
                        .Field = "Period"
                        .Desc = "期间"
                        .Type = 4
                        .Table = ModVoucher.TABLE_VOUCHER
                    End With
                Case 4
                    With g_VchCriteriaFields(4)
                        .Field = "GroupName"
                        .Desc = "凭证字"
                        .Type = 1
                        .Table = ModVoucher.TABLE_VOUCHER
                    End With
                Case 5
                    With g_VchCriteriaFields(5)
                        .Field = "GroupNumber"
                        .Desc = "凭证号"
                        .Type = 4
                        .Table = ModVoucher.TABLE_VOUCHER
                    End With
                Case 6
                    With g_VchCriteriaFields(6)
                        .Field = "Explanation"
                        .Desc = "摘要"
                        .Type = 1
                        .Table = ModVoucher.TABLE_VOUCHERENTRY
                    End With
                Case 7
                    With g_VchCriteriaFields(7)
                        .Field = "AccountID"
                        .Desc = "会计科目"
                        .Type = 3
                        .Table = ModVoucher.TABLE_VOUCHERENTRY
                    End With
                Case 8
                    With g_VchCriteriaFields(8)
                        .Field = "CurrencyID"
                        .Desc = "币别"
                        .Type = 2
                        .Table = ModVoucher.TABLE_VOUCHERENTRY
                    End With
                Case 9
                    With g_VchCriteriaFields(9)
                        .Field = "AmountFor"
                        .Desc = "原币金额"
                        .Type = 4
                        .Table = ModVoucher.TABLE_VOUCHERENTRY
                    End With
                Case 10
                    With g_VchCriteriaFields(10)
                        .Field = "ExchangeRate"
                        .Desc = "汇率"
                        .Type = 4
                        .Table = ModVoucher.TABLE_VOUCHERENTRY
                    End With
                Case 11
                    With g_VchCriteriaFields(11)
                        .Field = "Quantity"
                        .Desc = "数量"
                        .Type = 4
                        .Table = ModVoucher.TABLE_VOUCHERENTRY
                    End With
                Case 12
                    With g_VchCriteriaFields(12)
                        .Field = "UnitPrice"
                        .Desc = "单价"
                        .Type = 4
                        .Table = ModVoucher.TABLE_VOUCHERENTRY
                    End With
                Case 13
                    With g_VchCriteriaFields(13)
                        .Field = "SettleType"
                        .Desc = "结算方式"
                        .Type = 1
                        .Table = ModVoucher.TABLE_VOUCHERENTRY
                    End With
                Case 14
                    With g_VchCriteriaFields(14)
                        .Field = "SettleNo"
                        .Desc = "结算号"
                        .Type = 1
                        .Table = ModVoucher.TABLE_VOUCHERENTRY
                    End With
                Case 15
                    With g_VchCriteriaFields(15)
                        .Field = "DebitTotal"
                        .Desc = "借方金额"
                        .Type = 4
                        .Table = ModVoucher.TABLE_VOUCHERENTRY
                    End With
                Case 16
                    With g_VchCriteriaFields(16)
                        .Field = "CreditTotal"
                        .Desc = "贷方金额"
                        .Type = 4
                        .Table = ModVoucher.TABLE_VOUCHERENTRY
                    End With
                Case 17
                    With g_VchCriteriaFields(17)
                        .Field = "Preparer"
                        .Desc = "制单人"
                        .Type = 1
                        .Table = ModVoucher.TABLE_VOUCHER
                    End With
                Case 18
                    With g_VchCriteriaFields(18)
                        .Field = "Checker"
                        .Desc = "审核人"
                        .Type = 1
                        .Table = ModVoucher.TABLE_VOUCHER
                    End With
                Case 19
                    With g_VchCriteriaFields(19)
                        .Field = "Poster"
                        .Desc = "过账人"
                        .Type = 1
                        .Table = ModVoucher.TABLE_VOUCHER
                    End With
            End Select
            ' Appending to all combos inside the same loop keeps the six field lists identical.
            For j = 0 To MaxlField
                '加入过滤条件选项
                ModVoucher.lstfield(j).Items.Add(g_VchCriteriaFields(i).Desc)
            Next j
        Next i

        ' Connector item 0 is "且" and item 1 is "或". SqlWhere reads the selected index, treating 0
        ' as And and any other value as OR.
        For j = 0 To MaxlField - 1
            '添加"且""或"
            ModVoucher.lstMore(j).Items.Add("且")
            ModVoucher.lstMore(j).Items.Add("或")
        Next j
    End Sub

    ''' <summary>
    ''' 填充用户定义的方案列表、包括默认方案
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillScheme(Optional ByVal blAddDefaultScheme As Boolean = True)
        Dim rsTemp As DataSet
        Dim strSelect As String
        Dim i As Integer
        Dim strSql As String

        Dim strLastUseScheme As String
        ' Lists the stored schemes, creates the default scheme if none exist, then selects one.
        ' Setting SelectedIndex raises comboScheme_SelectedIndexChanged, which applies that scheme
        ' to the rows.
        Try
            Me.comboScheme.Items.Clear()

            ' DISTINCT is needed because each scheme is stored as many rows, one per control.
            strSelect = "SELECT DISTINCT(FSchemeName) FROM GLQueryScheme WHERE FSchemeType='" & GLApp.MakeSQLString(Cm_strSchemeType) & "' AND FID=" & Cm_FID
            rsTemp = ModDTSCall.SelectRecord(strSelect)
            If rsTemp IsNot Nothing Then
                If rsTemp.Tables(0).Rows.Count > 0 Then
                    For i = 0 To rsTemp.Tables(0).Rows.Count - 1

                        Me.comboScheme.Items.Add(rsTemp.Tables(0).Rows(i).Item("FSchemeName"))
                    Next i
                End If
            End If

            ' With no stored schemes, the current control states are saved under the default name.
            ' The refill passes False so it cannot save again, which stops the recursion even if
            ' the save produced no rows.
            If Me.comboScheme.Items.Count <= 0 And blAddDefaultScheme = True Then
                '添加一个默认的"
                strSql = SaveScheme(Cg_strDefaultSchemeName)
                FillScheme(False)
            End If


            ' The name comes from the ini key that btnOK writes, and FindString matches it as a
            ' prefix. A match at index 0 falls to the else branch, which selects index 0 as well.
            strLastUseScheme = ReadIni("VchSchemeName", "")
            If Me.comboScheme.FindString(strLastUseScheme) > 0 Then
                Me.comboScheme.SelectedIndex = Me.comboScheme.FindString(strLastUseScheme)
            Else
                Me.comboScheme.SelectedIndex = 0
            End If

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            ' Errors are logged and shown with code 12003. The combo may then be left empty or
            ' partly filled.
            MsgShow(ex, "12003", "填充用户定义方案失败。", "")

        End Try
    End Sub

    ''' <summary>
    ''' 保存方案，返回方案名；用户取消或出错时返回空
    ''' </summary>
    ''' <param name="strSchemeName"></param>
    ''' <param name="blQuestSaveAsName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SaveScheme(ByVal strSchemeName As String, Optional ByVal blQuestSaveAsName As Boolean = False) As String
        Dim strSql As String
        Dim fSaveQueryScheme As FrmSaveQueryScheme


        ' Stores the state of every condition control under one name, replacing any scheme with
        ' the same name. It returns the stored name, or an empty string on cancel, failure or
        ' exception.
        Try

            SaveScheme = strSchemeName
            If blQuestSaveAsName = True Then

                ' Only the save-as path asks for a name. FillScheme's default save passes False
                ' and stores under the given name directly.
                fSaveQueryScheme = New FrmSaveQueryScheme
                With fSaveQueryScheme
                    .m_strSchemeType = "查询方案"
                    .m_strSchemeName = strSchemeName
                    If .ShowDialog = DialogResult.OK Then
                        ' The name from the dialog is trimmed before it is used for both the
                        ' delete and the inserts.
                        strSchemeName = Trim(.m_strSchemeName)
                        .Close()
                        fSaveQueryScheme = Nothing
                    Else
                        .Close()
                        fSaveQueryScheme = Nothing

                        SaveScheme = ""
                        Exit Function
                    End If
                End With
            End If

            ' Deleting rows with the same name first turns saving under an existing name into a
            ' replace. strSql is kept so that the same delete can clear a partly written scheme
            ' later.
            strSql = "DELETE FROM GLQueryScheme WHERE FID=" & Cm_FID & " AND FSchemeType='" & GLApp.MakeSQLString(Cm_strSchemeType) & "' AND FSchemeName='" & GLApp.MakeSQLString(strSchemeName) & "'"
            ' If the delete fails, nothing is inserted and the caller gets an empty name.
            If Not ModDTSCall.ExecuteAccess(strSql, True) Then
                SaveScheme = ""
                Exit Function
            End If

            ' blVisible starts True for the whole loop. Only the value-row branch below changes
            ' it.
            blVisible = True
            blInsertFailed = False
            Dim iIndex As Integer

            ' The rows go in this order per condition row: connector (rows 0 to 4 only), field,
            ' comparison, value. That is 5 + 6 + 6 + 6 = 23 inserts for a full scheme.
            For iIndex = 0 To MaxlField

                Dim lstAttach As ComboBox
                If iIndex <= (MaxlField - 1) Then
                    lstAttach = ModVoucher.lstMore(iIndex)
                    strValue = lstAttach.Text
                    blEnabled = lstAttach.Enabled
                    lstAttach = Nothing

                    lObjectIndex = iIndex
                    strObjectName = "lstMore"
                    blFilterOrSorter = True
                    strObjectType = "ComboBox"
                    strValueType = "Text"
                    InsertSchemeToDB(strSchemeName, blFilterOrSorter, strObjectName, lObjectIndex, strObjectType, strValueType, strValue, blVisible, blEnabled)
                End If

                With ModVoucher.lstfield(iIndex)
                    ' An empty field is saved as "(无)" so that ApplyScheme can restore it by text
                    ' to the placeholder item.
                    If .Text = "" Then
                        strValue = g_VchCriteriaFields(0).Desc
                    Else
                        strValue = .Text
                    End If
                    blEnabled = .Enabled
                End With

                lObjectIndex = iIndex
                strObjectName = "lstField"
                blFilterOrSorter = True
                strObjectType = "ComboBox"
                strValueType = "Text"
                InsertSchemeToDB(strSchemeName, blFilterOrSorter, strObjectName, lObjectIndex, strObjectType, strValueType, strValue, blVisible, blEnabled)

                With ModVoucher.lstCompare(iIndex)
                    strValue = .Text
                    blEnabled = .Enabled
                End With
                lObjectIndex = iIndex
                strObjectName = "lstCompare"
                blFilterOrSorter = True
                strObjectType = "ComboBox"
                strValueType = "Text"
                InsertSchemeToDB(strSchemeName, blFilterOrSorter, strObjectName, lObjectIndex, strObjectType, strValueType, strValue, blVisible, blEnabled)

                ' At this point strValue still holds the comparison text just saved. For "blank"
                ' or "not blank" the placeholder box's text, visibility and enabled state are
                ' stored, so ApplyScheme shows the placeholder again.
                If strValue = ModVoucher.BLANK Or strValue = ModVoucher.NOTBLANK Then
                    blEnabled = ModVoucher.TemplstValue(iIndex).Enabled
                    blVisible = ModVoucher.TemplstValue(iIndex).Visible
                    strValue = ModVoucher.TemplstValue(iIndex).Text
                Else
                    With ModVoucher.lstValue(iIndex)
                        strValue = .Text
                        blVisible = True
                        blEnabled = .Enabled
                    End With
                End If

                lObjectIndex = iIndex
                strObjectName = "lstValue"
                blFilterOrSorter = True
                strObjectType = "ComboBox"
                strValueType = "Text"


                InsertSchemeToDB(strSchemeName, blFilterOrSorter, strObjectName, lObjectIndex, strObjectType, strValueType, strValue, blVisible, blEnabled)
            Next iIndex

            ' Running the earlier DELETE again removes the rows that did insert, so no partial
            ' scheme stays stored. The empty result tells btnSaveScheme not to refresh.
            If blInsertFailed Then
                ModDTSCall.ExecuteAccess(strSql, True)
                SaveScheme = ""
                Exit Function
            End If

            SaveScheme = strSchemeName
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "12004", "保存方案失败。", "")

            ' An exception also returns an empty name. Rows inserted before the exception are not
            ' removed on this path.
            SaveScheme = ""
        End Try
    End Function

    ''' <summary>
    ''' Writes one control's state as one row. Booleans are concatenated as True or False, and a
    ''' failed insert sets blInsertFailed for the caller.
    ''' </summary>
    Private Sub InsertSchemeToDB(ByVal strSchemeName As String, Optional ByVal blFilterOrSorter As Boolean = True, Optional ByVal strObjectName As String = "", Optional ByVal lObjectIndex As Long = 0, Optional ByVal strObjectType As String = "TextBox", Optional ByVal strValueType As String = "Text", Optional ByVal strValue As String = "", Optional ByVal blVisible As Boolean = True, Optional ByVal blEnabled As Boolean = True)
        Dim strSql As String
        ' Every text column is escaped with GLApp.MakeSQLString. FID, the index and the three
        ' Booleans are concatenated unquoted.
        strSql = "Insert Into GLQueryScheme (FID,FSchemeType,FSchemeName,FFilterOrSorter,FObjectName,FObjectIndex,FObjectType,FValueType,FValue,FVisible,FEnabled) " & _
                    "Values(" & Cm_FID & ",'" & GLApp.MakeSQLString(Cm_strSchemeType) & "','" & GLApp.MakeSQLString(strSchemeName) & "'," & blFilterOrSorter & ",'" & GLApp.MakeSQLString(strObjectName) & "'," & lObjectIndex & ",'" & GLApp.MakeSQLString(strObjectType) & "','" & GLApp.MakeSQLString(strValueType) & "','" & GLApp.MakeSQLString(strValue) & "'," & blVisible & "," & blEnabled & ")"
        If Not ModDTSCall.ExecuteAccess(strSql, True) Then
            blInsertFailed = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' 检查内容
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckSelectValue(ByVal Index As Integer) As Boolean
        ' Checks one row's value box. Blank text is always rejected. After that, only the field's
        ' catalogue Type 4 (must be numeric) and Type 5 (must parse as a date) are checked, and
        ' other types accept any non-blank text. On failure, focus moves to the box.
        If Trim(ModVoucher.lstValue(Index).Text) = "" Then
            ModSysAcc.Alert("请输入比较值。")
            ModVoucher.lstValue(Index).Focus()
            Return False
        Else

            ' The row's field combo must have a selection of 0 or more, because its SelectedIndex
            ' indexes the catalogue directly.
            With g_VchCriteriaFields(ModVoucher.lstfield(Index).SelectedIndex)
                Select Case .Type
                    Case 4
                        If IsNumeric(Trim(ModVoucher.lstValue(Index).Text)) = False Then
                            ModSysAcc.Alert("请输入一个数值。")
                            ModVoucher.lstValue(Index).Focus()
                            Return False
                        End If
                    Case 5
                        If IsDate(Trim(ModVoucher.lstValue(Index).Text)) = False Then
                            ModSysAcc.Alert("请输入一个正确的日期(年/月/日)。")
                            ModVoucher.lstValue(Index).Focus()
                            Return False
                        End If
                End Select
            End With
        End If
        Return True
    End Function

    ''' <summary>
    ''' 保存并确定当前搜索条件
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
        Try

            Dim Index As Integer
            ' Only enabled and visible value boxes are checked, so disabled rows and rows showing
            ' the blank/not-blank placeholder are skipped. The first invalid row ends the click
            ' without building SQL or closing.
            For Index = 0 To MaxlField
                If ModVoucher.lstValue(Index).Enabled = True And ModVoucher.lstValue(Index).Visible = True Then
                    If CheckSelectValue(Index) = False Then
                        Exit Sub
                    End If
                End If

            Next Index

            ' SqlWhere stores the built clause in Utility.strSqlWhere. It handles its own errors
            ' and returns an empty string on failure.
            SqlWhere()

            ' The name saved here is what FillScheme reselects the next time the dialog loads.
            WriteIni("VchSchemeName", Trim(comboScheme.Text), "")
            PubModel.gMainform.VoucherPeriod_Prop(Utility.Period_Prop.m_Checked)

            ' Setting DialogResult on a form shown modally closes it and returns OK to the code
            ' that showed it.
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "12005", "凭证过滤错误。", "")

        End Try
    End Sub

    Private Sub btnSaveScheme_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnSaveScheme.Click
        Try

            With comboScheme
                Dim strSchemeName As String

                ' The current scheme text is offered as the default name in the save dialog. An
                ' empty result means the user cancelled or the save failed, so the list is left
                ' unchanged.
                strSchemeName = SaveScheme(Trim(.Text), True)

                If strSchemeName <> "" Then
                    ' FillScheme(False) refreshes the list without creating a default. Setting
                    ' Text then selects the saved name again, which re-applies it through
                    ' comboScheme_SelectedIndexChanged.
                    FillScheme(False)
                    .Text = strSchemeName
                End If
            End With
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "12007", "另存为方案错误。", "")

        End Try
    End Sub

    ''' <summary>
    ''' 删除当前用户方案
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Private Sub btnDeleteScheme_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnDeleteScheme.Click

        ' The default scheme is protected by name only: any scheme whose trimmed text equals
        ' Cg_strDefaultSchemeName is refused.
        If Trim(comboScheme.Text) = Cg_strDefaultSchemeName Then
            ModSysAcc.Alert("该方案为系统预设方案，不能删除！")
            Exit Sub
        End If

        ' The second button, No, is the default, so pressing Enter does not delete.
        If MessageBox.Show("确定要删除过滤方案 [" & Trim(comboScheme.Text) & "] 吗？", "信息提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
            Exit Sub
        End If

        ' After a delete the rows are cleared first. If no schemes remain, FillScheme then
        ' recreates the default from these cleared rows. Selecting index 0 re-applies the first
        ' scheme in the list.
        If DeleteScheme() Then
            Call lstFieldAllClear()
            Call FillScheme()
            Me.comboScheme.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' 删除当前用户自定义方案
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DeleteScheme() As Boolean
        Dim strSchemeName As String
        Dim strSql As String
        Try

            ' Deletes every row stored under the combo's text for this form's FID and scheme type.
            ' It returns True only when the statement runs successfully.
            strSchemeName = comboScheme.Text


            strSql = "DELETE FROM GLQueryScheme WHERE FID=" & Cm_FID & " AND FSchemeType='" & GLApp.MakeSQLString(Cm_strSchemeType) & "' AND FSchemeName='" & GLApp.MakeSQLString(strSchemeName) & "'"
            If Not ModDTSCall.ExecuteAccess(strSql, True) Then
                DeleteScheme = False
                Exit Function
            End If
            DeleteScheme = True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "12008", "删除方案失败。", "信息提示")

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Closing without setting DialogResult returns Cancel to the caller, so no new filter is
    ''' reported.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' 重置为默认方案
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Private Sub btnClearAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnClearAll.Click
        Try

            ' Only the on-screen rows are reset. The scheme list and the stored schemes are not
            ' changed.
            Call lstFieldAllClear()
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "12009", "全部清除失败。", "信息提示")

        End Try
    End Sub

    ''' <summary>
    ''' 处理当前Field之后条件可用性
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <param name="Value"></param>
    ''' <remarks></remarks>
    Private Sub lstEnabled(ByRef Index As Integer, ByRef Value As Boolean)
        ' Turns on or off this row's comparison and value boxes. For rows 0 to 4 it also toggles
        ' the connector after the row and the next row's field combo. Row 5 has neither, which is
        ' why the range check is there.
        ModVoucher.lstCompare(Index).Enabled = Value
        ModVoucher.lstValue(Index).Enabled = Value
        If Not Index < 0 And Index < MaxlField Then
            ModVoucher.lstMore(Index).Enabled = Value  '下一个连接符
            If Value Then
                ' When enabling, the connector's selection is set again to the item matching its
                ' current text. When disabling, the selection is cleared.
                ModVoucher.lstMore(Index).SelectedIndex = ModVoucher.lstMore(Index).FindString(ModVoucher.lstMore(Index).Text)
            Else
                ModVoucher.lstMore(Index).SelectedIndex = -1
            End If
            ModVoucher.lstfield(Index + 1).Enabled = Value
            ModVoucher.lstfield(Index + 1).BackColor = System.Drawing.Color.White
        End If
    End Sub

    Private Sub lstFieldAllClear()
        Dim i As Integer

        ' Resets all six rows. Row 0 keeps an enabled field combo set to "(无)", and every other
        ' control is cleared and disabled. If row 0 was on another item, setting 0 raises its
        ' SelectedIndexChanged, and that handler calls this method once more. Inside that call row
        ' 0 is already 0, so no further event fires.
        For i = 0 To MaxlField
            If Not i > 0 Then
                ModVoucher.lstfield(i).SelectedIndex = 0
            Else
                ModVoucher.lstfield(i).SelectedIndex = -1
                ModVoucher.lstfield(i).Enabled = False
            End If
            ModVoucher.lstCompare(i).SelectedIndex = -1
            ModVoucher.lstCompare(i).Enabled = False
            ModVoucher.lstValue(i).SelectedIndex = -1
            ModVoucher.lstValue(i).Enabled = False
            ' Switching back to DropDownList means only list items can be picked until a field is
            ' chosen again.
            ModVoucher.lstValue(i).DropDownStyle = ComboBoxStyle.DropDownList
            If i <= (MaxlField - 1) Then
                ModVoucher.lstMore(i).SelectedIndex = -1
                ModVoucher.lstMore(i).Enabled = False
            End If
        Next i
    End Sub

    Private Sub lstFieldSelectIndexChanged(ByVal Index As Integer)
        Dim vIndex As Integer
        Dim i As Integer
        Dim strTemp As String

        Try
            vIndex = 0
            vIndex = ModVoucher.lstfield(Index).SelectedIndex
            ' Choosing "(无)" in row 0 resets every row. In a later row it clears that row's
            ' comparison and value and disables all rows after it. The row's own field combo stays
            ' enabled so a field can be picked again.
            If vIndex = 0 Then
                If Index = 0 Then
                    Call lstFieldAllClear()
                ElseIf Index > 0 Then
                    For i = Index To MaxlField
                        If i > Index Then
                            ModVoucher.lstfield(i).Enabled = False
                            ModVoucher.lstfield(i).SelectedIndex = -1
                        End If

                        ModVoucher.lstCompare(i).SelectedIndex = -1
                        ModVoucher.lstCompare(i).Enabled = False
                        ModVoucher.lstValue(i).SelectedIndex = -1
                        ModVoucher.lstValue(i).Enabled = False
                        ModVoucher.lstValue(i).DropDownStyle = ComboBoxStyle.DropDownList
                        If i <= (MaxlField - 1) Then
                            ModVoucher.lstMore(i).SelectedIndex = -1
                            ModVoucher.lstMore(i).Enabled = False
                        End If
                    Next i
                    GoTo tag_exit
                End If
                GoTo tag_exit
            End If
            ' A real field is chosen, so this row and the link to the next row are enabled. The
            ' comparison list and value box are then set up according to the field's catalogue
            ' index. The numbers passed to FillCompList and FillValList are list codes defined in
            ' ModVoucher.
            Call lstEnabled(Index, True)
            ModVoucher.lstValue(Index).Focus()
            Select Case vIndex
                Case 0
                    Call lstEnabled(Index, False)
                    ModVoucher.lstCompare(Index).SelectedIndex = -1
                    ModVoucher.lstValue(Index).SelectedIndex = -1
                    ModVoucher.lstValue(Index).DropDownStyle = ComboBoxStyle.DropDownList
                Case 1  '日期类型
                    ' Date field: a free-text box is pre-filled with the first day of the current
                    ' system period.
                    ModVoucher.FillCompList(ModVoucher.lstCompare(Index), 5)
                    ModVoucher.FillValList(ModVoucher.lstValue(Index), 1)
                    ModVoucher.lstValue(Index).DropDownStyle = ComboBoxStyle.Simple

                    strTemp = GLApp.glGetSysParam(SysParam.glPeriod)
                    ' A one-digit period is zero-padded, so period "3" gives the text
                    ' "<year>-03-01".
                    If strTemp.Length < 2 Then strTemp = "0" & strTemp
                    ModVoucher.lstValue(Index).Text = GLApp.glGetSysParam(SysParam.glYear) & "-" & strTemp & "-01"
                Case 3  '2=下拉框加上指定的选项
                    ModVoucher.FillCompList(ModVoucher.lstCompare(Index), 4)
                    ModVoucher.lstValue(Index).DropDownStyle = ComboBoxStyle.DropDownList
                    ModVoucher.FillValList(ModVoucher.lstValue(Index), 3)
                Case 4  '3=下拉框选项有 是 和 否
                    ModVoucher.FillCompList(ModVoucher.lstCompare(Index), 1)
                    ModVoucher.lstValue(Index).DropDownStyle = ComboBoxStyle.DropDownList
                    ModVoucher.FillValList(ModVoucher.lstValue(Index), 4)
                ' Numeric fields get an empty free-text box. lstValue0_KeyPress limits which keys
                ' can be typed into it.
                Case 2, 5, 9, 10, 11, 12, 15, 16 '4=所有可比关系，值类型是不定的
                    ModVoucher.FillCompList(ModVoucher.lstCompare(Index), 4)
                    ModVoucher.lstValue(Index).DropDownStyle = ComboBoxStyle.Simple
                    ModVoucher.lstValue(Index).Text = ""
                ' Account field: free text. F7 in the value box opens the account picker (see
                ' lstValue0_KeyDown).
                Case 7
                    ModVoucher.FillCompList(ModVoucher.lstCompare(Index), 3)
                    ModVoucher.lstValue(Index).DropDownStyle = ComboBoxStyle.Simple
                    ModVoucher.lstValue(Index).Text = ""
                ' Currency field: the value is picked from a list. SqlWhere turns the chosen text
                ' into an ID through GLApp.GetCyIDFromList.
                Case 8  '1=币别，要加载币别Account Object的列表
                    ModVoucher.FillCompList(ModVoucher.lstCompare(Index), 2)
                    ModVoucher.lstValue(Index).DropDownStyle = ComboBoxStyle.DropDownList
                    ModVoucher.FillValList(ModVoucher.lstValue(Index), 8)
                Case 6, 13, 14, 20 '5=文本类型，仅相等或不相等
                    ModVoucher.FillCompList(ModVoucher.lstCompare(Index), 1)
                    ModVoucher.lstValue(Index).DropDownStyle = ComboBoxStyle.Simple
                    ModVoucher.lstValue(Index).Text = ""
                Case 17
                    ModVoucher.FillCompList(ModVoucher.lstCompare(Index), 1)
                    ModVoucher.lstValue(Index).DropDownStyle = ComboBoxStyle.DropDownList
                    ModVoucher.FillValList(ModVoucher.lstValue(Index), 17)
                Case 18
                    ModVoucher.FillCompList(ModVoucher.lstCompare(Index), 1)
                    ModVoucher.lstValue(Index).DropDownStyle = ComboBoxStyle.DropDownList
                    ModVoucher.FillValList(ModVoucher.lstValue(Index), 18)
                Case 19
                    ModVoucher.FillCompList(ModVoucher.lstCompare(Index), 1)
                    ModVoucher.lstValue(Index).DropDownStyle = ComboBoxStyle.DropDownList
                    ModVoucher.FillValList(ModVoucher.lstValue(Index), 19)
                Case 21
                    ModVoucher.FillCompList(ModVoucher.lstCompare(Index), 1)
                    ModVoucher.lstValue(Index).DropDownStyle = ComboBoxStyle.DropDownList
                    ModVoucher.FillValList(ModVoucher.lstValue(Index), 21)
            End Select

' Both GoTo statements jump here to skip the field setup while staying inside the Try block.
tag_exit:

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "12012", "内容加载处理失败。", "")

        End Try
    End Sub

    ''' <summary>
    ''' 应用方案
    ''' </summary>
    ''' <param name="strSchemeName"></param>
    ''' <remarks></remarks>
    Private Sub ApplyScheme(ByVal strSchemeName As String)
        Dim rsTemp As System.Data.DataTable
        Dim strSelect As String

        Dim rowsMore(), rowsfield(), rowsCompare(), rowsValue() As DataRow
        Dim rowMore, rowField, rowCompare, rowValue As DataRow

        Dim i As Integer

        Try
            ' Applies a stored scheme to the rows. One query loads every row of the scheme, and
            ' DataTable.Select then splits them by control name.
            strSelect = "SELECT FSchemeName,FFilterOrSorter,FObjectName,FObjectIndex,FObjectType,FValueType,FValue,FVisible,FEnabled" & _
                        " FROM GLQueryScheme " & _
                        "  WHERE FSchemeType='" & GLApp.MakeSQLString(Cm_strSchemeType) & "'" & _
                        " AND FSchemeName='" & GLApp.MakeSQLString(strSchemeName) & "' AND FID=" & Cm_FID
            rsTemp = ModDTSCall.SelectRecord(strSelect).Tables(0)
            If rsTemp IsNot Nothing Then

                strObjectName = "lstMore"
                ' blFilterOrSorter is concatenated as True or False, so the filter reads like
                ' "FFilterOrSorter=True AND FObjectName='lstMore'".
                rowsMore = rsTemp.Select("FFilterOrSorter=" & blFilterOrSorter & " AND FObjectName='" & GLApp.MakeSQLString(strObjectName) & "'")

                If rowsMore.Length > 0 Then

                    ' The i-th row that Select returns goes to control i, and FObjectIndex is not
                    ' read. The mapping therefore follows the order of the returned rows.
                    For i = 0 To rowsMore.Length - 1
                        rowMore = rowsMore(i)
                        lObjectIndex = i
                        strObjectType = rowMore.Item("FObjectType")
                        strValueType = rowMore.Item("FValueType")
                        strValue = rowMore.Item("FValue")
                        blVisible = rowMore.Item("FVisible")
                        blEnabled = rowMore.Item("FEnabled")
                        With ModVoucher.lstMore(i)
                            .Enabled = blEnabled
                            .Visible = blVisible
                            ' A connector stored as disabled or hidden has its text and selection
                            ' cleared instead of getting the stored text.
                            If blEnabled And blVisible Then
                                .Text = strValue
                            Else
                                .Text = ""
                                .SelectedIndex = -1
                            End If
                        End With
                    Next i
                End If

                ' Fields are applied before comparisons and values. Setting a field's text can
                ' raise its SelectedIndexChanged, whose handler fills and resets that row's
                ' comparison list and value box, so those must be written afterwards.
                blFilterOrSorter = True
                strObjectName = "lstField"
                rowsfield = rsTemp.Select("FFilterOrSorter=" & blFilterOrSorter & " AND FObjectName='" & GLApp.MakeSQLString(strObjectName) & "'")
                If rowsfield.Length > 0 Then
                    For i = 0 To rowsfield.Length - 1
                        rowField = rowsfield(i)
                        lObjectIndex = i
                        strObjectType = rowField.Item("FObjectType")
                        strValueType = rowField.Item("FValueType")
                        strValue = rowField.Item("FValue")
                        blVisible = rowField.Item("FVisible")
                        blEnabled = rowField.Item("FEnabled")
                        With ModVoucher.lstfield(i)
                            .Enabled = blEnabled
                            .Visible = blVisible
                            If blEnabled And blVisible Then
                                ' A blank stored field text clears the selection rather than
                                ' matching an item.
                                If Trim(strValue) = "" Then
                                    .SelectedIndex = -1
                                Else
                                    .Text = strValue
                                End If
                            Else
                                .Text = ""
                                .SelectedIndex = -1
                            End If
                        End With
                    Next i
                End If

                blFilterOrSorter = True
                strObjectName = "lstCompare"
                rowsCompare = rsTemp.Select("FFilterOrSorter=" & blFilterOrSorter & " AND FObjectName='" & GLApp.MakeSQLString(strObjectName) & "'")
                If rowsCompare.Length > 0 Then
                    For i = 0 To rowsCompare.Length - 1
                        rowCompare = rowsCompare(i)
                        lObjectIndex = i
                        strObjectType = rowCompare.Item("FObjectType")
                        strValueType = rowCompare.Item("FValueType")
                        strValue = rowCompare.Item("FValue")
                        blVisible = rowCompare.Item("FVisible")
                        blEnabled = rowCompare.Item("FEnabled")
                        With ModVoucher.lstCompare(i)
                            .Enabled = blEnabled
                            .Visible = blVisible
                            If blEnabled And blVisible Then
                                .Text = strValue
                            Else
                                .Text = ""
                                .SelectedIndex = -1
                            End If
                        End With
                    Next i
                End If

                ' Values come last, after the field and comparison handlers have set each value
                ' box's style and list.
                blFilterOrSorter = True
                strObjectName = "lstValue"
                rowsValue = rsTemp.Select("FFilterOrSorter=" & blFilterOrSorter & " AND FObjectName='" & GLApp.MakeSQLString(strObjectName) & "'")
                If rowsValue.Length > 0 Then
                    For i = 0 To rowsValue.Length - 1
                        rowValue = rowsValue(i)
                        lObjectIndex = i
                        strObjectType = rowValue.Item("FObjectType")
                        strValueType = rowValue.Item("FValueType")
                        strValue = rowValue.Item("FValue")
                        blVisible = rowValue.Item("FVisible")
                        blEnabled = rowValue.Item("FEnabled")
                        ' The placeholder is hidden first. The else branch below shows it only
                        ' when the stored value box was disabled or hidden.
                        ModVoucher.TemplstValue(i).Visible = False '保证一定为不可见
                        With ModVoucher.lstValue(i)
                            .Enabled = blEnabled
                            .Visible = blVisible
                            If blEnabled And blVisible Then
                                .Text = strValue
                            Else
                                ' This is the state SaveScheme records for "blank" or "not blank"
                                ' comparisons, so the placeholder takes the value box's place
                                ' again.
                                ModVoucher.lstValue(i).Visible = False
                                ModVoucher.TemplstValue(i).Visible = True
                                .Text = ""
                                .SelectedIndex = -1
                            End If
                        End With
                    Next i
                End If
                rsTemp = Nothing
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "12010", "应用方案失败。", "")

        End Try
    End Sub

    Private Sub comboScheme_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboScheme.SelectedIndexChanged
        ' Every change of the selected scheme, including those made by FillScheme and
        ' btnSaveScheme, re-applies the scheme to the rows at once.
        Call ApplyScheme(Trim(comboScheme.Text))
    End Sub

    ''' <summary>
    ''' 根据比较值重置内容Combo
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Private Sub lstField0_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstField4.SelectedIndexChanged, lstField3.SelectedIndexChanged, lstField2.SelectedIndexChanged, lstField1.SelectedIndexChanged, lstField0.SelectedIndexChanged, lstField5.SelectedIndexChanged
        ' One handler serves all six field combos. The combo's Tag is used as its row index into
        ' ModVoucher's arrays.
        Dim Index As Integer = CType(eventSender, System.Windows.Forms.ComboBox).Tag

        Call lstFieldSelectIndexChanged(Index)

    End Sub

    ''' <summary>
    ''' 根据比较值重置内容Combo
    ''' </summary>
    ''' <param name="iindex">比较内容Combo的索引</param>
    ''' <remarks></remarks>
    Private Sub LstCompareSelectIndexChanged(ByRef iindex As Integer)
        ' "Blank" and "not blank" need no value, so the placeholder box takes the value box's
        ' place. This also makes btnOK skip validating that row. Any other comparison brings back
        ' the real value box, enabled.
        If Trim(ModVoucher.lstCompare(iindex).Text) = ModVoucher.BLANK Or Trim(ModVoucher.lstCompare(iindex).Text) = ModVoucher.NOTBLANK Then
            ModVoucher.lstValue(iindex).Visible = False
            ModVoucher.TemplstValue(iindex).Visible = True
        Else
            ModVoucher.TemplstValue(iindex).Visible = False
            ModVoucher.lstValue(iindex).Visible = True
            ModVoucher.lstValue(iindex).Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' 设定过滤返回Where语句
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SqlWhere() As String
        ' Reads the six rows into local criteria and then builds Utility.strSqlWhere from them,
        ' and also returns the clause. It returns an empty string on error.
        Dim vchCriteriaFilter(MaxlField + 1) As ModVoucher.T_FilterCRITERIA
        Dim i As Integer
        Dim strValue, strWhere As String 'strWhere表示String类型的Where语句
        Dim strLeftInsert As String
        Dim Str As String
        Try
            For i = 0 To MaxlField
                ' Only rows with a real field are read. A row's connector is stored only when the
                ' next row also has a field, so in all other cases More stays 0.
                If ModVoucher.lstfield(i).SelectedIndex > 0 Then

                    vchCriteriaFilter(i).Field = ModVoucher.lstfield(i).SelectedIndex
                    vchCriteriaFilter(i).Compare = ModVoucher.lstCompare(i).SelectedIndex
                    vchCriteriaFilter(i).Value = ModVoucher.lstValue(i).Text
                    If i < MaxlField Then
                        If ModVoucher.lstfield(i + 1).SelectedIndex > 0 Then
                            vchCriteriaFilter(i).More = ModVoucher.lstMore(i).SelectedIndex
                        End If
                    End If

                End If
            Next i
            Utility.strSqlWhere = ""
            strLeftInsert = ""
            ' The second pass builds the clause row by row, appending one condition per row.
            For i = 0 To MaxlField

                ' Assembly stops at the first row without a field, so conditions after an empty
                ' row are not used.
                If vchCriteriaFilter(i).Field <= 0 Then Exit For
                strWhere = ""
                strValue = ""
                ' Len is used as a Boolean, so any non-blank value fills both forms below. A blank
                ' value leaves strWhere empty, and only the blank/not-blank cases ignore it.
                If Len(Trim(CType(vchCriteriaFilter(i).Value, String))) Then
                    ' Pattern used for the Like cases: single quotes are doubled and the value is
                    ' wrapped as '%value%'.
                    strValue = " '%" & Replace(CType(vchCriteriaFilter(i).Value, String), "'", "''") & "%' "
                    If vchCriteriaFilter(i).Field = 8 Then
                        strWhere = "'" & GLApp.GetCyIDFromList(CType(vchCriteriaFilter(i).Value, String), "") & "'"
                    Else
                        strWhere = "'" & ModDTSCall.CheckSQL(CType(vchCriteriaFilter(i).Value, String)) & "'"
                    End If
                    ' Numeric fields with numeric text are written unquoted through Val. Date
                    ' fields with valid dates are written as #yyyy-MM-dd# literals. Otherwise the
                    ' quoted form from above is kept.
                    If g_VchCriteriaFields(vchCriteriaFilter(i).Field).Type = 4 Then
                        If IsNumeric(vchCriteriaFilter(i).Value) Then
                            strWhere = " " & Val(vchCriteriaFilter(i).Value) & " "
                        End If
                    ElseIf g_VchCriteriaFields(vchCriteriaFilter(i).Field).Type = 5 Then
                        If IsDate(vchCriteriaFilter(i).Value) Then
                            strWhere = " #" & Format(DateValue(vchCriteriaFilter(i).Value), "yyyy-MM-dd") & "# "
                        End If
                    End If
                End If

                ' The joining word comes from the previous row's connector. For example, row 0
                ' "原币金额 > 100" with connector "且", then row 1 "结算号 contains AB" builds " Where
                ' T.AmountFor >  100 " followed by " And T.SettleNo Like  '%AB%'  ", where T is
                ' that entry's Table.
                If i = 0 Then
                    Str = " Where "
                ElseIf vchCriteriaFilter(i - 1).More = 0 Then
                    Str = " And " '之前的“或者”选项 
                Else
                    Str = " OR "
                End If

                ' The meaning of the comparison index depends on the field type, because each type
                ' gets a different comparison list. For type 1, for example, 2 and 3 are blank and
                ' not blank, while for types 4 and 5 they are > and >=.
                Select Case g_VchCriteriaFields(vchCriteriaFilter(i).Field).Type
                    Case 1  '文本类
                        Select Case vchCriteriaFilter(i).Compare
                            Case 0 ' = 
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & " " & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " = " & strWhere
                            Case 1 ' <>
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & "(" & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " <> " & strWhere & ") "
                            Case 2 ' 空白
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & " (" & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & ")='' "
                            Case 3 ' 不空白
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & " (" & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & ")<>'' "
                            Case 4 ' 包含
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " Like " & strValue & " "
                            Case 5 ' 不包含
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & "(" & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " Not Like " & strValue & ") "
                        End Select
                    Case 4, 5 '数量，金额
                        Select Case vchCriteriaFilter(i).Compare
                            Case 0 ' =
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & " " & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " = " & strWhere
                            Case 1 ' <>
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & "(" & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " <> " & strWhere & ") "
                            Case 2 ' >
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " > " & strWhere
                            Case 3 ' >=
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " >= " & strWhere
                            Case 4 ' <
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " < " & strWhere
                            Case 5 ' <=
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " <= " & strWhere
                            Case 6 ' 包含
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " Like " & strValue & " "
                            Case 7 ' 不包含
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & "(" & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " Not Like " & strValue & ") "
                        End Select
                    Case 3 '会计科目或币别ID
                        Select Case vchCriteriaFilter(i).Compare
                            Case 0 ' =
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & " " & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " = " & strWhere
                            Case 1 ' < >
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & "(" & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " <> " & strWhere & ") "
                            Case 2 ' >
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " > " & strWhere
                            Case 3 ' >=
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " >= " & strWhere
                            Case 4 ' <
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " < " & strWhere
                            Case 5 ' <=
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " <= " & strWhere
                            Case 6 ' 空
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & " (" & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & ")='' "
                            Case 7 '不空
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & " (" & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & ")<>'' "
                            Case 8 ' 包含
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " Like " & strValue & " "
                            Case 9 ' 不包含
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & "(" & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " Not Like " & strValue & ") "
                        End Select
                    Case 2, 6 '币别 (5)文本类型
                        Select Case vchCriteriaFilter(i).Compare
                            Case 0 ' = 
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & " " & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " = " & strWhere
                            Case 1 ' <>
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & "(" & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & " <> " & strWhere & ") "
                            Case 2 ' 空
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & " (" & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & ")='' "
                            Case 3 ' 不空
                                Utility.strSqlWhere = Utility.strSqlWhere & Str & " (" & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field & ")<>'' "
                        End Select
                End Select

                strLeftInsert = strLeftInsert & "," & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Table & "." & g_VchCriteriaFields(vchCriteriaFilter(i).Field).Field
                Mid(strLeftInsert, 1, 1) = " "

            Next i
            ' The clause is both stored in Utility.strSqlWhere and returned. If no row has a
            ' field, it is an empty string.
            SqlWhere = Utility.strSqlWhere
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "12011", "过滤条件失败。", "")

            SqlWhere = ""
        End Try
    End Function

    Private Sub lstCompare0_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCompare4.SelectedIndexChanged, lstCompare3.SelectedIndexChanged, lstCompare2.SelectedIndexChanged, lstCompare1.SelectedIndexChanged, lstCompare0.SelectedIndexChanged, lstCompare5.SelectedIndexChanged
        ' Shared handler for all six comparison combos. The combo's Tag is passed on as the row
        ' index.
        Call LstCompareSelectIndexChanged(CType(eventSender, System.Windows.Forms.ComboBox).Tag)
    End Sub
    Private Sub lstValue0_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstValue4.KeyDown, lstValue3.KeyDown, lstValue0.KeyDown, lstValue5.KeyDown, lstValue1.KeyDown, lstValue2.KeyDown
        ' This only acts when the row's field is catalogue item 7 (会计科目). F7 opens the account
        ' picker, and the account it leaves in Utility.ResultAccountID is copied into the value
        ' box.
        If ModVoucher.lstfield(CType(eventSender, System.Windows.Forms.ComboBox).Tag).FindString(ModVoucher.lstfield(CType(eventSender, System.Windows.Forms.ComboBox).Tag).Text) = 7 Then
            If eventArgs.KeyCode = System.Windows.Forms.Keys.F7 Then
                Me.Cursor = Cursors.WaitCursor
                GLApp.CallFrmAccount()
                Me.Cursor = Cursors.Default
                ModVoucher.lstValue(CType(eventSender, System.Windows.Forms.ComboBox).Tag).Text = Utility.ResultAccountID
            End If
        End If
    End Sub
    Private Sub lstValue0_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lstValue4.KeyPress, lstValue3.KeyPress, lstValue0.KeyPress, lstValue5.KeyPress, lstValue1.KeyPress, lstValue2.KeyPress
        ' Key errors are ignored, so a key event can never raise an error out of the handler.
        On Error Resume Next
        Select Case ModVoucher.lstfield(CType(eventSender, System.Windows.Forms.ComboBox).Tag).FindString(ModVoucher.lstfield(CType(eventSender, System.Windows.Forms.ComboBox).Tag).Text)
            ' Fields 5 and 11 accept only digits and backspace.
            Case 5, 11  '只能输入数字
                If Char.IsNumber(eventArgs.KeyChar) = True Or Asc(eventArgs.KeyChar) = 8 Then
                    eventArgs.Handled = False
                Else
                    eventArgs.Handled = True
                End If
            ' Decimal fields accept digits, '.', '-', backspace and Enter. A second '.' or '-' is
            ' rejected when the box text already contains one.
            Case 9, 10, 12, 15, 16 '可以输入负数且可以设置小数位数
                If (Char.IsDigit(eventArgs.KeyChar) = True) Or _
                 (eventArgs.KeyChar = ".") Or (eventArgs.KeyChar = "-") Or _
                 (eventArgs.KeyChar = Chr(8)) Or (eventArgs.KeyChar = Chr(13)) Then

                    eventArgs.Handled = False

                    If eventArgs.KeyChar = "." Then
                        eventArgs.Handled = IIf(InStr(CType(eventSender, System.Windows.Forms.ComboBox).Text, ".") > 0, True, False)
                    End If

                    If eventArgs.KeyChar = "-" Then
                        eventArgs.Handled = IIf(InStr(CType(eventSender, System.Windows.Forms.ComboBox).Text, "-") > 0, True, False)
                    End If

                Else
                    eventArgs.Handled = True
                End If
            ' The remaining fields apply no key filtering.
            Case 6, 7, 8 '修改当考虑到最大长度的时候：中英文问题
            Case 13, 14, 20
            Case Else
        End Select
    End Sub

End Class
