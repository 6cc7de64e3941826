' Holds the shared constants, display formats and module-level state used by the ledger and
' voucher report code, along with small helpers for year and period pickers and range pickers. A
' form fills the single shared record g_DataV, then calls GetGroupNameNumber, StrmAcctFullName,
' FormatFDate or getstrBalanceFDC to build display text, so the results depend on whatever was
' stored there last. InitializeYearPeriod loads the pickers from the system-parameter year and the
' newest voucher. The two range helpers keep a start/end pair consistent when iTag is 1 or 2.
Imports System.Data.OleDb

Friend Module Utility
    Public idsEmpty As String = ""
    Public idsDummy As String = "*"
    Public Const StrDC As String = "平"
    Public Const StrDebit As String = "借"
    Public Const StrCredit As String = "贷"
    Public Const strBegBalance As String = "   期 初 余 额"
    Public Const strSumDaysBal As String = "   本 日 合 计"
    Public Const strSumBalance As String = "   本 期 合 计"
    Public Const strYTDBalance As String = "   本 年 累 计"
    Public Const strEndBalance As String = "   期 末 余 额"
    Public Const strPrevNext As String = "   过次页"
    Public Const strPrev As String = "   承前页"

    Public strSqlWhere As String
    Public Const strGlAllCy As String = "综合本位币"
    Public Const strGlAllCyMoreCol As String = "(所有币别)"
    Public Const strAllItem As String = "所有类别多核算"
    Public ResultAccountID As String = String.Empty
    Public glTypeBaseCy As Integer = 0
    Public glTypeForCy As Integer = 1
    Public glTypeAllCy As Integer = 2
    Public glTypeAllCyMoreCol As Integer = 3
    Public idsCurFmt As String = "#,###,###,##0.00;-#,###,###,##0.00;"
    Public idsPriceFmt As String = "#,###,##0.000000;-#,###,##0.000000;"
    Public idsIntCurFmt As String = "###,###,###,###,###"
    Public idsExchrateFmt As String = "######0.0000######"
    Public SetDCLdgColor As UInteger = UInteger.Parse(CStr(14352383))
    Public SetYTDBalLdgColor As UInteger = UInteger.Parse(CStr(13103070))
    Public strSqlVch As String = "select * from V_Voucher"

    Friend Structure FiledValueStruct
        Dim mGroupName As String
        Dim mGroupNum As String
        Dim mExp As String
        Dim mAcctID As String
        Dim mAcctID2 As String
        Dim mFullName As String
        Dim mAcctName As String
        Dim mCyID As String
        Dim mClsID As String
        Dim mDetailID As String
        Dim mAmountFor As Double
        Dim mQuantity As Double
        Dim mUnitPrice As Double
        Dim mExchangeRate As Double
        Dim mSerialNum As String
        Dim mPreparer As String
        Dim mChecker As String
        Dim mPoster As String
        Dim mCashier As String
        Dim mUnit As String
        Dim mSettleType As String
        Dim mSettleNo As String
        Dim mTransNo As String
        Dim mYear As Integer
        Dim mPeriod As Integer
        Dim mAttachments As Integer
        Dim mdtDate As Date
        Dim mBegBal As Double
        Dim mEndBal As Double
        Dim mDebit As Double
        Dim mCredit As Double
        Dim mYTDDebitBal As Double
        Dim mYTDCreditBal As Double
    End Structure
    ''' <summary>
    ''' The formatting functions in this module read only this one shared record, so it must hold
    ''' the current row's values before any of them is called.
    ''' </summary>
    Public g_DataV As FiledValueStruct

    Public Enum Period_Prop
        m_Checked
        m_Visible
    End Enum

    ''' <summary>
    ''' Only t1 and t2 are matched by the range helpers below. Any other iTag value leaves the
    ''' controls untouched.
    ''' </summary>
    Private Enum eTags As Long
        t0 = 0
        t1 = 1
        t2 = 2
        t3 = 3
        t4 = 4
    End Enum

    ''' <summary>
    ''' Sets both year pickers to the system-parameter year. Both month pickers get the period of
    ''' that year's newest voucher, or 1 when the year has none. When sigin &gt; 0, a newest record
    ''' in cn_xj_yhrjz overrides that period. Any exception is logged and shown rather than
    ''' rethrown.
    ''' </summary>
    Public Sub InitializeYearPeriod(ByVal StartMonth As NumericUpDown, _
    ByVal EndMonth As NumericUpDown, ByVal StartYear As NumericUpDown, _
    ByVal EndYear As NumericUpDown, Optional ByRef sigin As Integer = 0)
        '功能:设置会计年停间显示范围
        Try
            Dim strFer As String = GLApp.glGetSysParam(SysParam.glYear)
            Dim iTemp As Integer
            Dim OlefDtbs As DataTable
            '取数据库在用会计年度
            iTemp = 1
            ' A non-numeric year string, or a value outside the picker's current range, throws
            ' here and ends up in the Catch block.
            StartYear.Value = CType(strFer, Decimal)
            EndYear.Value = StartYear.Value
            ' Sorting by date and then group number descending makes "top 1" the latest voucher,
            ' with ties going to the highest group number.
            OlefDtbs = ModDTSCall.SelectRecord("select top 1 period from Voucher" & _
                                        " where fyear=" & CInt(strFer) & _
                                        " order by dtdate Desc,Groupnumber Desc").Tables(0)
            ' An early exit leaves the month pickers unset and the year minimum unchanged.
            If (OlefDtbs Is Nothing) Then Exit Sub
            If OlefDtbs.Rows.Count > 0 Then iTemp = OlefDtbs.Rows(0)("Period")
            StartMonth.Value = CType(iTemp, Decimal)
            EndMonth.Value = StartMonth.Value
            ' The voucher-date table is loaded only once and then reused from GLApp.
            If (GLApp.dtVchDate Is Nothing) Then
                GLApp.dtVchDate = GLApp.getdtVchDate()
            End If
            ' The minimum year comes from the first row only. An empty table throws on Rows(0),
            ' which the Catch block handles.
            StartYear.Minimum = CType(GLApp.dtVchDate.Rows(0)("Fyear"), Decimal)
            EndYear.Minimum = StartYear.Minimum
            If (sigin > 0) Then
                OlefDtbs = ModDTSCall.SelectRecord("select top 1 period from cn_xj_yhrjz" & _
                                            " where fyear=" & CInt(strFer) & _
                                            " order by dtdate Desc,Groupnumber Desc").Tables(0)
                If (OlefDtbs Is Nothing) Then Exit Sub
                If OlefDtbs.Rows.Count > 0 Then
                    iTemp = OlefDtbs.Rows(0)("Period")
                    StartMonth.Value = CType(iTemp, Decimal)
                    EndMonth.Value = StartMonth.Value
                End If
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "28001", "初始化年度、期间错误。", "")
        End Try

    End Sub

    ''' <summary>
    ''' iTag 1 means the start changed, so the end is raised to match. For example, start 5 with end
    ''' 3 makes end 5. iTag 2 means the end changed, so the start is lowered to match.
    ''' </summary>
    Public Sub getNumUpDoLevenlValueChanged(ByVal StartLevenl As NumericUpDown, _
    ByVal EndLevenl As NumericUpDown, ByVal iTag As Integer)
        '功能:设置起始、结束数字范围
        Select Case iTag
            Case eTags.t1
                If StartLevenl.Value > EndLevenl.Value Then
                    EndLevenl.Value = StartLevenl.Value
                End If
            Case eTags.t2
                If EndLevenl.Value < StartLevenl.Value Then
                    StartLevenl.Value = EndLevenl.Value
                End If
        End Select
    End Sub
    ''' <summary>
    ''' When one box receives focus, it copies the other box's text, but only if that text is
    ''' non-blank. iTag 1 copies end into start, and iTag 2 copies start into end.
    ''' </summary>
    Public Sub getcbAcctGotFocus(ByVal StartAcct As ComboBox, ByVal EndAcct As ComboBox, _
    ByVal iTag As Integer)
        '功能:设置起始、结束会计科目范围
        Select Case iTag
            Case eTags.t1
                If Trim(EndAcct.Text) <> "" Then StartAcct.Text = EndAcct.Text
            Case eTags.t2
                If Trim(StartAcct.Text) <> "" Then EndAcct.Text = StartAcct.Text
        End Select
    End Sub
    ''' <summary>
    ''' A one-character string holding the NUL character.
    ''' </summary>
    Public Z_ As String = Chr(0)
    Public Function GetGroupNameNumber() As String
        Dim strGroupNameNumber As String

        ' Group "A" with number "12" gives "A-12". If either part is blank, every hyphen is
        ' removed, including any inside the group name itself.
        strGroupNameNumber = Trim(g_DataV.mGroupName) & "-" & g_DataV.mGroupNum
        If Trim(g_DataV.mGroupName) = "" Or g_DataV.mGroupNum = "" Then
            strGroupNameNumber = strGroupNameNumber.Replace("-", "")
        End If
        ' A blank name with number "0" leaves just "0", which is shown as empty text.
        If strGroupNameNumber = "0" Then
            strGroupNameNumber = idsEmpty
        End If

        ' For a group name that ChkISVchGroup rejects, with number "0", the last two characters
        ' are dropped, so "ABC-0" becomes "ABC".
        If GLApp.ChkISVchGroup(Trim(g_DataV.mGroupName)) = False And _
        g_DataV.mGroupNum = "0" AndAlso strGroupNameNumber <> idsEmpty Then
            GetGroupNameNumber = Left(strGroupNameNumber, Len(strGroupNameNumber) - 2)
        Else
            GetGroupNameNumber = strGroupNameNumber
        End If
    End Function
    Public Function StrmAcctFullName() As String
        ' Account "1001" with name "Cash" gives "[1001]Cash". If either part is empty, every
        ' bracket is stripped, so "[]Cash" becomes "Cash".
        StrmAcctFullName = "[" & g_DataV.mAcctID & "]" & g_DataV.mFullName
        If g_DataV.mAcctID = idsEmpty Or g_DataV.mFullName = idsEmpty Then
            StrmAcctFullName = StrmAcctFullName.Replace("[", "")
            StrmAcctFullName = StrmAcctFullName.Replace("]", "")
        End If
    End Function

    Public Function FormatFDate() As String
        On Error Resume Next
        ' An unset mdtDate holds the Date default and formats as "0001-01-01".
        FormatFDate = Format(g_DataV.mdtDate, "yyyy-MM-dd")
        Return FormatFDate
    End Function
    ''' <summary>
    ''' v is passed ByRef, so the caller's variable receives the gFormat-adjusted value. The sign of
    ''' that value then selects the label: zero gives 平, below zero gives 贷 (for example -3.5), and
    ''' above zero gives 借.
    ''' </summary>
    Public Function getstrBalanceFDC(ByRef v As Double) As String
        Dim strBalanceFDC As String = String.Empty

        v = GLApp.gFormat(v)
        If v = 0 Then
            strBalanceFDC = "平"
        ElseIf v < 0 Then
            strBalanceFDC = "贷"
        Else
            strBalanceFDC = "借"
        End If
        getstrBalanceFDC = strBalanceFDC
    End Function

    Public Structure tpFindStruct
        Dim SetRow As Integer
        Dim CurrRow As Integer
    End Structure
End Module
