''' <summary>
''' Supplies the voucher query screen with the data behind its criteria rows: text labels for
''' comparison operators, record layouts for a criterion and for a searchable field, and the field
''' and operator codes. FillCompList fills a comparison combo box with the operators that suit a
''' field's kind. FillValList fills a value combo box with choices read from the database for the
''' chosen field. Both methods rebuild a combo box passed in by the caller, and each handles its own
''' errors. The module-level ComboBox arrays are shared state that other code fills with the
''' controls of each criteria row.
''' </summary>
Module ModVoucher
    ''' <summary>
    ''' Operator labels shown in the comparison list. Only BLANK and NOTBLANK are Public, so code
    ''' outside this module can match a chosen label against them.
    ''' </summary>
    Private EQ As String = "等于"
    Private NE As String = "不等于"
    Private GT As String = "大于"
    Private GE As String = "大于或等于"
    Private LT As String = "小于"
    Private LE As String = "小于或等于"
    Public BLANK As String = "为空值"
    Public NOTBLANK As String = "不为空值"
    Private LIKES As String = "包含"
    Private NOTLIKE As String = "不包含"
    ''' <summary>
    ''' T_FilterCRITERIA has the same members as T_VCHCRITERIA, so one can be copied into the other
    ''' field by field.
    ''' </summary>
    Public Structure T_FilterCRITERIA
        Dim Field As Integer
        Dim CompareIndex As Integer
        Dim Compare As Integer
        Dim Value As Object
        Dim More As Integer
    End Structure
    Public Structure T_VCHCRITERIA
        Dim Field As Integer
        Dim CompareIndex As Integer
        Dim Compare As Integer
        Dim Value As Object
        Dim More As Integer
    End Structure
    ''' <summary>
    ''' Describes one searchable field: its column, display text, kind, class id and source table,
    ''' which is either TABLE_VOUCHER or TABLE_VOUCHERENTRY.
    ''' </summary>
    Public Structure T_VCHCRITERIAFIELD
        Dim Field As String
        Dim Desc As String
        Dim Type As Integer
        Dim ClsID As Long
        Dim Table As String
    End Structure
    Public TABLE_VOUCHER As String = "Voucher"
    Public TABLE_VOUCHERENTRY As String = "VoucherEntry"
    ''' <summary>
    ''' Declared here but never sized or filled in this module, so it must be filled before any code
    ''' indexes into it.
    ''' </summary>
    Public g_VchCriteriaFields() As T_VCHCRITERIAFIELD
    ''' <summary>
    ''' FillValList compares a combo box index directly against these values, so the order of field
    ''' entries in that combo box must match this numbering.
    ''' </summary>
    Public Enum eFIELD_TYPE
        FIELD_NONE = 0
        FIELD_DATE = 1
        FIELD_Year = 2
        FIELD_Period = 3
        FIELD_GROUP = 4
        FIELD_NUM = 5
        FIELD_EXP = 6
        FIELD_ACCTID = 7
        FIELD_CYID = 8
        FIELD_FCYAMT = 9
        FIELD_EXCHRATE = 10
        FIELD_QTY = 11
        FIELD_PRICE = 12
        FIELD_SETTLECODE = 13
        FIELD_SETTLENUM = 14
        FIELD_DEBIT = 15
        FIELD_CREDIT = 16
        FIELD_PREPARER = 17
        FIELD_CHECKER = 18
        FIELD_POSTER = 19
        FIELD_TRANSID = 20
        FIELD_CLSID = 21
    End Enum
    ''' <summary>
    ''' FillCompList adds labels in the order EQ, NE, GT, GE, LT, LE for numbers and dates, so list
    ''' indexes 0 to 5 there equal cmpEQ to cmpLE. For text fields, index 2 is BLANK, which is not
    ''' cmpGT.
    ''' </summary>
    Public Enum eCmpType
        cmpEQ = 0
        cmpNE = 1
        cmpGT = 2
        cmpGE = 3
        cmpLT = 4
        cmpLE = 5
        cmpBLANK = 6
        cmpNOTBLANK = 7
        cmpLIKE = 8
        cmpNOTLIKE = 9
    End Enum
    ''' <summary>
    ''' These are the values FillCompList uses as fType. An fType with no matching case leaves the
    ''' list empty.
    ''' </summary>
    Public Enum VchCriteriaFieldConts
        typText = 1
        typCode = 2
        typAcct = 3
        typNumber = 4
        typDate = 5
        typNone = 6
    End Enum
    ''' <summary>
    ''' The arrays start empty rather than Nothing, so their Length can be read before any controls
    ''' are added.
    ''' </summary>
    Public lstfield() As ComboBox = {}
    Public lstMore() As ComboBox = {}
    Public lstCompare() As ComboBox = {}
    Public lstValue() As ComboBox = {}
    Public TemplstValue() As ComboBox = {}
    ''' <summary>
    ''' Rebuilds the operator list for one field kind. For example, typCode gets four labels (EQ,
    ''' NE, BLANK, NOTBLANK) and typAcct gets all ten.
    ''' </summary>
    Sub FillCompList(ByVal lst As ComboBox, ByVal fType As Integer)
        Try
            If lst.Items.Count > 0 Then
                lst.Items.Clear()
            End If
            With lst
                Select Case fType
                    Case VchCriteriaFieldConts.typText
                        .Items.Add(EQ)
                        .Items.Add(NE)
                        .Items.Add(BLANK)
                        .Items.Add(NOTBLANK)
                        .Items.Add(LIKES)
                        .Items.Add(NOTLIKE)
                    Case VchCriteriaFieldConts.typNumber, VchCriteriaFieldConts.typDate
                        .Items.Add(EQ)
                        .Items.Add(NE)
                        .Items.Add(GT)
                        .Items.Add(GE)
                        .Items.Add(LT)
                        .Items.Add(LE)
                    Case VchCriteriaFieldConts.typAcct
                        .Items.Add(EQ)
                        .Items.Add(NE)
                        .Items.Add(GT)
                        .Items.Add(GE)
                        .Items.Add(LT)
                        .Items.Add(LE)
                        .Items.Add(BLANK)
                        .Items.Add(NOTBLANK)
                        .Items.Add(LIKES)
                        .Items.Add(NOTLIKE)
                    Case VchCriteriaFieldConts.typCode, VchCriteriaFieldConts.typNone
                        .Items.Add(EQ)
                        .Items.Add(NE)
                        .Items.Add(BLANK)
                        .Items.Add(NOTBLANK)
                End Select
                ' Reselects the first new item whose text begins with the combo box's current
                ' Text. If FindString finds no match it returns -1, which leaves nothing selected.
                .SelectedIndex = lst.FindString(lst.Text)
            End With
        Catch ex As Exception
            ' The error is logged and shown to the user but not rethrown, so the caller goes on
            ' with a list that may be only partly filled.
            Call WriteErrorLogs(ex.ToString)
            Call MsgShow(ex, "13001", "填充比较关系失败。", "")
        End Try
    End Sub
    ''' <summary>
    ''' Loads the choices for the field at ListIndex. A negative index, meaning nothing is selected,
    ''' returns before the list is cleared, so old values stay.
    ''' </summary>
    Sub FillValList(ByVal lstVal As ComboBox, ByVal ListIndex As Integer)
        Try
            If ListIndex < 0 Then
                Exit Sub
            End If
            Dim rslt As DataTable = Nothing
            Dim Items As String
            Dim i As Integer
            ' The list is cleared before any query runs, so if a query returns no rows, the early
            ' Exit Sub leaves the list empty.
            lstVal.Items.Clear()
            With lstVal
                Select Case ListIndex
                    Case eFIELD_TYPE.FIELD_CYID
                        rslt = GLApp.getdtCy()
                        If rslt IsNot Nothing Then
                            If rslt.Rows.Count = 0 Then
                                Exit Sub
                            End If
                            For i = 0 To rslt.Rows.Count - 1
                                Items = GLApp.VIsDBNulls(rslt.Rows(i)("CurrencyName"), 0)
                                ' Every currency is listed except the one whose trimmed name
                                ' matches this fixed label.
                                If Trim(Items) <> "综合本位币" Then
                                    .Items.Add(Items)
                                End If
                            Next
                            rslt = Nothing
                        End If
                    Case eFIELD_TYPE.FIELD_Period
                        ' Reads the distinct periods from V_Vchdate. The query itself does not
                        ' sort them, so they appear in the order the database returns them.
                        Dim rslts As DataTable = SelectRecord("select distinct Period from V_Vchdate").Tables(0)
                        If rslts Is Nothing Then
                            Exit Sub
                        ElseIf rslts.Rows.Count = 0 Then
                            Exit Sub
                        End If
                        Dim j As Integer = 0
                        Dim rValue As Integer = 0
                        For j = 0 To rslts.Rows.Count - 1
                            rValue = GLApp.VIsDBNulls(rslts.Rows(j)("Period"), 1)
                            ' Only positive period values are added, so zero or negative results
                            ' never show up as choices.
                            If rValue > 0 Then
                                .Items.Add(rValue)
                            End If
                        Next j
                        rslts = Nothing
                    Case eFIELD_TYPE.FIELD_GROUP
                        rslt = SelectRecord("select * from VoucherGroup").Tables(0)
                        If rslt Is Nothing Then
                            Exit Sub
                        ElseIf rslt.Rows.Count = 0 Then
                            Exit Sub
                        End If
                        For i = 0 To rslt.Rows.Count - 1
                            ' Group names equal to Utility.idsEmpty are skipped. Preparer, checker
                            ' and poster names that follow are added without this check.
                            If GLApp.VIsDBNulls(rslt.Rows(i)("GroupName"), 0) <> Utility.idsEmpty Then
                                .Items.Add(GLApp.VIsDBNulls(rslt.Rows(i)("GroupName"), 0))
                            End If
                        Next i
                    Case eFIELD_TYPE.FIELD_PREPARER
                        rslt = SelectRecord("select * from V_Preparer").Tables(0)
                        If rslt Is Nothing Then
                            Exit Sub
                        ElseIf rslt.Rows.Count = 0 Then
                            Exit Sub
                        End If
                        For i = 0 To rslt.Rows.Count - 1
                            .Items.Add(GLApp.VIsDBNulls(rslt.Rows(i)("Preparer"), 0))
                        Next
                    Case eFIELD_TYPE.FIELD_CHECKER
                        rslt = SelectRecord("select * from V_Checker").Tables(0)
                        If rslt Is Nothing Then
                            Exit Sub
                        ElseIf rslt.Rows.Count = 0 Then
                            Exit Sub
                        End If
                        For i = 0 To rslt.Rows.Count - 1
                            .Items.Add(GLApp.VIsDBNulls(rslt.Rows(i)("Checker"), 0))
                        Next
                    Case eFIELD_TYPE.FIELD_POSTER
                        rslt = SelectRecord("select * from V_Poster").Tables(0)
                        If rslt Is Nothing Then
                            Exit Sub
                        ElseIf rslt.Rows.Count = 0 Then
                            Exit Sub
                        End If
                        For i = 0 To rslt.Rows.Count - 1
                            .Items.Add(GLApp.VIsDBNulls(rslt.Rows(i)("Poster"), 0))
                        Next
                    ' FIELD_CLSID has no code here, so the list is simply left empty after the
                    ' clear. The field kinds with no Case also end with an empty list.
                    Case eFIELD_TYPE.FIELD_CLSID
                End Select
            End With
        Catch ex As Exception
            ' Same handling as in FillCompList, with a different message code, so the two failures
            ' can be told apart in the logs.
            Call WriteErrorLogs(ex.ToString)
            Call MsgShow(ex, "13002", "比较值加载失败。", "")
        End Try
    End Sub
End Module
