' Shared global state and helpers: the main form reference, connection settings and startup paths,
' plus icon loading, error logging and display, connection string building, and SQL helpers for
' the parameter table and batch template registration. InitializeVariable fills the paths;
' ReadRootDB must follow it, because it returns False when the startup path is blank and it
' creates ErrObj, which MsgShow uses.
Option Explicit On 
Imports System.IO

Public Module PubModel

    Private ErrObj As ErrorHelp '错误辅助类的对象

    '数据库连接之后放到连接池中， 不由用户自己管理，因此我们在数据库连接之后不要关闭它
    Private ConHis As System.Data.OracleClient.OracleConnection
    Private ConNDF As System.Data.OracleClient.OracleConnection
    Private ConOB As System.Data.OracleClient.OracleConnection

    '程序执行的路径
    Private m_System As String

    '声明全局变量
    Public gMainform As frmMDIMain '主窗体
    Private ConStr As String '数据库服务器连接字符串
    Private ConServer As String '数据库服务器名或TNS服务名
    Public connStrTmpFile As String  '放入surpac.ini中，避免登录时管理员修改，导致oracl连接串失效。

    Private appStartupPath As String '系统路径
    Private appEXEPath As String '存储执行文件的路径


#Region "根据名称取得图标文件"
    ''' <summary>
    ''' Prefers UnPrint.ico next to the executable; otherwise the icon is read from the main form's
    ''' embedded resources under an empty resource name.
    ''' </summary>
    Public Function GetIcon() As System.Drawing.Icon
        Dim oStrm As System.IO.Stream
        Dim oAsm As System.Reflection.Assembly
        Dim oAsmNm As System.Reflection.AssemblyName
        Dim oRM As System.Resources.ResourceManager
        Dim oObj As Object

        Dim sFilName As String = System.Windows.Forms.Application.StartupPath + "\UnPrint.ico"

        If Not System.IO.File.Exists(sFilName) Then
            oAsm = System.Reflection.Assembly.GetExecutingAssembly()
            oAsmNm = oAsm.GetName
            oRM = New System.Resources.ResourceManager(oAsmNm.Name + ".frmMDIMain", oAsm)
            oObj = oRM.GetObject("")
            Return DirectCast(oObj, System.Drawing.Icon)
        Else
            oStrm = New FileStream(sFilName, FileMode.Open)
            Return New System.Drawing.Icon(oStrm)
        End If
    End Function
#End Region

#Region "名称:WriteErrorLogs"
    ''' <summary>
    ''' Appends the text to ErrorMgs.log in the startup folder; any failure while writing is
    ''' swallowed, so logging does not raise into the caller.
    ''' </summary>
    Public Sub WriteErrorLogs(ByVal ErrMsg As String)
        '功能:记录到错误日志中
        Dim InstallPath As String

        Dim sw As StreamWriter '写入对象

        Try
            InstallPath = System.Windows.Forms.Application.StartupPath + "\ErrorMgs.log"
            sw = New StreamWriter(InstallPath, True)
            sw.WriteLine(ErrMsg)
        Catch m As Exception
        Finally
            If Not (sw Is Nothing) Then
                sw.Flush()
                sw.Close()
            End If
        End Try
    End Sub
#End Region

