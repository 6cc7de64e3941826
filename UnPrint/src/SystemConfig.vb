Imports UnPrint.PubModel
''' <summary>
''' System panel of the main window: back up, open a backup of, or close the data source. frmMain
''' enables the backup and close tiles while a data source is open.
''' </summary>
Public Class SystemConfig
    ''' <summary>
    ''' Each tile raises ConfigSelect, and the handlers below pass it on to gMainform.
    ''' </summary>
    Public WithEvents BackupDS As New SetSystemConfig("备份当前数据源")
    Public WithEvents OpenBakMdb As New SetSystemConfig("打开备份数据源")
    Public WithEvents CloseDS As New SetSystemConfig("关闭当前数据源")

    Private Sub SystemConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim mWidth, mHeight As Integer
            Dim rm As System.Resources.ResourceManager = New System.Resources.ResourceManager("UnPrint.Image", Me.GetType().Assembly)
            BackupDS.Image = DirectCast(rm.GetObject("ICON_27"), System.Drawing.Image)
            OpenBakMdb.Image = DirectCast(rm.GetObject("ICON_03"), System.Drawing.Image)
            CloseDS.Image = DirectCast(rm.GetObject("ICON_23"), System.Drawing.Image)
            rm.ReleaseAllResources()

            '三个图标排成一行
            mWidth = (Me.Width - BackupDS.Width * 3) \ 4 - 5
            ' Each horizontal gap is a quarter of the width left after three tiles, minus 5. A
            ' 600-wide panel with 100-wide tiles gives gaps of 70 and tiles at x 70, 240 and 410.
            ' The vertical offset is a third of the height left after two tile heights, minus 30.
            mHeight = (Me.Height - BackupDS.Height * 2) \ 3 - 30
            BackupDS.Location = New Point(mWidth, mHeight)
            OpenBakMdb.Location = New Point(BackupDS.Width + 2 * mWidth, mHeight)
            CloseDS.Location = New Point(BackupDS.Width * 2 + 3 * mWidth, mHeight)

            With Controls
                .Add(BackupDS)
                .Add(OpenBakMdb)
                .Add(CloseDS)
            End With
        Catch ex As Exception
            ' Any exception is only logged and the remaining steps are skipped, so the panel can
            ' open with some tiles missing.
            WriteErrorLogs(ex.ToString())
        End Try
    End Sub

    Private Sub BackupDS_ConfigSelect() Handles BackupDS.ConfigSelect
        gMainform.BackUpDataBase()
    End Sub

    Private Sub OpenBakMdb_ConfigSelect() Handles OpenBakMdb.ConfigSelect
        gMainform.OpenBackUpData()
    End Sub

    Private Sub CloseDS_ConfigSelect() Handles CloseDS.ConfigSelect
        gMainform.CloseDataSource()
    End Sub
End Class
