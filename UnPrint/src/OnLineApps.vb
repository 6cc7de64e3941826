' Shows a panel of seven clickable tiles that open the system calculator or one of six online tool
' windows. The Load handler fetches each tile's picture from the embedded "UnPrint.Image"
' resources, lays the tiles out in three rows and adds them to the control. Each tile's
' ConfigSelect event goes to a handler. The calculator tile starts or focuses the calc process.
' Each other tile passes an AppTypes value to CallOnLineApp, which checks the connection and then
' shows the matching form the first time or reactivates the open one on later clicks.
Imports System.Runtime.InteropServices
Public Class OnLineApps
    ''' <summary>
    ''' 在线应用程序类型
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum AppTypes
        ''' <summary>
        ''' Numbering starts at 1, and the calculator has no member here because it runs as an
        ''' external process and not as a form.
        ''' </summary>
        Calendar = 1
        TaxesCalculator
        ICalcExpression
        Lenders
        Kuaidi
        Fapiao
    End Enum

    ''' <summary>
    ''' Every tile is a SetSystemConfig created with its caption; WithEvents lets the Handles
    ''' clauses below receive each tile's ConfigSelect.
    ''' </summary>
    Private WithEvents FCalculator As New SetSystemConfig("系统计算器")
    Private WithEvents FCalendar As New SetSystemConfig("万年历")
    Private WithEvents FTaxesCalculator As New SetSystemConfig("税费计算器")
    Private WithEvents FICalcExpression As New SetSystemConfig("单位换算器")
    Private WithEvents FLenders As New SetSystemConfig("贷款计算器")
    Private WithEvents FKuaidi As New SetSystemConfig("快递100")
    Private WithEvents Ffapiao As New SetSystemConfig("发票查询")

    Private Sub OnLineApps_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim mWidth, mHeight As Integer
            Dim rm As System.Resources.ResourceManager = New System.Resources.ResourceManager("UnPrint.Image", Me.GetType().Assembly)
            ' Each key is cast with DirectCast, so a resource that is not an Image throws, and the
            ' Catch logs it before the layout runs.
            FCalculator.Image = DirectCast(rm.GetObject("F3030_B"), System.Drawing.Image)
            FCalendar.Image = DirectCast(rm.GetObject("F3040_B"), System.Drawing.Image)
            FTaxesCalculator.Image = DirectCast(rm.GetObject("F3290_B"), System.Drawing.Image)
            FICalcExpression.Image = DirectCast(rm.GetObject("F3080_B"), System.Drawing.Image)
            FLenders.Image = DirectCast(rm.GetObject("F3320_B"), System.Drawing.Image)

            FKuaidi.Image = DirectCast(rm.GetObject("kuaidi100"), System.Drawing.Image)
            Ffapiao.Image = DirectCast(rm.GetObject("fapiao"), System.Drawing.Image)

            ' Called only after all seven images have been fetched, because later lookups would
            ' reload the resource set.
            rm.ReleaseAllResources()

            '开始初始化内部控件
            mWidth = (Me.Width - FCalculator.Width * 3) \ 4 - 5
            ' The first-row top margin: with Height 400 and tile height 120, the result is
            ' (400-240)\3-10 = 43.
            mHeight = (Me.Height - FCalculator.Height * 2) \ 3 - 10
            FCalculator.Location = New Point(mWidth, mHeight)
            FCalendar.Location = New Point(FCalculator.Width + 2 * mWidth, mHeight)
            FTaxesCalculator.Location = New Point(FCalculator.Width * 2 + 3 * mWidth, mHeight)

            ' The second row's y is derived from the first row's y, so with the numbers above it
            ' is 43*2+120-55 = 151.
            mHeight = mHeight * 2 + FCalculator.Height - 55
            FICalcExpression.Location = New Point(mWidth, mHeight)
            FLenders.Location = New Point(FCalculator.Width + 2 * mWidth, mHeight)
            FKuaidi.Location = New Point(FCalculator.Width * 2 + 3 * mWidth, mHeight)

            ' The multiplication by 1.5 gives a Double that is converted back to the Integer. With
            ' the numbers above, 151*1.5+120-75 = 271.5, which rounds to even and gives 272. The
            ' third row holds only the invoice tile, in the left column.
            mHeight = mHeight * 1.5 + FCalculator.Height - 75
            Ffapiao.Location = New Point(mWidth, mHeight)
            ' The tiles are added only after they are positioned, so an exception earlier in the
            ' Try leaves the panel without tiles.
            With Controls
                .Add(FCalculator)
                .Add(FCalendar)
                .Add(FTaxesCalculator)
                .Add(FICalcExpression)
                .Add(FLenders)
                .Add(FKuaidi)
                .Add(Ffapiao)
            End With

        Catch ex As Exception
            WriteErrorLogs(ex.ToString())
        End Try
    End Sub

