' Builds a menu page of thirteen SetSystemConfig tiles, one filter tile and one per calendar
' month, each given an image from the UnPrint.Image resources, laid out in a grid on Load and then
' added to the form's Controls. Each tile raises ConfigSelect, which its handler turns into a
' gMainform.CallFrmVoucher call. The filter tile passes idsFilter with mode 0. Each month tile
' first clears the shared strSqlWhere and passes its three-letter month name with mode 1. Handlers
' do nothing while gMainform is Nothing.
Imports UnPrint.frmMain
Public Class sVoucher

    ''' <summary>
    ''' WithEvents is what lets the Handles clauses below bind each tile's ConfigSelect event to its
    ''' handler.
    ''' </summary>
    Private WithEvents FVoucherFilter As New SetSystemConfig("条件查询")
    Public WithEvents FJan As New SetSystemConfig("一月")
    Public WithEvents FFeb As New SetSystemConfig("二月")
    Public WithEvents FMar As New SetSystemConfig("三月")
    Public WithEvents FApr As New SetSystemConfig("四月")
    Public WithEvents FMay As New SetSystemConfig("五月")
    Public WithEvents FJun As New SetSystemConfig("六月")
    Public WithEvents FJul As New SetSystemConfig("七月")
    Public WithEvents FAug As New SetSystemConfig("八月")
    Public WithEvents FSep As New SetSystemConfig("九月")
    Public WithEvents FOct As New SetSystemConfig("十月")
    Public WithEvents FNov As New SetSystemConfig("十一月")
    Public WithEvents FDec As New SetSystemConfig("十二月")

    Private Sub OnLineApps_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' One ResourceManager serves all thirteen lookups and is released once they finish; if
            ' any lookup or cast throws, control jumps to the Catch and no tile is positioned or
            ' added.
            Dim manager As System.Resources.ResourceManager = New System.Resources.ResourceManager("UnPrint.Image", Me.GetType().Assembly)
            Me.FVoucherFilter.Image = CType(manager.GetObject("ICON_27"), System.Drawing.Image)
            Me.FJan.Image = CType(manager.GetObject("Summary"), System.Drawing.Image)
            Me.FFeb.Image = CType(manager.GetObject("Summary"), System.Drawing.Image)
            Me.FMar.Image = CType(manager.GetObject("Summary"), System.Drawing.Image)
            Me.FApr.Image = CType(manager.GetObject("Summary"), System.Drawing.Image)
            Me.FMay.Image = CType(manager.GetObject("Summary"), System.Drawing.Image)
            Me.FJun.Image = CType(manager.GetObject("Summary"), System.Drawing.Image)
            Me.FJul.Image = CType(manager.GetObject("Summary"), System.Drawing.Image)
            Me.FAug.Image = CType(manager.GetObject("Summary"), System.Drawing.Image)
            Me.FSep.Image = CType(manager.GetObject("Summary"), System.Drawing.Image)
            Me.FOct.Image = CType(manager.GetObject("Summary"), System.Drawing.Image)
            Me.FNov.Image = CType(manager.GetObject("Summary"), System.Drawing.Image)
            Me.FDec.Image = CType(manager.GetObject("Summary"), System.Drawing.Image)
            manager.ReleaseAllResources()
            ' x is the horizontal gap left by three tile widths shared among four gaps, less 5,
            ' giving columns at x, w+2x and 2w+3x; every position uses FVoucherFilter's size.
            ' Example: Width 800 and tile width 200 give x = 45 and columns at 45, 290, 535.
            Dim x As Integer = (Me.Width - Me.FVoucherFilter.Width * 3) \ 4 - 5
            ' y starts as the gap left by two tile heights shared among three gaps, less 30:
            ' Height 600 and tile height 100 give 133 - 30 = 103.
            Dim y As Integer = (Me.Height - Me.FVoucherFilter.Height * 2) \ 3 - 30
            Me.FVoucherFilter.Location = New System.Drawing.Point(x, y)
            Me.FJan.Location = New System.Drawing.Point(Me.FVoucherFilter.Width + 2 * x, y)
            Me.FFeb.Location = New System.Drawing.Point(Me.FVoucherFilter.Width * 2 + 3 * x, y)
            ' Each later row is derived from the previous y rather than a fixed pitch; with the
            ' numbers above, row two is 206 + 100 - 55 = 251.
            y = y * 2 + Me.FVoucherFilter.Height - 55
            Me.FMar.Location = New System.Drawing.Point(x, y)
            Me.FApr.Location = New System.Drawing.Point(Me.FVoucherFilter.Width + 2 * x, y)
            Me.FMay.Location = New System.Drawing.Point(Me.FVoucherFilter.Width * 2 + 3 * x, y)
            ' CInt rounds half to even, so 251 * 1.5 + 25 = 401.5 becomes 402.
            y = CInt(y * 1.5 + Me.FVoucherFilter.Height - 75)
            Me.FJun.Location = New System.Drawing.Point(x, y)
            Me.FJul.Location = New System.Drawing.Point(Me.FVoucherFilter.Width + 2 * x, y)
            Me.FAug.Location = New System.Drawing.Point(Me.FVoucherFilter.Width * 2 + 3 * x, y)
            ' Fourth row in the example: 402 + 100 + 40 = 542.
            y += Me.FVoucherFilter.Height + 40
            Me.FSep.Location = New System.Drawing.Point(x, y)
            Me.FOct.Location = New System.Drawing.Point(Me.FVoucherFilter.Width + 2 * x, y)
            Me.FNov.Location = New System.Drawing.Point(Me.FVoucherFilter.Width * 2 + 3 * x, y)
            ' Dec alone takes a fifth row, one tile height below Sep in the left column (642 in
            ' the example).
            y += Me.FVoucherFilter.Height
            Me.FDec.Location = New System.Drawing.Point(x, y)
            With Me.Controls
                .Add(Me.FVoucherFilter)
                .Add(Me.FJan)
                .Add(Me.FFeb)
                .Add(Me.FMar)
                .Add(Me.FApr)
                .Add(Me.FMay)
                .Add(Me.FJun)
                .Add(Me.FJul)
                .Add(Me.FAug)
                .Add(Me.FSep)
                .Add(Me.FOct)
                .Add(Me.FNov)
                .Add(Me.FDec)
            End With
        Catch eAll As Exception
            ' The exception is logged, not rethrown, so the page still loads even when no tiles
            ' were added.
            WriteErrorLogs(eAll.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' The filter tile leaves strSqlWhere as it is and passes idsFilter with mode 0, unlike the
    ''' month tiles.
    ''' </summary>
    Private Sub FVoucherFilter_ConfigSelect() Handles FVoucherFilter.ConfigSelect
        If gMainform Is Nothing Then Exit Sub
        gMainform.CallFrmVoucher(idsFilter, 0)

    End Sub

    Private Sub FApr_ConfigSelect() Handles FApr.ConfigSelect
        If gMainform Is Nothing Then Exit Sub
        ' Clearing strSqlWhere before the call drops any condition left by an earlier filter
        ' query, so the month view opens with only its month name; each month handler below
        ' repeats this clear-then-call order.
        strSqlWhere = ""
        gMainform.CallFrmVoucher("Apr", 1)
    End Sub

    Private Sub FAug_ConfigSelect() Handles FAug.ConfigSelect
        If gMainform Is Nothing Then Exit Sub
        strSqlWhere = ""
        gMainform.CallFrmVoucher("Aug", 1)
    End Sub

    Private Sub FDec_ConfigSelect() Handles FDec.ConfigSelect
        If gMainform Is Nothing Then Exit Sub
        strSqlWhere = ""
        gMainform.CallFrmVoucher("Dec", 1)
    End Sub

    Private Sub FFeb_ConfigSelect() Handles FFeb.ConfigSelect
        If gMainform Is Nothing Then Exit Sub
        strSqlWhere = ""
        gMainform.CallFrmVoucher("Feb", 1)
    End Sub

    Private Sub FJan_ConfigSelect() Handles FJan.ConfigSelect
        If gMainform Is Nothing Then Exit Sub
        strSqlWhere = ""
        gMainform.CallFrmVoucher("Jan", 1)
    End Sub

    Private Sub FJul_ConfigSelect() Handles FJul.ConfigSelect
        If gMainform Is Nothing Then Exit Sub
        strSqlWhere = ""
        gMainform.CallFrmVoucher("Jul", 1)
    End Sub

    Private Sub FJun_ConfigSelect() Handles FJun.ConfigSelect
        If gMainform Is Nothing Then Exit Sub
        strSqlWhere = ""
        gMainform.CallFrmVoucher("Jun", 1)
    End Sub

    Private Sub FMar_ConfigSelect() Handles FMar.ConfigSelect
        If gMainform Is Nothing Then Exit Sub
        strSqlWhere = ""
        gMainform.CallFrmVoucher("Mar", 1)
    End Sub

    Private Sub FMay_ConfigSelect() Handles FMay.ConfigSelect
        If gMainform Is Nothing Then Exit Sub
        strSqlWhere = ""
        gMainform.CallFrmVoucher("May", 1)
    End Sub

    Private Sub FNov_ConfigSelect() Handles FNov.ConfigSelect
        If gMainform Is Nothing Then Exit Sub
        strSqlWhere = ""
        gMainform.CallFrmVoucher("Nov", 1)
    End Sub

    Private Sub FOct_ConfigSelect() Handles FOct.ConfigSelect
        If gMainform Is Nothing Then Exit Sub
        strSqlWhere = ""
        gMainform.CallFrmVoucher("Oct", 1)
    End Sub

    ''' <summary>
    ''' Handler order in the class is alphabetical by month; the Handles clauses, not position,
    ''' decide which tile each one serves.
    ''' </summary>
    Private Sub FSep_ConfigSelect() Handles FSep.ConfigSelect
        If gMainform Is Nothing Then Exit Sub
        strSqlWhere = ""
        gMainform.CallFrmVoucher("Sep", 1)
    End Sub

End Class
