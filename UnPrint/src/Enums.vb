'套打模板类型：t_NoteType.FNoteTypeID（0 表示所有类型）
Public Enum eNoteType
    Voucher = 1
    GenLdg = 2
    SubLdg = 3
    BankJournal = 4
    CashJournal = 5
    QtySubLdg = 6
    AcctBal = 7
    AcctMdbBal = 8
    MCLdg = 9
    ItemGenLdg = 10
    ItemSubLdg = 11
    CashJnl = 12
    BankJnl = 13
    ''' <summary>
    ''' The aliases that follow add no new values: BankLdg and NoteTypeBankJnl are 4 like
    ''' BankJournal, and IndNoteAcctBSideCash is 13 like BankJnl.
    ''' </summary>
    BankLdg = BankJournal
    CashLdg = CashJournal
    NoteTypeGeneralLdg = SubLdg
    NoteTypeCashJnl = CashJournal
    NoteTypeBankJnl = BankJournal
    IndNoteAcctASideCash = CashJnl
    IndNoteAcctBSideCash = BankJnl
End Enum

'套打工具栏按钮
Public Enum ButtonValue
    ''' <summary>
    ''' Without explicit values the members count from 0, so Filter is 0 and Exit is 7; Next and
    ''' Exit are bracketed because they are keywords.
    ''' </summary>
    Filter
    ShowTree
    Refresh
    First
    Pre
    [Next]
    Last
    [Exit]
End Enum

'主窗口菜单状态
Public Enum MenuState
    CloseDataSource
    OpenDataSource
    MainFormActive
    Voucher
    GenLdg
    ItemSubLdg
    SubLdg
    QtySubLdg
    AcctBal
    MCLdg
    DesignNDF
End Enum

'账套参数（gl* 与 glGetSysParam 所答的 i* 同值）
Public Enum SysParam
    iPurChildSystem_CurPeriod = 1
    iLgrTransVersion = 2
    iCYID = 3
    iAccID = 4
    iAcctYear = 5
    iAcctCopyFDate = 6
    iCompanyName = 7
    iDataSourceName = 8
    iSoftTag = 9
    ''' <summary>
    ''' For example, glYear is 5, the same as iAcctYear, so the two names compare equal.
    ''' </summary>
    glPeriod = iPurChildSystem_CurPeriod
    glCy = iCYID
    glYear = iAcctYear
    glFDate = iAcctCopyFDate
    glCompany = iCompanyName
    glDataSourceName = iDataSourceName
    glSoftTag = iSoftTag
End Enum

'数据库类型，同时为取数连接的编号
Public Enum DataBaseType
    SQL = 1
    DesAccess = 2
    Access = 3
    SysAccess = 4
    PwdAccess = 5
    NPwdAccess = 6
    Oracle = 7
End Enum

'g_SoftNameID 第二段：软件所用数据库
Public Enum SoftType
    ''' <summary>
    ''' SQL, Access and Oracle match DataBaseType's numbers, but AccessPwd is 4, which in
    ''' DataBaseType is SysAccess.
    ''' </summary>
    SQL = 1
    Access = 3
    AccessPwd = 4
    Oracle = 7
End Enum

'g_SoftTag
Public Enum SoftVersion
    KDS = 1
End Enum

'g_SoftTag 特殊软件
Public Enum SoftEdition
    ENT_CAS = 1
    OBTARIA = 38
    eSCM = 39
    ZALNELIN = 40
    DALVORIA = 41
End Enum

''' <summary>
''' FrmSQLIni's OK handler passes SQLLogin when the SQL Server option is checked and WindowsLogin
''' otherwise.
''' </summary>
Public Enum SQLSerOrWindowsLogin As Short
    SQLLogin = 0    '账号密码验证登录
    WindowsLogin = 1   'Windows验证登录
End Enum

Public Enum NotePrintINI
    PrintTestOption
    CommonInfo
End Enum

'中文大写金额转换模式
Public Enum cnMoneyType
    cnMoneySimple = 0
    cnMoneyNormal = 1
    cnMoneyComplex = 2
End Enum

'中文数字转换模式
Public Enum cnNumberType
    cnNumberSimple = 0
    cnNumberNormal = 1
End Enum

Public Enum TypeMove
    up
End Enum

Public Enum ReadLicResult
    NoExist
    ReadError
    CheckError
    HostError
    Success
End Enum

Public Enum RegType
    TestReg
End Enum

Public Enum RegResult
    Failure
    Success
    Exist
End Enum

''' <summary>
''' DTSProgressInfo starts at Success, turns Running on InitProgressInfo or CreateInfo, and returns
''' to Success when setValue reaches the maximum.
''' </summary>
Public Enum ProgressInfoStatus
    Running
    Success
End Enum