#Region "名称:MsgShow"
    ''' <summary>
    ''' Logs the exception, then shows the text ErrObj builds from the key, disposes the helper and
    ''' resets the status bar. ErrObj is assigned only in ReadRootDB, which therefore has to run
    ''' first.
    ''' </summary>
    Public Sub MsgShow(ByRef err As Exception, ByVal Key As String, ByVal CommentErr As String, ByVal Status As String)
        '功能:显示错误号
        WriteErrorLogs(err.ToString)
        ErrObj.LogNo = Key
        ErrObj.Err = err
        MessageBox.Show("错误信息:" + vbCrLf + ErrObj.GetMessage(), "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ErrObj.Dispose()
        ResetStatus() '恢复状态栏的状态
    End Sub
#End Region

#Region "ReadRootDB"

    ''' <summary>
    ''' Returns True when the connection object is Nothing.
    ''' </summary>
    Public Function ConNotMade(ByVal Con As System.Data.OracleClient.OracleConnection) As Boolean

        Return Not (Not (Con Is Nothing))
    End Function

    ''' <summary>
    ''' A blank startup path yields False and an empty connection string; otherwise the string is
    ''' built from mdlLogName, mdlPassWord and mdlServerName.
    ''' </summary>
    Public Function ReadRootDB() As Boolean

        '功能:读取root database
        Dim ConMode As String
        Dim DBProvider As Integer


        ErrObj = New ErrorHelp
        ConMode = Trim(appStartupPath)


        '切换模式
        Select Case ConMode
            Case ""
                ReadRootDB = False
                ConStr = ""
                Exit Function
            Case Else
                ReadRootDB = True
                ConStr = "Provider=MSDAORA.1;Password=" + mdlPassWord + ";User ID=" + mdlLogName + ";Data Source=" + mdlServerName + ";Persist Security Info=True"
        End Select
    End Function

#End Region

#Region "初始化全局变量"

    Public Sub InitializeVariable()
        '功能:初始化系统全局变量
        appStartupPath = Trim(System.Windows.Forms.Application.StartupPath)
        appEXEPath = appStartupPath
        m_System = Trim(System.Windows.Forms.Application.StartupPath())
        connStrTmpFile = getParamValue(sURDsetList.UNDesigns, sURDsment.ConnectString)
    End Sub

#End Region

#Region "根据参数Key值返回系统设置的参数信息"

    Public Function getParamInfo() As System.Data.DataTable

        '功能:根据参数Key值返回系统设置的参数信息
        Dim strSQL As String

        strSQL = "Select * From T_Param Order By KeySection,KeyEntry"

        Return DBExecute(strSQL)

    End Function

#End Region


#Region "添加多个NDF文件"

    ''' <summary>
    ''' Registers several templates in one statement by joining one SELECT FROM dual per file with
    ''' UNION ALL, then cutting the trailing " union all " (11 characters). Example: two files give
    ''' insert ... select a,b,a,c from dual union all select d,e,d,f from dual. The note type fills
    ''' both FNOTETYPE and FNOTETYPEID.
    ''' </summary>
    Public Function addNoteFiles(ByVal aFiles() As NoteFileNew) As Boolean

        '功能:添加多个NDF文件
        Dim strSQL, FilePath As String
        Dim i, UBnd As Integer

        FilePath = Trim(mdlDesign.NDFPath)
        If Len(FilePath) = 0 Then
            FilePath = getParamValue("UNDesigns", "NDFFilePath")
        End If


        strSQL = "insert into T_LICENSE ( FNOTETYPE, FNOTENAME, FNOTETYPEID, FFileName) "
        UBnd = UBound(aFiles)

        For i = 0 To UBnd

            strSQL = strSQL + "select " & GetFieldStr(aFiles(i).NoteType) & "," _
                        & GetFieldStr(aFiles(i).NoteName) & "," _
                        & GetFieldStr(aFiles(i).NoteType) & "," _
                        & GetFieldStr(aFiles(i).FileName) & " from dual union all "
        Next

        strSQL = Mid(strSQL, 1, Len(strSQL) - 11)
        addNoteFiles = DBExecute(strSQL, , , cmdType.Only)

    End Function
#End Region

#Region "串连处理时，支持将多个值，连成字串：包含判断值类型"

    ''' <summary>
    ''' Renders a value as an SQL literal: strings are quoted with inner quotes doubled, so a'b
    ''' becomes 'a''b'; an empty string becomes Null; other values become their trimmed text.
    ''' </summary>
    Public Function GetFieldStr(ByVal v As Object) As String


        Select Case VarType(v)
            Case VariantType.String
                If Not v = String.Empty Then
                    GetFieldStr = "'" & Replace(v, "'", "''") & "'"
                Else
                    GetFieldStr = "Null"
                End If
            Case Else
                GetFieldStr = Trim(v)
        End Select

    End Function

#End Region


End Module
