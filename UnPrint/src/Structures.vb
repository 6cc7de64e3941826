'套打文件信息（t_NoteFiles）
Public Structure NoteFileNew
    Public NoteType As Integer
    Public NoteName As String
    ''' <summary>
    ''' dlgImportNote sets this to the registered name plus ".ndf".
    ''' </summary>
    Public FileName As String
End Structure

'查询语句及其结果表名
Public Structure SQLInfo
    Public SQLString As String
    Public TableName As String
End Structure

'授权文件信息
Public Structure LicInfo
    ''' <summary>
    ''' Outcome of reading the license file.
    ''' </summary>
    Public Result As ReadLicResult
    Public SoftCode As String
    Public bDate As String      'yyyyMMdd
    Public eDate As String      'yyyyMMdd
    Public UserName As String
    Public AddInfo As String
End Structure