#Region "调用在线程序"

    Private Sub FCalculator_ConfigSelect() Handles FCalculator.ConfigSelect
        Call Calculator()
    End Sub
    Private Sub FCalendar_ConfigSelect() Handles FCalendar.ConfigSelect
        Call CallOnLineApp(AppTypes.Calendar)
    End Sub
    Private Sub FTaxesCalculator_ConfigSelect() Handles FTaxesCalculator.ConfigSelect
        Call CallOnLineApp(AppTypes.TaxesCalculator)
    End Sub

    Private Sub FICalcExpression_ConfigSelect() Handles FICalcExpression.ConfigSelect
        Call CallOnLineApp(AppTypes.ICalcExpression)
    End Sub

    Private Sub FLenders_ConfigSelect() Handles FLenders.ConfigSelect
        Call CallOnLineApp(AppTypes.Lenders)
    End Sub

    Private Sub FKuaidi_ConfigSelect() Handles FKuaidi.ConfigSelect
        Call CallOnLineApp(AppTypes.Kuaidi)
    End Sub
    Private Sub Ffapiao_ConfigSelect() Handles Ffapiao.ConfigSelect
        Call CallOnLineApp(AppTypes.Fapiao)
    End Sub
    ''' <summary>
    ''' 调用在线程序
    ''' </summary>
    ''' <param name="eType">要调用的程序类型</param>
    ''' <remarks></remarks>
    Private Sub CallOnLineApp(ByVal eType As AppTypes)
        Try
            ' If the connection check fails, no form is created or shown.
            If Not ConnectIneternet(True) Then Exit Sub
            Select Case eType
                Case AppTypes.Calendar
                    ' A new form is constructed on every click. It is shown only when the type's
                    ' sign flag is False. Otherwise it is passed to CallFrmApp, which activates an
                    ' already open instance instead.
                    Dim _frm As New FrmCalendar
                    If FrmCalendar.sign = False Then
                        _frm.Show()
                        ' Setting sign right after Show makes later clicks take the reactivation
                        ' path. While sign stays True, a click opens nothing new.
                        FrmCalendar.sign = True
                        Exit Sub
                    Else
                        CallFrmApp(AppTypes.Calendar, _frm)
                    End If
                Case AppTypes.ICalcExpression
                    Dim _frm As New FrmICalcExpression
                    If FrmICalcExpression.sign = False Then
                        _frm.Show()
                        FrmICalcExpression.sign = True
                        Exit Sub
                    Else
                        CallFrmApp(AppTypes.ICalcExpression, _frm)
                    End If
                Case AppTypes.TaxesCalculator
                    Dim _frm As New FrmTaxesCalculator
                    If FrmTaxesCalculator.sign = False Then
                        _frm.Show()
                        FrmTaxesCalculator.sign = True
                        Exit Sub
                    Else
                        CallFrmApp(AppTypes.TaxesCalculator, _frm)
                    End If
                Case AppTypes.Lenders
                    Dim _frm As New FrmLenders
                    If FrmLenders.sign = False Then
                        _frm.Show()
                        FrmLenders.sign = True
                        Exit Sub
                    Else
                        CallFrmApp(AppTypes.Lenders, _frm)
                    End If
                Case AppTypes.Kuaidi
                    Dim _frm As New Frmkuaidi
                    If Frmkuaidi.sign = False Then
                        _frm.Show()
                        Frmkuaidi.sign = True
                        Exit Sub
                    Else
                        CallFrmApp(AppTypes.Kuaidi, _frm)
                    End If
                Case AppTypes.Fapiao
                    Dim _frm As New Frmfapiao
                    If Frmfapiao.sign = False Then
                        _frm.Show()
                        Frmfapiao.sign = True
                        Exit Sub
                    Else
                        CallFrmApp(AppTypes.Fapiao, _frm)
                    End If

            End Select

        Catch ex As Exception
            WriteErrorLogs(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' 打开在线应用程序窗体
    ''' </summary>
    ''' <param name="eType"></param>
    ''' <param name="_frm"></param>
    ''' <remarks></remarks>
    Private Sub CallFrmApp(ByVal eType As AppTypes, ByVal _frm As Form)
        ' Scans the open forms in order and activates the first form whose type matches eType. If
        ' no form of that type is open, the loop ends and nothing is shown.
        For Each frm As Form In Application.OpenForms()
            Select Case eType
                Case AppTypes.Calendar
                    If TypeOf frm Is FrmCalendar Then
                        ' _frm is passed ByVal, so this assignment only redirects the local
                        ' reference. The form that the caller passed in is never shown here.
                        _frm = frm
                        _frm.Activate()
                        Exit Sub
                    End If
                Case AppTypes.TaxesCalculator
                    If TypeOf frm Is FrmTaxesCalculator Then
                        _frm = frm
                        _frm.Activate()
                        Exit Sub
                    End If
                Case AppTypes.ICalcExpression
                    If TypeOf frm Is FrmICalcExpression Then
                        _frm = frm
                        _frm.Activate()
                        Exit Sub
                    End If
                Case AppTypes.Lenders
                    If TypeOf frm Is FrmLenders Then
                        _frm = frm
                        _frm.Activate()
                        Exit Sub
                    End If
                Case AppTypes.Kuaidi
                    If TypeOf frm Is Frmkuaidi Then
                        _frm = frm
                        _frm.Activate()
                        Exit Sub
                    End If
                Case AppTypes.Fapiao
                    If TypeOf frm Is Frmfapiao Then
                        _frm = frm
                        _frm.Activate()
                        Exit Sub
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' 计算器
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Calculator()
        ' Any failure, such as calc being unavailable to Process.Start, is silently skipped.
        On Error Resume Next
        ' Looks up processes named "calc". If none exist, a new one is started. If some exist, the
        ' main window of the first one found is brought to the foreground.
        Dim pro() As Process = Process.GetProcessesByName("calc")
        If pro.Length = 0 Then
            Process.Start("calc")
        Else
            SetForegroundWindow(pro(0).MainWindowHandle)
        End If
    End Sub

#End Region

End Class
