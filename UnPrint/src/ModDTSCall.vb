' Builds a DTS package that copies ledger data from a source database (SQL Server, Oracle or one
' of several Access setups) into a temporary Access file. It also offers OleDb helpers that run
' statements on a shared connection. Package work is assembled in a fixed order: a connection is
' registered under a numeric ID, steps are added by name, and then Execute SQL tasks and data pump
' tasks are added whose names equal those step names. Each task points at a source and a
' destination connection ID, and every destination in the shown calls is ID 2. Colon-separated
' name lists and SQL lists are split and paired by index, so each pair must keep the same length
' and order.
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.IO
Imports dao
Imports DTS

Module ModDTSCall
    ''' <summary>
    ''' Shared OleDb connection used by SelectRecord and ExecuteAccess. DataAdapter.Fill opens a
    ''' closed connection itself and closes it again, but ExecuteNonQuery needs it already open, so
    ''' whoever sets this field decides whether writes can run.
    ''' </summary>
    Public oOlecon As System.Data.OleDb.OleDbConnection
    ''' <summary>
    ''' Package that every builder in this module adds connections, steps and tasks to. It must
    ''' exist before any of these functions run, because each one dereferences it directly.
    ''' </summary>
    Public oPackage As DTS.Package2Class
    ''' <summary>
    ''' Scratch reference to the connection being configured. CreateGetDataConnection and
    ''' CreategetdbConn set it back to Nothing after adding it, so it carries nothing from one call
    ''' to the next.
    ''' </summary>
    Private oConnection As DTS.Connection2
    ''' <summary>
    ''' Typed view of the current task's CustomTask when that task is an Execute SQL task. Only
    ''' CreateMdbBal and CreateTempDataBase use it, and both clear it after their loop.
    ''' </summary>
    Private oESQLTask As DTS.ExecuteSQLTask
    ''' <summary>
    ''' Generic task shell returned by Tasks.New. Its CustomTask is cast to oESQLTask or oPumpTask
    ''' for setup, but the shell, not the cast, is what gets added to oPackage.Tasks.
    ''' </summary>
    Private oTask As DTS.Task
    ''' <summary>
    ''' Typed view of the current task when that task is a data pump. Most copy functions clear it
    ''' in a Finally block, so a failed build does not leave a half-configured reference in the
    ''' module.
    ''' </summary>
    Private oPumpTask As DTS.DataPumpTask

    ''' <summary>
    ''' Names of the 17 Execute SQL tasks that create the destination tables. CreateTempDataBase
    ''' pairs them by position with the statements in g_strCreateTables, so a new table needs a name
    ''' here and a statement there at the same index.
    ''' </summary>
    Private mCreateName As String = "CrAccount:" & _
    "CrBalance:" & _
    "CrVoucher:" & _
    "CrVoucherEntry:" & _
    "CrVoucherGroup:" & _
    "CrGLCy:" & _
    "CrItem:" & _
    "CrItemClass:" & _
    "CrMultiColumnLedger:" & _
    "CrMultiColumn:" & _
    "CrSystemAcc:" & _
    "CrQtyBal:" & _
    "CrLevenl:CrSubAcct:" & _
    "Crcn_Balance:Crcn_Account:Crcn_xj_yhrjz"
    ''' <summary>
    ''' Names of the 13 data pump tasks that CopyGLDataBase builds. They are paired by index with
    ''' g_DataBaseTableName, so these entries must line up with that list's order of destination
    ''' tables.
    ''' </summary>
    Private mCopyDataName As String = "CopDAccount:" & _
    "CopDBalance:" & _
    "CopDVoucher:" & _
    "CopDVoucherEntry:" & _
    "CopDVoucherGroup:" & _
    "CopDGLCy:" & _
    "CopDItem:" & _
    "CopDItemClass:" & _
    "CopDMultiColumnLedger:" & _
    "CopDMultiColumn:" & _
    "CopDQtyBal:CopLevenl:CopSubAcct"
    ''' <summary>
    ''' All step names that SetStep creates: the 17 create names, then the 13 copy names, 30 in all.
    ''' The extra colon joins the two lists so a single split yields one flat list.
    ''' </summary>
    Private mstrTemp As String = mCreateName & ":" & mCopyDataName
    ''' <summary>
    ''' Task and step names for the per-period tables, alternating CrBalanceN and CrAccountN for N
    ''' from 1 to 19. The 38 entries pair by index with the 38 statements in g_strCrMdbBal.
    ''' </summary>
    Private strTemp As String = "CrBalance1:CrAccount1:" & _
    "CrBalance2:CrAccount2:" & _
    "CrBalance3:CrAccount3:" & _
    "CrBalance4:CrAccount4:" & _
    "CrBalance5:CrAccount5:" & _
    "CrBalance6:CrAccount6:" & _
    "CrBalance7:CrAccount7:" & _
    "CrBalance8:CrAccount8:" & _
    "CrBalance9:CrAccount9:" & _
    "CrBalance10:CrAccount10:" & _
    "CrBalance11:CrAccount11:" & _
    "CrBalance12:CrAccount12:" & _
    "CrBalance13:CrAccount13:" & _
    "CrBalance14:CrAccount14:" & _
    "CrBalance15:CrAccount15:" & _
    "CrBalance16:CrAccount16:" & _
    "CrBalance17:CrAccount17:" & _
    "CrBalance18:CrAccount18:" & _
    "CrBalance19:CrAccount19"
    ''' <summary>
    ''' CREATE TABLE statements for the destination Access file, separated by colons so that
    ''' CreateTempDataBase can split them. No statement may contain a colon of its own: one would
    ''' cut a statement in two and shift every later pairing with mCreateName by one.
    ''' </summary>
    Private g_strCreateTables As String = "CREATE TABLE [Account] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Voucher](" & _
            "[VoucherID] string," & _
            "[FYear] int ," & _
            "[Period]  int ," & _
            "[dtDate] smalldatetime ," & _
            "[GroupName] string," & _
            "[GroupNumber] int ," & _
            "[SerialNum] string ," & _
            "[Attachments] int ," & _
            "[EntryCount] string ," & _
            "[Checker] string ," & _
            "[Poster] string ," & _
            "[Cashier] string ," & _
            "[Preparer] string ," & _
            "[isPosted] int," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (VoucherID,dtDate,GroupName,GroupNumber)):" & _
            "CREATE TABLE [VoucherEntry](" & _
            "[VoucherID] string," & _
            "[AccountID] string," & _
            "[EntryID] int," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[dtDate] smalldatetime ," & _
            "[GroupName] string," & _
            "[GroupNumber] int ," & _
            "[ExchangeRate] float," & _
            "[Amountfor] number," & _
            "[DebitTotal] number," & _
            "[CreditTotal] number," & _
            "[Explanation] string," & _
            "[Unit] string," & _
            "[Quantity] number," & _
            "[UnitPrice] number," & _
            "[AccountID2] string," & _
            "[SettleType] string," & _
            "[SettleNo] string," & _
            "[TransNo] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (VoucherID,AccountID,EntryID,dtDate,GroupName,GroupNumber)):" & _
            "CREATE TABLE [VoucherGroup] (" & _
            "[GroupID] string," & _
            "[GroupName] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (GroupID)):" & _
            "CREATE TABLE [GLCy] (" & _
            "[CurrencyID] string," & _
            "[CurrencyName] string," & _
            "[IsBWB] int, " & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (CurrencyID)):" & _
            "CREATE TABLE [Item](" & _
            " [ItemID] string," & _
            "[ItemClassID] string," & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[ParentNumber] string," & _
            "[Levenl] int," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (ItemClassID,NumberID)):" & _
            "CREATE TABLE [ItemClass] (" & _
            "[ItemClassID] string," & _
            "[NumberID] string," & _
            "[Name] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [MultiColumnLedger] (" & _
            "[AccountID] string," & _
            "[LedgerID] int," & _
            "[LedgerName] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (AccountID,LedgerID)):" & _
            "CREATE TABLE [MultiColumn] (" & _
            "[AccountID] string," & _
            "[DC] string," & _
            "[LedgerID] int," & _
            "[ColumnID] int," & _
            "[ColumnName] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (AccountID,LedgerID)):" & _
            "CREATE TABLE [SystemAcc] (" & _
            "[Acc_ID] string," & _
            "[Acc_Year] string," & _
            "[Acct_Name] string," & _
            "[CopmanyName] string," & _
            "[DataSourceName] string," & _
            "[Acct_FDate] datetime," & _
            "[SoftTag] int):" & _
            "CREATE TABLE [QtyBal](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginQty] number," & _
            "[DebitQty] number," & _
            "[CreditQty] number," & _
            "[YtdDebitQty] number," & _
            "[YtdCreditQty] number," & _
            "[EndQty] number):" & _
            "CREATE TABLE [Levenl] ([Levenlen] string):" & _
            "CREATE TABLE [SubAcct] ([AccountID] string):" & _
            "CREATE TABLE [cn_xj_yhrjz](" & _
            "[FID] string," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[dtDate] smalldatetime," & _
            "[GroupName] string," & _
            "[GroupNumber] int," & _
            "[CurrencyID] string," & _
            "[ExchangeRate] float," & _
            "[Explanation] string," & _
            "[AccountID] string," & _
            "[AccountID2] string," & _
            "[FAcctidside] string," & _
            "[Amountfor] number," & _
            "[DebitTotal] number," & _
            "[CreditTotal] number," & _
            "[SettleType] string," & _
            "[SettleNo] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (FID)):" & _
            "CREATE TABLE [cn_Balance](" & _
            "[AccountID] string," & _
            "[CurrencyID] string," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBal] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBal] Currency," & _
            "[BegDebit] Currency," & _
            "[BegCredit] Currency," & _
            "[BegDebitFor] Currency," & _
            "[BegCreditFor] Currency," & _
            "[BeginBalFor] Currency," & _
            "[DebitFor] Currency," & _
            "[CreditFor] Currency," & _
            "[YtdDebitFor] Currency," & _
            "[YtdCreditFor] Currency," & _
            "[EndBalFor] Currency," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (AccountID,CurrencyID,FYear,Period)):" & _
            "CREATE TABLE [cn_Account](" & _
            "[FID] int," & _
            "[AccountID] string," & _
            "[FAcctName] string," & _
            "[CurrencyID] string," & _
            "[FYhmc] string," & _
            "[FYhzh] string," & _
            "[FIsCash] int," & _
            "[FNo] int)"
    ''' <summary>
    ''' The Balance and Account layouts repeated for suffixes 1 to 19, in Balance-then-Account order
    ''' to match strTemp. CreateMdbBal splits this text on colons, so the order here is the only
    ''' thing that ties each CREATE to its task name.
    ''' </summary>
    Private g_strCrMdbBal As String = "CREATE TABLE [Balance1](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account1] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance2](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account2] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance3](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account3] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance4](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account4] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance5](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account5] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance6](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account6] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance7](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account7] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance8](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account8] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance9](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account9] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance10](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account10] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance11](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account11] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance12](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account12] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance13](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account13] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance14](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account14] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance15](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account15] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance16](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account16] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance17](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account17] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance18](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account18] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID)):" & _
            "CREATE TABLE [Balance19](" & _
            "[AccountID] string," & _
            "[ClsID] string," & _
            "[DetailNumber] string," & _
            "[CurrencyID] string," & _
            "[Base] int," & _
            "[FYear] int," & _
            "[Period] int," & _
            "[BeginBalance] Currency," & _
            "[Debit] Currency," & _
            "[Credit] Currency," & _
            "[YtdDebit] Currency," & _
            "[YtdCredit] Currency," & _
            "[EndBalance] Currency):" & _
            "CREATE TABLE [Account19] (" & _
            "[NumberID] string," & _
            "[Name] string," & _
            "[GroupID] string," & _
            "[DC] string," & _
            "[Levenl] int," & _
            "[CurrencyID] string," & _
            "[FullName] string," & _
            "[Quantities] string," & _
            "[DetailNumber] string," & _
            "[IsCash] string," & _
            "[IsBank] string," & _
            "[Journal] string," & _
            "CONSTRAINT PrimaryKey PRIMARY KEY (NumberID))"

    ''' <summary>
    ''' Registers one connection in oPackage and gives it the fixed ID that later tasks refer to:
    ''' SQL 1, DesAccess 2, Access 3, SysAccess 4, PwdAccess 5, Oracle 7. Callers must pass the same
    ''' ID to the copy functions; for example, Access registers 3 and mCallCopyDataBase then calls
    ''' CopyGLDataBase(3). Errors are logged, shown under code 03003 and reported as False.
    ''' </summary>
    Private Function CreateGetDataConnection(ByVal dbType As DataBaseType) As Boolean
        '功能：创建数据库连接
        '参数: dbType 数据库类型
        '返回值:布尔值，如果成功为true，失败为FALSE
        '日期：2005-3-16	
        Try
            Select Case dbType
                Case DataBaseType.SQL
                    ' When WinOrSqlSer is True, the connection carries the user ID and password
                    ' from ConnSQL. Otherwise it uses Integrated Security SSPI and sets no
                    ' credentials.
                    If ConnSQL.WinOrSqlSer = True Then
                        'windows身份验证
                        oConnection = oPackage.Connections.New("SQLOLEDB")
                        With oConnection
                            .ConnectionProperties.Item("Persist Security Info").Value = True
                            .ConnectionProperties.Item("User ID").Value = ConnSQL.StrUser
                            .ConnectionProperties.Item("Initial Catalog").Value = ConnSQL.StrDB
                            .ConnectionProperties.Item("Data Source").Value = ConnSQL.StrServ
                            .Catalog = ConnSQL.StrDB
                            .DataSource = ConnSQL.StrServ
                            .UserID = ConnSQL.StrUser
                            .Password = ConnSQL.StrPassword
                            .ID = 1
                        End With
                    Else
                        oConnection = oPackage.Connections.New("SQLOLEDB")
                        With oConnection
                            ' With SSPI, SQLOLEDB logs on with the Windows account that runs the
                            ' process, which is why this branch sets no UserID or Password.
                            .ConnectionProperties.Item("Integrated Security").Value = "SSPI"
                            .ConnectionProperties.Item("Persist Security Info").Value = True
                            .ConnectionProperties.Item("Initial Catalog").Value = ConnSQL.StrDB
                            .ConnectionProperties.Item("Data Source").Value = ConnSQL.StrServ
                            .Catalog = ConnSQL.StrDB
                            .DataSource = ConnSQL.StrServ
                            .ID = 1
                        End With
                    End If

                ' The destination file dbDesFilePath, which CreateAccTabSteps copies from the
                ' template. It gets ID 2, the ID that every Execute SQL task and every pump
                ' destination in this module targets.
                Case DataBaseType.DesAccess
                    '创建取数账套数据库连接
                    oConnection = oPackage.Connections.New("Microsoft.Jet.OLEDB.4.0")
                    With oConnection
                        .ConnectionProperties.Item("Data Source").Value = dbDesFilePath
                        ' Mode 3 opens the Jet file for both reading and writing, because the
                        ' package creates tables in it and loads rows into it. The source
                        ' connections below use mode 1, read only.
                        .ConnectionProperties.Item("Mode").Value = 3
                        ' The Jet system database is the workgroup file that checks the TUserName
                        ' and TPassword set just below.
                        .ConnectionProperties.Item("Jet OLEDB:System database").Value = dbSysTFilePath
                        .DataSource = dbDesFilePath
                        .UserID = TUserName
                        .Password = TPassword
                        .ID = 2
                    End With

                ' Plain Access source with no password and no workgroup file. Read-only mode 1 is
                ' enough because the package only reads from it.
                Case DataBaseType.Access
                    oConnection = oPackage.Connections.New("Microsoft.Jet.OLEDB.4.0")
                    With oConnection
                        .ConnectionProperties.Item("Data Source").Value = FilePath.dbFilePath
                        .ConnectionProperties.Item("Mode").Value = 1
                        .DataSource = FilePath.dbFilePath
                        .ID = 3
                    End With

                Case DataBaseType.PwdAccess
                    oConnection = oPackage.Connections.New("Microsoft.Jet.OLEDB.4.0")
                    With oConnection
                        .ConnectionProperties.Item("Data Source").Value = FilePath.dbFilePath
                        .ConnectionProperties.Item("Mode").Value = 1
                        ' The file-level database password is passed as a Jet provider property,
                        ' not through UserID and Password.
                        .ConnectionProperties.Item("Jet OLEDB:Database Password").Value = ConnAccess.Password
                        .DataSource = FilePath.dbFilePath
                        .ID = 5
                    End With

                ' Source secured by a workgroup file: it needs the system database path plus the
                ' user name and password from ConnAccess.
                Case DataBaseType.SysAccess
                    oConnection = oPackage.Connections.New("Microsoft.Jet.OLEDB.4.0")
                    With oConnection
                        .ConnectionProperties.Item("Data Source").Value = FilePath.dbFilePath
                        .ConnectionProperties.Item("Mode").Value = 1
                        .ConnectionProperties.Item("Jet OLEDB:System database").Value = FilePath.dbSysFilePath
                        .DataSource = FilePath.dbFilePath
                        .UserID = ConnAccess.UserName
                        .Password = ConnAccess.Password
                        .ID = 4
                    End With

                Case DataBaseType.Oracle
                    oConnection = oPackage.Connections.New("MSDAORA")
                    With oConnection
                        .ConnectionProperties.Item("Persist Security Info").Value = True
                        .ConnectionProperties.Item("User ID").Value = ConnOra.StrUser
                        ' The data source is a full Oracle connect descriptor built from ConnOra's
                        ' server, port and SID, so no named service entry is looked up. The same
                        ' string is repeated for .DataSource below, and the two must change
                        ' together.
                        .ConnectionProperties.Item("Data Source").Value = "(DESCRIPTION=(CID=GTU_APP)(ADDRESS_LIST=(ADDRESS=(PROTOCOL=TCP)(HOST=" & ConnOra.StrSvr & ")(PORT=" & ConnOra.StrPort & ")))(CONNECT_DATA=(SID=" & ConnOra.StrDB & ")(SERVER=DEDICATED)))"
                        .ConnectionProperties.Item("Window Handle").Value = 0
                        .ConnectionProperties.Item("Locale Identifier").Value = 2052
                        .ConnectionProperties.Item("Prompt").Value = 2
                        ' -1 asks OLE DB to enable all of its services, such as pooling, for this
                        ' provider.
                        .ConnectionProperties.Item("OLE DB Services").Value = -1
                        .DataSource = "(DESCRIPTION=(CID=GTU_APP)(ADDRESS_LIST=(ADDRESS=(PROTOCOL=TCP)(HOST=" & ConnOra.StrSvr & ")(PORT=" & ConnOra.StrPort & ")))(CONNECT_DATA=(SID=" & ConnOra.StrDB & ")(SERVER=DEDICATED)))"
                        .UserID = ConnOra.StrUser
                        .Password = ConnOra.StrPw
                        .ID = 7
                    End With
            End Select
            ' Shared tail for every branch. It adds the configured connection and marks it
            ' reusable so the several tasks that name this ID can share it. It then releases any
            ' open handle and drops the module reference so the next call starts clean.
            oPackage.Connections.Add(oConnection)
            oConnection.Reusable = True
            oConnection.ReleaseConnection()
            oConnection = Nothing
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03003", "取数连接失败！")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Registers a read-only Jet connection to one more source file under an ID the caller chooses,
    ''' using the same workgroup file and credentials as the destination connection. mCallCopMdbBal
    ''' uses IDs 110 to 128, one per file, so each pump task can name its own source.
    ''' </summary>
    Private Function CreategetdbConn(ByVal _dSource As String, ByVal _mId As Integer) As Boolean
        '功能：创建数据库连接
        '参数: _dSource 账套路径
        '      _mId     连接编号
        '返回值:布尔值，如果成功为true，失败为FALSE
        '日期：2006-11-14
        Try
            oConnection = oPackage.Connections.New("Microsoft.Jet.OLEDB.4.0")
            With oConnection
                .ConnectionProperties.Item("Data Source").Value = _dSource
                .ConnectionProperties.Item("Mode").Value = 1
                .ConnectionProperties.Item("Jet OLEDB:System database").Value = dbSysTFilePath
                .DataSource = _dSource
                .UserID = TUserName
                .Password = TPassword
                .ID = _mId
            End With
            oPackage.Connections.Add(oConnection)
            oConnection.Reusable = True
            oConnection.ReleaseConnection()
            oConnection = Nothing
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03003", "取数连接失败！")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds a string of lngNum characters, each drawn at random from 62 digits and letters; a
    ''' zero or negative length gives an empty string. Randomize reseeds the VB generator from the
    ''' system timer on each call.
    ''' </summary>
    Public Function GetRndString(ByVal lngNum As Long) As String
        '功能：获取随机数
        '参数: lngNum  位数
        '返回值:返回随机数
        '日期：2006-4-22
        Dim lngTemp As Long
        Dim j As Integer
        Dim k As String
        Try
            If lngNum <= 0 Then Return ""
            ' The function name doubles as the accumulator: it starts empty and each pass appends
            ' one character, so lngNum = 8 gives exactly eight characters.
            GetRndString = String.Empty
            '设置初始字符
            k = "1234567890ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz"
            ' j is the alphabet length, 62, used to scale Rnd into a 1-based position for Mid.
            j = Len(k)
            Randomize()
            For lngTemp = 1 To lngNum
                ' Rnd() is in [0, 1) and j is 62, so Int(Rnd() * 62 + 1) picks a position from 1
                ' to 62 in k. For example, Rnd() = 0.5 gives Int(32) = 32, the character "V".
                GetRndString = GetRndString & _
                    Mid(k, Int(Rnd() * j + 1), 1)
            Next lngTemp

            Return GetRndString
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03004", "无随机数！")
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Opens the freshly copied destination file through DAO and drops its Voucher and VoucherEntry
    ''' tables; every other table the template carries is left in place. It returns False when the
    ''' file cannot be opened or holds no user tables, and CreateAccTabSteps then stops before
    ''' defining any package work.
    ''' </summary>
    Private Function DeleteDatabase() As Boolean
        '功能：删除临时数据库中的表
        '返回值:布尔值，如果成功为true，失败为FALSE
        '日期：2005-4-15
        Dim d As Database
        Dim r As Recordset
        Try
            d = getDAOConnDB(dbDesFilePath)
            If d Is Nothing Then Return False

            ' MSysObjects is Access's own catalog. Type 1 with Flags 0 selects ordinary local
            ' tables and leaves out the MSys system tables.
            r = d.OpenRecordset("SELECT Name FROM MSysObjects where Flags=0 and Type=1")
            If r IsNot Nothing Then
                ' RecordCount on a freshly opened DAO recordset is 0 only when no row came back,
                ' so it works as an emptiness test even without MoveLast.
                If r.RecordCount = 0 Then Return False

                ' Both tables are dropped in one statement. Any error, such as a missing table,
                ' lands in the Catch and makes the function return False.
                d.Execute("drop table  Voucher,VoucherEntry")
                r.Close()
                d.Close()
            End If
            ' A Nothing recordset skips the drop and still reports success.
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03006", "删除表失败！")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes the temporary destination file; a missing file is not an error.
    ''' GLApp.ClosedConnection runs first so that no connection still holds the file open when
    ''' File.Delete is called.
    ''' </summary>
    Public Sub DelTempDBFiles()
        '功能：删除临时数据库
        '日期：2005-4-15
        Try
            '关闭连接
            GLApp.ClosedConnection()
            If File.Exists(dbDesFilePath) Then File.Delete(dbDesFilePath)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03020", "删除文件错误。")
        End Try
    End Sub

    ''' <summary>
    ''' Runs one query on the shared oOlecon and returns every result set in a new DataSet. After an
    ''' error it logs, shows error 03007 and returns Nothing. Fill opens oOlecon itself if it is
    ''' closed and closes it again afterwards, so the caller does not need to open it for reads.
    ''' </summary>
    Public Function SelectRecord(ByVal selectCommand As String) As DataSet
        '功能：选择SQL语句
        '参数: selectCommand  SQL语句
        '返回值:Dataset 
        '日期：2006-4-22
        Dim myOleDbCommand As OleDbCommand
        Dim myDataSet As DataSet
        Dim myOleDbDataAdapter As OleDbDataAdapter

        Try
            myOleDbCommand = New OleDbCommand
            With myOleDbCommand
                .Connection = oOlecon
                .CommandText = selectCommand
                .CommandType = CommandType.Text
            End With

            myOleDbDataAdapter = New OleDbDataAdapter(myOleDbCommand)
            myDataSet = New DataSet
            ' With no table mapping given, Fill creates one DataTable per result set, named Table,
            ' Table1 and so on.
            myOleDbDataAdapter.Fill(myDataSet)

            ' Disposing the command and the adapter leaves oOlecon open or closed as it was; the
            ' connection is shared and outlives this call.
            myOleDbCommand.Dispose()
            myOleDbDataAdapter.Dispose()
            Return myDataSet
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03007", "查询出现异常！")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs one non-query statement on oOlecon and reports only success or failure; the affected
    ''' row count is discarded. Unlike SelectRecord, ExecuteNonQuery needs oOlecon already open, so
    ''' a closed connection ends in the Catch and returns False. With ShowError = False the user
    ''' sees no message, but the failure is still written to the error log.
    ''' </summary>
    Public Function ExecuteAccess(ByVal selectCommand As String, Optional ByVal ShowError As Boolean = True) As Boolean
        '功能：执行SQL语句
        '参数: selectCommand  SQL语句
        '返回值:布尔值，如果成功为true，失败为FALSE
        '日期：2006-4-22
        Dim myOleDbCommand As OleDbCommand

        Try
            myOleDbCommand = New OleDbCommand
            With myOleDbCommand
                .Connection = oOlecon
                .CommandText = selectCommand
                .CommandType = CommandType.Text
                .ExecuteNonQuery()
                .Dispose()

            End With
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            If ShowError = True Then MsgShow(ex, "03008", "执行出现异常！")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Overload for a VB Collection of statements. It copies them into a string array and hands
    ''' them to the array overload, so all of them run in one transaction. It returns -1 without
    ''' touching the database when cn is Nothing or the collection is empty.
    ''' </summary>
    Public Function ExecuteNonQuerys(ByVal sql As Collection, ByVal cn As OleDbConnection) As Integer
        '功能：执行多条SQL语句
        '参数: cn  数据库连接
        '返回值 ：成功返回执行结果标志，失败返回－1
        '日期：2006-4-22
        Try
            Dim strSql() As String
            Dim i As Integer

            If cn Is Nothing Then Return -1

            If sql.Count > 0 Then
                ' Collection indexes start at 1 while the array starts at 0, hence sql(i) going to
                ' strSql(i - 1); three items fill strSql(0) to strSql(2).
                ReDim strSql(sql.Count - 1)
                For i = 1 To sql.Count
                    strSql(i - 1) = CType(sql(i), String)
                Next i
                Return ExecuteNonQuerys(strSql, cn)
            Else
                Return -1
            End If

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03023")
        End Try
    End Function

    ''' <summary>
    ''' Runs every statement in order on one command inside a single transaction on cn, which must
    ''' already be open for BeginTransaction to succeed. It commits only after the last statement,
    ''' so any failure rolls back all earlier ones and returns -1. The result is the sum of the
    ''' ExecuteNonQuery results; for example, updates that touch 2, 0 and 5 rows give 7.
    ''' </summary>
    Public Function ExecuteNonQuerys(ByVal sql() As String, ByVal cn As OleDbConnection) As Integer
        '功能：执行多条SQL语句
        '参数: cn  数据库连接
        '返回值 ：成功返回执行结果标志，失败返回－1
        '日期：2006-4-22
        Dim iRowAffected As Integer = 0
        ' Declared outside the Try so the Catch can see whether BeginTransaction got far enough to
        ' create it. If that call failed, tran stays Nothing and there is nothing to roll back.
        Dim tran As IDbTransaction = Nothing
        Try
            tran = cn.BeginTransaction
            Dim cmd As IDbCommand = cn.CreateCommand
            ' OleDb requires every command on a connection with a pending transaction to carry
            ' that transaction; without this line ExecuteNonQuery would throw.
            cmd.Transaction = tran

            Dim i As Integer
            For i = 0 To UBound(sql)
                cmd.CommandText = sql(i)
                ' For statements other than INSERT, UPDATE and DELETE, such as CREATE TABLE,
                ' ExecuteNonQuery returns -1, and that -1 is added into the total like any other
                ' count.
                iRowAffected += cmd.ExecuteNonQuery()
            Next
            tran.Commit()
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            iRowAffected = -1
            If tran IsNot Nothing Then tran.Rollback()
        End Try
        Return iRowAffected
    End Function
    ''' <summary>
    ''' Escapes a value for use inside a single-quoted SQL literal by doubling each apostrophe, so
    ''' it's becomes it''s; Nothing gives an empty string. It changes no other characters and does
    ''' not add the surrounding quotes.
    ''' </summary>
    Public Function CheckSQL(ByVal strSQL As String) As String
        '功能：检查sql语句
        '参数: strSQL  sql语句
        '返回值:单引号转义后的字符串，失败为空字符串
        '日期：2006-4-22
        Try
            ' IsNothing, not an empty-string test, decides the branch, so an empty input goes
            ' through Replace and comes back empty.
            If Not IsNothing(strSQL) Then
                strSQL = Replace(strSQL, "'", "''")
            Else
                strSQL = ""
            End If
            CheckSQL = strSQL
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            CheckSQL = ""
        End Try
    End Function
    ''' <summary>
    ''' Overwrites the first 40 bytes of the destination file in place with one of two headers:
    ''' TitleStrChange for Encrypt, TitleStr for Decrypt. The rest of the file keeps its content. It
    ''' returns False when the file does not exist, and each header array must hold at least 40
    ''' bytes or Write throws and the call returns False.
    ''' </summary>
    Public Function EncryptDecrypt(ByRef iType As eEnType) As Boolean
        '功能：加密或者解密
        '参数: iType  枚举加密解密
        '返回值：布尔值，如果成功为true，失败为FALSE
        '日期：2005-5-4
        If Not File.Exists(dbDesFilePath) Then Return False
        ' The existence check above means OpenOrCreate only ever opens an existing file here. The
        ' stream is created outside the Try, so an open failure, such as a locked file, goes to
        ' the caller instead of being logged.
        Dim fs As FileStream = New FileStream(dbDesFilePath, FileMode.OpenOrCreate)
        Try
            ' The write starts at offset 0, where the header bytes sit, so it replaces them and
            ' does not append.
            fs.Seek(0, SeekOrigin.Begin)
            ' Any other eEnType value writes nothing and still returns True.
            Select Case iType
                Case eEnType.Encrypt
                    fs.Write(TitleStrChange, 0, 40)
                Case eEnType.Decrypt
                    fs.Write(TitleStr, 0, 40)
            End Select
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03009", "加/解密失败！")
            Return False
        Finally
            ' Closing in Finally flushes the written bytes to disk on the success path as well as
            ' the failure path.
            fs.Close()
        End Try
    End Function

    ''' <summary>
    ''' Prepares the destination file and the create half of the package. It copies the template
    ''' dbTFilePath over a fresh dbDesFilePath, drops Voucher and VoucherEntry, registers the
    ''' destination as connection 2, and adds all 30 step names and the 17 create-table tasks. The
    ''' copy steps among those 30 get their tasks from mCallCopyDataBase. If the Catch runs, the
    ''' function ends without a Return and yields False, the Boolean default.
    ''' </summary>
    Public Function CreateAccTabSteps() As Boolean
        '功能：创建账套数据库的所有表、数据结构及索引
        '返回值：布尔值，如果成功为true，失败为FALSE
        '日期：2005-3-16
        Try
            '关闭所有连接
            GLApp.ClosedConnection()
            ' Without the template there is nothing to copy, so the function stops before touching
            ' any existing destination file.
            If Not File.Exists(dbTFilePath) Then Return False
            '建立取数数据库
            If File.Exists(dbDesFilePath) Then File.Delete(dbDesFilePath)
            ' File.Copy is called with overwrite False, which is why any earlier destination file
            ' is deleted first. Closing the connections above keeps that delete from failing on a
            ' file that is still open.
            File.Copy(dbTFilePath, dbDesFilePath, False) '从模板数据库复制表结构
            ' Order matters: the tables are dropped through DAO before connection 2 is registered
            ' and before any create-table task is defined.
            If Not DeleteDatabase() Then Return False
            If Not CreateGetDataConnection(DataBaseType.DesAccess) Then Return False
            If Not SetStep() Then Return False
            If Not CreateTempDataBase() Then Return False
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03010", "建立临时数据库表结构失败！")
        End Try
    End Function
    '     创建名为mdbpath的mdb文件
    Public Function CreateMdbTabSteps() As Boolean
        ' Builds the per-period half of the package. It registers the destination as connection 2,
        ' adds 40 steps (the 38 create names plus CopBalance1 and CopAccount1) and adds the 38
        ' create-table tasks. The two copy steps get their tasks from mCallCopMdbBal. As in
        ' CreateAccTabSteps, the Catch path yields False.
        Try

            If Not CreateGetDataConnection(DataBaseType.DesAccess) Then Return False
            If Not SetBalStep() Then Return False
            If Not CreateMdbBal() Then Return False
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03010", "建立临时数据库表结构失败！")
        End Try
    End Function
    ''' <summary>
    ''' Adds one DTS step for each name in strTemp plus CopBalance1 and CopAccount1, 40 steps in
    ''' all. Each step's TaskName is its own name, so it binds to the task with that name when the
    ''' package runs. Only the last step added gets CloseConnection = True, because oStep still
    ''' points at it after the loop.
    ''' </summary>
    Private Function SetBalStep() As Boolean
        '功能：定义Bal各个步骤
        '返回值：布尔值，如果成功为true，失败为FALSE
        '日期：2006-11-14	_gdbPath._mdbpath 
        Dim oStep As DTS.Step
        Dim sArray As String
        Try
            oStep = Nothing
            '定义步骤       
            Dim sTempArray() As String
            sArray = strTemp & ":" & "CopBalance1:CopAccount1"
            sTempArray = sArray.Split(":")
            For i As Integer = 0 To sTempArray.Length - 1
                ' Steps.New only creates the step object; the step joins the package when
                ' Steps.Add is called, so both calls are needed for each name.
                oStep = oPackage.Steps.New
                oStep.Name = sTempArray(i).ToString
                oStep.TaskName = oStep.Name
                oPackage.Steps.Add(oStep)
            Next
     
           
            oStep.CloseConnection = True
            oStep = Nothing
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03021", "模块定义步骤错误。")
            Return False
        End Try
    End Function
   
    ''' <summary>
    ''' Same as SetBalStep, but for a colon list the caller supplies; mCallCopMdbBal uses it to add
    ''' the CopBalanceN and CopAccountN steps for each further file. An empty string still yields
    ''' one step with an empty name, because Split always returns at least one element.
    ''' </summary>
    Private Function SetBalStep2n(ByVal _mstrtemp As String) As Boolean
        '功能：定义Bal各个步骤
        '返回值：布尔值，如果成功为true，失败为FALSE
        '日期：2006-11-14	_gdbPath._mdbpath 
        Dim oStep As DTS.Step
        Dim sArray As String
        Try
            oStep = Nothing
            '定义步骤       
            Dim sTempArray() As String
            sArray = _mstrtemp
            sTempArray = sArray.Split(":")
            For i As Integer = 0 To sTempArray.Length - 1
                oStep = oPackage.Steps.New
                oStep.Name = sTempArray(i).ToString
                oStep.TaskName = oStep.Name
                oPackage.Steps.Add(oStep)
            Next


            oStep.CloseConnection = True
            oStep = Nothing
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03021", "模块定义步骤错误。")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Registers the source connection for dbType and adds the 13 copy tasks that fill the
    ''' destination tables, using the ID that connection got: SQL 1, Access 3, PwdAccess 5,
    ''' SysAccess 4, Oracle 7. The PwdAccess and SysAccess cases also copy the SystemAcc row through
    ''' one extra step and task. It must run after CreateAccTabSteps, which registers destination
    ''' connection 2 and adds the matching steps. A failed call exits with False, the default.
    ''' </summary>
    Public Function mCallCopyDataBase(ByVal dbType As DataBaseType) As Boolean
        '功能：创建复制数据库
        '返回值：布尔值，如果成功为true，失败为FALSE
        '日期：2005-4-14
        Try
            ' A dbType not listed here, DesAccess among them, registers nothing and goes straight
            ' to the cashier part.
            Select Case dbType
                Case DataBaseType.SQL
                    If Not CreateGetDataConnection(DataBaseType.SQL) Then Exit Function
                    If Not CopyGLDataBase(1) Then Exit Function

                Case DataBaseType.Access
                    If Not CreateGetDataConnection(DataBaseType.Access) Then Exit Function
                    If Not CopyGLDataBase(3) Then Exit Function

                Case DataBaseType.PwdAccess
                    If Not CreateGetDataConnection(DataBaseType.PwdAccess) Then Exit Function
                    If Not CopyGLDataBase(5) Then Exit Function
                    '复制系统账套信息
                    If Not SetSysAcctStep() Then Exit Function
                    ' Source ID 5 matches the PwdAccess connection just registered, and
                    ' destination 2 is the temporary file. SetSysAcctStep runs first so that a
                    ' step named CopDSystemAcc exists for this task.
                    If Not CopyAcctDataBase(5, 2, g_GetDataSQL.SystemAcc) Then Exit Function

                Case DataBaseType.SysAccess
                    If Not CreateGetDataConnection(DataBaseType.SysAccess) Then Exit Function
                    If Not CopyGLDataBase(4) Then Exit Function
                    '复制系统账套信息
                    If Not SetSysAcctStep() Then Exit Function
                    If Not CopyAcctDataBase(4, 2, g_GetDataSQL.SystemAcc) Then Exit Function

                Case DataBaseType.Oracle
                    If Not CreateGetDataConnection(DataBaseType.Oracle) Then Exit Function
                    If Not CopyGLDataBase(7) Then Exit Function
            End Select
            '出纳
            If g_GetDataSQL.cn_Account = "" Then Return True
            ' Both calls are Subs that log their own errors, so a failure in the cashier part
            ' still leaves this function returning True. CopyDBCashier receives dbType itself, so
            ' the enum's numeric value becomes the source connection ID its tasks name.
            SetCashierStep()
            CopyDBCashier(dbType)
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03012", "复制账套信息数据失败！")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Adds copy tasks for up to 19 source files into the per-period tables. The first file,
    ''' _mdbpath, always connects as ID 110 and is copied into Balance1 and Account1, whose steps
    ''' SetBalStep already added. Each further non-empty path N (1 to 18) adds steps CopBalanceN+1
    ''' and CopAccountN+1, a connection with ID 110 + N, and two pump tasks into BalanceN+1 and
    ''' AccountN+1. This must run after CreateMdbTabSteps; a failed call exits with False.
    ''' </summary>
    Public Function mCallCopMdbBal() As Boolean
        '功能：复制账套信息数据
        ' 日期：2006-11-14	_gdbPath._mdbpath 
        Try
            ' ID 110 starts the file connection IDs, and each later file uses 110 plus its path
            ' number, so _mdbpath18 gets 128.
            If Not CreategetdbConn(_gdbPath._mdbpath, 110) Then Exit Function
            '复制账套信息
            If Not CopyGLBakBalance(110) Then Exit Function
            '连接下一个mdb
            If _gdbPath._mdbpath1 <> "" Then
                ' Steps are added first, then the connection, then the tasks. The step names
                ' passed here must equal the task names passed to CopyGLBakBalance1 so that each
                ' step finds its task.
                If Not SetBalStep2n("CopBalance2:CopAccount2") Then Exit Function
                If Not CreategetdbConn(_gdbPath._mdbpath1, 111) Then Exit Function
                If Not CopyGLBakBalance1("CopBalance2:CopAccount2", "Balance2:Account2", 111) Then Exit Function
            End If
            ' Each block tests its own path, so an empty path skips only its own block. For
            ' example, with _mdbpath2 empty and _mdbpath3 set, Balance3 gets no copy task while
            ' Balance4 is loaded from connection 113.
            If _gdbPath._mdbpath2 <> "" Then
                If Not SetBalStep2n("CopBalance3:CopAccount3") Then Exit Function
                If Not CreategetdbConn(_gdbPath._mdbpath2, 112) Then Exit Function
                If Not CopyGLBakBalance1("CopBalance3:CopAccount3", "Balance3:Account3", 112) Then Exit Function
            End If
            If _gdbPath._mdbpath3 <> "" Then
                If Not SetBalStep2n("CopBalance4:CopAccount4") Then Exit Function
                If Not CreategetdbConn(_gdbPath._mdbpath3, 113) Then Exit Function
                If Not CopyGLBakBalance1("CopBalance4:CopAccount4", "Balance4:Account4", 113) Then Exit Function
            End If

            If _gdbPath._mdbpath4 <> "" Then
                If Not SetBalStep2n("CopBalance5:CopAccount5") Then Exit Function
                If Not CreategetdbConn(_gdbPath._mdbpath4, 114) Then Exit Function
                If Not CopyGLBakBalance1("CopBalance5:CopAccount5", "Balance5:Account5", 114) Then Exit Function
            End If
            If _gdbPath._mdbpath5 <> "" Then
                If Not SetBalStep2n("CopBalance6:CopAccount6") Then Exit Function
                If Not CreategetdbConn(_gdbPath._mdbpath5, 115) Then Exit Function
                If Not CopyGLBakBalance1("CopBalance6:CopAccount6", "Balance6:Account6", 115) Then Exit Function
            End If
            If _gdbPath._mdbpath6 <> "" Then
                If Not SetBalStep2n("CopBalance7:CopAccount7") Then Exit Function
                If Not CreategetdbConn(_gdbPath._mdbpath6, 116) Then Exit Function
                If Not CopyGLBakBalance1("CopBalance7:CopAccount7", "Balance7:Account7", 116) Then Exit Function
            End If
            If _gdbPath._mdbpath7 <> "" Then
                If Not SetBalStep2n("CopBalance8:CopAccount8") Then Exit Function
                If Not CreategetdbConn(_gdbPath._mdbpath7, 117) Then Exit Function
                If Not CopyGLBakBalance1("CopBalance8:CopAccount8", "Balance8:Account8", 117) Then Exit Function
            End If
            If _gdbPath._mdbpath8 <> "" Then
                If Not SetBalStep2n("CopBalance9:CopAccount9") Then Exit Function
                If Not CreategetdbConn(_gdbPath._mdbpath8, 118) Then Exit Function
                If Not CopyGLBakBalance1("CopBalance9:CopAccount9", "Balance9:Account9", 118) Then Exit Function
            End If
            If _gdbPath._mdbpath9 <> "" Then
                If Not SetBalStep2n("CopBalance10:CopAccount10") Then Exit Function
                If Not CreategetdbConn(_gdbPath._mdbpath9, 119) Then Exit Function
                If Not CopyGLBakBalance1("CopBalance10:CopAccount10", "Balance10:Account10", 119) Then Exit Function
            End If
            If _gdbPath._mdbpath10 <> "" Then
                If Not SetBalStep2n("CopBalance11:CopAccount11") Then Exit Function
                If Not CreategetdbConn(_gdbPath._mdbpath10, 120) Then Exit Function
                If Not CopyGLBakBalance1("CopBalance11:CopAccount11", "Balance11:Account11", 120) Then Exit Function
            End If
            If _gdbPath._mdbpath11 <> "" Then
                If Not SetBalStep2n("CopBalance12:CopAccount12") Then Exit Function
                If Not CreategetdbConn(_gdbPath._mdbpath11, 121) Then Exit Function
                If Not CopyGLBakBalance1("CopBalance12:CopAccount12", "Balance12:Account12", 121) Then Exit Function
            End If
            If _gdbPath._mdbpath12 <> "" Then
                If Not SetBalStep2n("CopBalance13:CopAccount13") Then Exit Function
                If Not CreategetdbConn(_gdbPath._mdbpath12, 122) Then Exit Function
                If Not CopyGLBakBalance1("CopBalance13:CopAccount13", "Balance13:Account13", 122) Then Exit Function
            End If
            If _gdbPath._mdbpath13 <> "" Then
                If Not SetBalStep2n("CopBalance14:CopAccount14") Then Exit Function
                If Not CreategetdbConn(_gdbPath._mdbpath13, 123) Then Exit Function
                If Not CopyGLBakBalance1("CopBalance14:CopAccount14", "Balance14:Account14", 123) Then Exit Function
            End If
            If _gdbPath._mdbpath14 <> "" Then
                If Not SetBalStep2n("CopBalance15:CopAccount15") Then Exit Function
                If Not CreategetdbConn(_gdbPath._mdbpath14, 124) Then Exit Function
                If Not CopyGLBakBalance1("CopBalance15:CopAccount15", "Balance15:Account15", 124) Then Exit Function
            End If
            If _gdbPath._mdbpath15 <> "" Then
                If Not SetBalStep2n("CopBalance16:CopAccount16") Then Exit Function
                If Not CreategetdbConn(_gdbPath._mdbpath15, 125) Then Exit Function
                If Not CopyGLBakBalance1("CopBalance16:CopAccount16", "Balance16:Account16", 125) Then Exit Function
            End If
            If _gdbPath._mdbpath16 <> "" Then
                If Not SetBalStep2n("CopBalance17:CopAccount17") Then Exit Function
                If Not CreategetdbConn(_gdbPath._mdbpath16, 126) Then Exit Function
                If Not CopyGLBakBalance1("CopBalance17:CopAccount17", "Balance17:Account17", 126) Then Exit Function
            End If
            If _gdbPath._mdbpath17 <> "" Then
                If Not SetBalStep2n("CopBalance18:CopAccount18") Then Exit Function
                If Not CreategetdbConn(_gdbPath._mdbpath17, 127) Then Exit Function
                If Not CopyGLBakBalance1("CopBalance18:CopAccount18", "Balance18:Account18", 127) Then Exit Function
            End If
            If _gdbPath._mdbpath18 <> "" Then
                If Not SetBalStep2n("CopBalance19:CopAccount19") Then Exit Function
                If Not CreategetdbConn(_gdbPath._mdbpath18, 128) Then Exit Function
                If Not CopyGLBakBalance1("CopBalance19:CopAccount19", "Balance19:Account19", 128) Then Exit Function
            End If

            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03012", "复制账套信息数据失败！")
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Adds one step for each of the 30 names in mstrTemp, create steps first and copy steps after,
    ''' each bound by name to the task of the same name. Only the last one, CopSubAcct, gets
    ''' CloseConnection = True.
    ''' </summary>
    Private Function SetStep() As Boolean
        '功能：定义各个步骤
        '返回值：布尔值，如果成功为true，失败为FALSE
        '日期：2005-3-17
        Dim oStep As DTS.Step
        Dim sTemp As String
        Try
            oStep = Nothing
            '定义步骤
            Dim sTempArray() As String
            sTempArray = mstrTemp.Split(":")

            For i As Integer = 0 To sTempArray.Length - 1
                sTemp = sTempArray(i).ToString
                oStep = oPackage.Steps.New
                With oStep
                    .Name = sTemp
                    .TaskName = .Name
                End With
                oPackage.Steps.Add(oStep)
            Next

            oStep.CloseConnection = True
            oStep = Nothing
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03013", "定义步骤错误！")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds one Execute SQL task for each name in strTemp, running the CREATE statement at the same
    ''' index of g_strCrMdbBal against connection 2. Index 0 pairs CrBalance1 with CREATE TABLE
    ''' [Balance1], and index 1 pairs CrAccount1 with CREATE TABLE [Account1]. If the statement list
    ''' were shorter than the name list, the index would run past its end and the function would
    ''' return False.
    ''' </summary>
    Private Function CreateMdbBal() As Boolean
        '功能：创建临时数据库的所有表、数据结构及索引
        '返回值：布尔值，如果成功为true，失败为FALSE
        '日期：2005-4-3
        Dim sTempArray() As String
        Dim sCreateTempArray() As String
        Try
            sTempArray = strTemp.Split(":")
            sCreateTempArray = g_strCrMdbBal.Split(":")

            For i As Integer = 0 To sTempArray.Length - 1
                oTask = oPackage.Tasks.New("DTSExecuteSQLTask")
                ' CustomTask is the typed task inside the generic shell. Its properties are set
                ' here, but the shell oTask is what gets added to the package.
                oESQLTask = oTask.CustomTask
                With oESQLTask
                    .Name = sTempArray(i).ToString
                    .SQLStatement = sCreateTempArray(i).ToString
                    .ConnectionID = 2
                End With
                oPackage.Tasks.Add(oTask)
            Next
            oESQLTask = Nothing
            oTask = Nothing
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03014", "创建表失败！")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds the 17 create-table tasks named in mCreateName, each running the statement at the same
    ''' position in g_strCreateTables on destination connection 2. A task name is only a label for
    ''' its step; the statement's position, not the name, decides which table the task creates.
    ''' </summary>
    Private Function CreateTempDataBase() As Boolean
        '功能：创建临时数据库的所有表、数据结构及索引
        '返回值：布尔值，如果成功为true，失败为FALSE
        '日期：2005-3-17
        Dim sTempArray() As String
        Dim sCreateTempArray() As String
        Try
            sTempArray = mCreateName.Split(":")
            sCreateTempArray = g_strCreateTables.Split(":")

            For i As Integer = 0 To sTempArray.Length - 1
                oTask = oPackage.Tasks.New("DTSExecuteSQLTask")
                oESQLTask = oTask.CustomTask
                With oESQLTask
                    .Name = sTempArray(i).ToString
                    .SQLStatement = sCreateTempArray(i).ToString
                    .ConnectionID = 2
                End With
                oPackage.Tasks.Add(oTask)
            Next
            oESQLTask = Nothing
            oTask = Nothing
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03014", "创建表失败！")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds one data pump task for each name in mCopyDataName. Each task reads from connection
    ''' SouconnID and writes into the table named at the same index of g_DataBaseTableName, on
    ''' connection 2. The source query is picked by that table name from g_GetDataSQL, and a name
    ''' that matches no case leaves the pump without a source statement. Tasks already added stay in
    ''' the package if a later one fails.
    ''' </summary>
    Private Function CopyGLDataBase(ByVal SouconnID As Integer) As Boolean
        '功能：复制账套数据库
        '返回值：布尔值，如果成功为true，失败为FALSE
        '日期：2005-3-23
        Try
            Dim sCopyArray() As String
            Dim sCopyTemp() As String

            sCopyArray = mCopyDataName.Split(":")
            sCopyTemp = g_DataBaseTableName.Split(":")

            For i As Integer = 0 To sCopyArray.Length - 1
                oTask = oPackage.Tasks.New("DTSDataPumpTask")
                oPumpTask = oTask.CustomTask
                oPumpTask.Name = sCopyArray(i).ToString
                oPumpTask.SourceConnectionID = SouconnID
                Select Case sCopyTemp(i).ToString
                    Case "Account"
                        oPumpTask.SourceSQLStatement = g_GetDataSQL.Account
                    Case "Balance"
                        oPumpTask.SourceSQLStatement = g_GetDataSQL.Balance
                    Case "GLCy"
                        oPumpTask.SourceSQLStatement = g_GetDataSQL.GLCy
                    Case "Item"
                        oPumpTask.SourceSQLStatement = g_GetDataSQL.Item
                    Case "ItemClass"
                        oPumpTask.SourceSQLStatement = g_GetDataSQL.ItemClass
                    Case "MultiColumn"
                        oPumpTask.SourceSQLStatement = g_GetDataSQL.MultiColumn
                    Case "MultiColumnLedger"
                        oPumpTask.SourceSQLStatement = g_GetDataSQL.MultiColumnLedger
                    Case "QtyBal"
                        oPumpTask.SourceSQLStatement = g_GetDataSQL.QtyBal
                    Case "Voucher"
                        oPumpTask.SourceSQLStatement = g_GetDataSQL.Voucher
                    Case "VoucherEntry"
                        oPumpTask.SourceSQLStatement = g_GetDataSQL.VoucherEntry
                    Case "VoucherGroup"
                        oPumpTask.SourceSQLStatement = g_GetDataSQL.VoucherGroup
                    Case "Levenl"
                        oPumpTask.SourceSQLStatement = g_GetDataSQL.Levenl
                    Case "SubAcct"
                        oPumpTask.SourceSQLStatement = g_GetDataSQL.SubAcct
                End Select
                oPumpTask.DestinationConnectionID = 2
                oPumpTask.DestinationObjectName = sCopyTemp(i).ToString
                ' Each pump gets a copy transformation before it is added. If that fails, the
                ' function exits with False, the Boolean default, and Finally still clears the
                ' module references.
                If Not TransformationObject(oPumpTask) Then Exit Function
                oPackage.Tasks.Add(oTask)
            Next
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03015", "复制数据失败！")
            Return False
        Finally
            oPumpTask = Nothing
            oTask = Nothing
        End Try
    End Function
    '复制账套信息
    Private Function CopyGLBakBalance(ByVal SouconnID As Integer) As Boolean
        '功能：复制账套数据库
        '返回值：布尔值，如果成功为true，失败为FALSE
        '日期：2005-3-23
        Try
            ' Adds the two pump tasks for the first period file. CopBalance1 copies every row of
            ' Balance from SouconnID into Balance1, and CopAccount1 copies Account into Account1,
            ' both on connection 2. These fixed names match the two extra steps that SetBalStep
            ' adds.
            Dim sCopy As String = "CopBalance1:CopAccount1"
            Dim strtb As String = "Balance1:Account1"
            Dim sCopyArray() As String
            Dim sCopyTmp() As String
            sCopyArray = sCopy.Split(":")
            sCopyTmp = strtb.Split(":")

            For i As Integer = 0 To sCopyArray.Length - 1
                oTask = oPackage.Tasks.New("DTSDataPumpTask")
                oPumpTask = oTask.CustomTask
                oPumpTask.Name = sCopyArray(i).ToString
                oPumpTask.SourceConnectionID = SouconnID
                Select Case sCopyTmp(i).ToString
                    Case "Balance1"
                        oPumpTask.SourceSQLStatement = "Select * From Balance"
                    Case "Account1"
                        oPumpTask.SourceSQLStatement = "Select * From Account"
                End Select
                oPumpTask.DestinationConnectionID = 2
                oPumpTask.DestinationObjectName = sCopyTmp(i).ToString
                If Not TransformationObject(oPumpTask) Then Exit Function
                oPackage.Tasks.Add(oTask)
            Next
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03015", "复制数据失败！")
            Return False
        Finally
            oPumpTask = Nothing
            oTask = Nothing
        End Try
    End Function
    '复制账套信息
    Private Function CopyGLBakBalance1(ByVal _strCop As String, ByVal _strtb As String, ByVal SouconnID As Integer) As Boolean
        '功能：复制账套数据库
        '返回值：布尔值，如果成功为true，失败为FALSE
        '日期：2005-3-23
        Try
            ' General form of CopyGLBakBalance for any file. _strCop gives the two task names and
            ' _strtb the two destination tables, in Balance-then-Account order, because the first
            ' destination is fed from Balance and the second from Account. With _strtb =
            ' Balance4:Account4 and SouconnID 113, Balance4 receives Select * From Balance read
            ' through connection 113.
            Dim sCopyArray() As String
            Dim sCopyTmp() As String
            sCopyArray = _strCop.Split(":")
            sCopyTmp = _strtb.Split(":")

            For i As Integer = 0 To sCopyArray.Length - 1
                oTask = oPackage.Tasks.New("DTSDataPumpTask")
                oPumpTask = oTask.CustomTask
                oPumpTask.Name = sCopyArray(i).ToString
                oPumpTask.SourceConnectionID = SouconnID
                Select Case sCopyTmp(i).ToString
                    ' The Case values are recomputed from _strtb itself, so the first entry always
                    ' maps to Balance and the second to Account. A third entry would match neither
                    ' and get no source query.
                    Case _strtb.Split(":")(0).ToString
                        oPumpTask.SourceSQLStatement = "Select * From Balance"
                    Case _strtb.Split(":")(1).ToString
                        oPumpTask.SourceSQLStatement = "Select * From Account"
                End Select
                oPumpTask.DestinationConnectionID = 2
                oPumpTask.DestinationObjectName = sCopyTmp(i).ToString
                If Not TransformationObject(oPumpTask) Then Exit Function
                oPackage.Tasks.Add(oTask)
            Next
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03015", "复制数据失败！")
            Return False
        Finally
            oPumpTask = Nothing
            oTask = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Adds the single step CopDSystemAcc, which binds by name to the pump task that
    ''' CopyAcctDataBase creates; that task runs as part of the package only through this step.
    ''' </summary>
    Private Function SetSysAcctStep() As Boolean
        '功能：定义账套信息步骤
        '返回值：布尔值，如果成功为true，失败为FALSE
        '日期：2005-4-18
        Dim oStep As DTS.Step
        Try
            oStep = oPackage.Steps.New
            oStep.Name = "CopDSystemAcc"
            oStep.TaskName = oStep.Name
            oPackage.Steps.Add(oStep)
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03016", "账套信息定义步骤错误！")
            Return False
        Finally
            oStep = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Adds steps for the three cashier pump tasks, with the same names that CopyDBCashier uses. As
    ''' a Sub it only logs and shows error 03021 on failure, and it returns no result for callers to
    ''' check.
    ''' </summary>
    Private Sub SetCashierStep()
        '功能：定义出纳步骤
        '日期：2007-06-19
        Dim oStep As DTS.Step
        Try
            Dim sTempArray2() As String
            '定义步骤
            Dim sTemp As String = "Ccn_Balance:Ccn_Account:Ccn_xj_yhrjz"
            sTempArray2 = sTemp.Split(":")
            For i As Integer = 0 To sTempArray2.Length - 1
                oStep = oPackage.Steps.New
                oStep.Name = sTempArray2(i).ToString
                oStep.TaskName = oStep.Name
                oPackage.Steps.Add(oStep)
            Next

        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03021", "出纳模块定义步骤错误。")
        Finally
            oStep = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Adds three pump tasks that copy cn_Balance, cn_Account and cn_xj_yhrjz into the destination
    ''' file, reading from connection SouconnID. Three colon lists are split and paired by index:
    ''' the task name, the source query and the destination table.
    ''' </summary>
    Private Sub CopyDBCashier(ByVal SouconnID As Integer)
        '功能：复制出纳
        '日期：2007-06-19
        Try
            Dim cashtemp As String = "Ccn_Balance:Ccn_Account:Ccn_xj_yhrjz"
            ' The three source queries are joined with colons and split again below, so a query
            ' with a colon of its own shifts the pairing. For example, one colon inside the
            ' cn_Balance query would give the cn_Account task the tail of that query.
            Dim strSource As String = g_GetDataSQL.cn_Balance & ":" & g_GetDataSQL.cn_Account & ":" & g_GetDataSQL.cn_xj_yhrjz
            Dim strDesc As String = "cn_Balance:cn_Account:cn_xj_yhrjz"
            ' cashtemp is split again on every pass, and its three entries set the loop bound, so
            ' strSource and strDesc must each split into at least three parts.
            For i As Integer = 0 To cashtemp.Split(":").Length - 1
                '将数据导入临时库mdb
                oTask = oPackage.Tasks.New("DTSDataPumpTask")
                oPumpTask = oTask.CustomTask
                With oPumpTask
                    .Name = cashtemp.Split(":")(i).ToString
                    .SourceConnectionID = SouconnID
                    .SourceSQLStatement = strSource.Split(":")(i).ToString
                    .DestinationConnectionID = 2
                    .DestinationObjectName = strDesc.Split(":")(i).ToString
                End With
                ' A failed transformation, already logged inside TransformationObject, exits the
                ' Sub; tasks already added for earlier tables stay in the package.
                If Not TransformationObject(oPumpTask) Then Exit Sub
                oPackage.Tasks.Add(oTask)
            Next
            Return
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03022", "复制出纳模块数据失败。")
            Exit Sub
        Finally
            oPumpTask = Nothing
            oTask = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Adds the one pump task CopDSystemAcc, which runs SQLStr on SouconnID and writes the rows
    ''' into SystemAcc on DesconnID. Unlike the other copy functions, it clears oPumpTask and oTask
    ''' only on success.
    ''' </summary>
    Private Function CopyAcctDataBase(ByVal SouconnID As Integer, ByVal DesconnID As Integer, ByVal SQLStr As String) As Boolean
        '功能：复制账套信息数据
        '参数： SouconnID  源数据库连接
        '       DesconnID  目标数据库连接
        '       SQLStr     源数据库语句
        '返回值：布尔值，如果成功为true，失败为FALSE
        '日期：2005-4-18
        Try
            oTask = oPackage.Tasks.New("DTSDataPumpTask")
            oPumpTask = oTask.CustomTask
            With oPumpTask
                .Name = "CopDSystemAcc"
                .SourceConnectionID = SouconnID
                .SourceSQLStatement = SQLStr
                .DestinationConnectionID = DesconnID
                .DestinationObjectName = "SystemAcc"
            End With
            If Not TransformationObject(oPumpTask) Then Exit Function
            oPackage.Tasks.Add(oTask)
            oPumpTask = Nothing
            oTask = Nothing
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03017", "复制账套数据失败！")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Attaches a DTS copy transformation named DataPumpTransformCopy to the given pump. No source
    ''' or destination columns are listed, so the columns are matched by position. Each destination
    ''' table's CREATE column order therefore has to follow its source query's column order.
    ''' </summary>
    Private Function TransformationObject(ByRef DtsDataPump As DTS.DataPumpTask2) As Boolean
        '功能：设置转换传输对象
        '参数：DtsDataPump  DataPumpTask实例
        '返回值：布尔值，如果成功为true，失败为FALSE
        '日期：2006-5-23
        Try
            Dim oTransF As DTS.Transformation
            oTransF = DtsDataPump.Transformations.New("DTS.DataPumpTransformCopy")
            oTransF.Name = "DataPumpTransformCopy"
            DtsDataPump.Transformations.Add(oTransF)
            oTransF = Nothing
            Return True
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "03018", "转换失败！")
            Return False
        End Try
    End Function
   
End Module
