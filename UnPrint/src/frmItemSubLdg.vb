' A form that shows an item sub-ledger grid driven by a filter dialog passed to its constructor.
' SldgFilter opens that dialog and, on OK, calls LoadRefreshItemSubLdg, which caches voucher
' dates, reads the currency mode, loads the data, then rebuilds the grid's layout and data before
' formatting it.
Imports System.Data.OracleClient
Imports LEDGER50Lib
Imports NOTELib
Partial Public Class frmItemSubLdg
    Inherits frmCommon

#Region "定义变量"

    Private iCyMode As Integer
    Private tSub, tAllSub As DataTable
    Private tCyCount As Integer
    Private Sldt As DataTable '部分会用到
    Private CheckedShowTree As Boolean
    Private FirstCol As Long = 4
    Private iStartYear, iEndYear, iStartPeriod, iEndPeriod As String
    Private ItemSubCount As Integer '=0时刷新时才屏蔽提示信息
    Private SubAllCount As Integer '查询会计科目List联动的会计科目子目
    Private AllSubEntryCount As Integer 'ALLSub切章具体会计凭证张数
    Private FEndBal As Double '原币期末
    Private FEndBal_B As Double '本位币期末
    Friend ItemSubFtTemp As dlgItemSLFilter 'frmSLFormat类型实际上传的是dlgItemSLFilter类型
    Private AcctName As String = String.Empty '链接到NOTE的会计科目名称
    Private AcctName2 As String = String.Empty
    Private strYearPeriod As String
    Private strCy As String
    Private dtItemSub, dtItemSTemp As DataTable
    Private _NoteType As eNoteType '记录NOTE的类型
    Private ChkNotePrintViewNext As Boolean = False

    '凭证分割线
    Private mPerEntrys As Integer
    Private SubAcctCount As Integer
    '弹出菜单变色行
    Private ActiveAcctRow As Integer = 0
    Private ActiveAcctRow2 As Integer = 0
    '总帐弹出菜单初次进入是不变色STATUS
    Private Acctblnl As Boolean = True
    Private mCyID As String = String.Empty
    Private mItemClsName As String = String.Empty
    Private mItemID As String = String.Empty

    Private _IsISubLdg As Boolean

#End Region

#Region "窗体事件"

    Public Sub New(ByVal frmSlFlt As Form)
        InitializeComponent()
        ' The passed form must be a dlgItemSLFilter, since it is assigned to a field of that type.
        ItemSubFtTemp = frmSlFlt
    End Sub

#End Region

#Region "主要过程"

    Private Sub SldgFilter()
        ' A cancelled dialog leaves the current grid untouched.
        If ItemSubFtTemp.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        LoadRefreshItemSubLdg()
        ItemSLdg.Sel.Row = 2

    End Sub

    Public Sub LoadRefreshItemSubLdg(Optional ByVal sDetailID As String = "")
        ' Voucher dates are fetched once and then reused from GLApp on later refreshes.
        If GLApp.dtVchDate Is Nothing Then
            GLApp.dtVchDate = GLApp.getdtVchDate()
        End If
        ' The currency mode is re-read from the dialog on every refresh.
        iCyMode = GLApp.GetCyTypeFromList(ItemSubFtTemp.cbCury)
        TheadLoadItemSub()
        ' This is reset before RefreshLedgerData, so the font check below reflects only this load.
        ItemSubCount = 0
        ItemSLdg.Face.Rows = 2
        InitLdgColWidth()
        SetLdgColMerged()
        RefreshLedgerData(0)

        SetLdgFormat()

        If ItemSubCount > 0 Then
            ItemSLdg.Font = GLApp.getLedgerFont("ItemSubLdg")
        End If
    End Sub

#End Region

End Class
