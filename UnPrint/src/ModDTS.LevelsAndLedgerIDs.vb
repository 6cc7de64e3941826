Imports System.Data.OleDb

Partial Module ModDTS
    ''' <summary>
    ''' Sets Account.Levenl from the code length. Levenl.Levenlen holds each level's segment length
    ''' ("4-2-2" or "4,2,2"), so a level-n code is as long as the first n segments together.
    ''' </summary>
    Private Sub UpdateLevenl()
        Try
            Dim ds As DataSet = ModDTSCall.SelectRecord("select Levenlen from Levenl")
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then Exit Sub
            Dim strLen As String = Trim(GLApp.VIsDBNulls(ds.Tables(0).Rows(0)("Levenlen"), 0))
            If strLen = "" Then Exit Sub
            Dim aLen() As String = strLen.Split("-")
            If aLen.Length = 1 Then aLen = strLen.Split(",")
            Dim iLen As Integer = 0
            For i As Integer = 0 To aLen.Length - 1
                iLen = iLen + CInt(aLen(i))
                ExecuteParams("update Account set Levenl=? where len(NumberID)=?", i + 1, iLen)
            Next
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "04036", "更新科目级次失败。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Gives the MultiColumn rows the LedgerID of their multi-column ledger: the ledger whose
    ''' account code begins the column's account code.
    ''' </summary>
    Private Sub UpdateMultiLedgerID()
        Try
            Dim ds As DataSet = ModDTSCall.SelectRecord("select AccountID,LedgerID from MultiColumnLedger")
            If ds Is Nothing Then Exit Sub
            For Each dr As DataRow In ds.Tables(0).Rows
                ExecuteParams("update MultiColumn set LedgerID=? where AccountID like ?", CInt(GLApp.VIsDBNulls(dr("LedgerID"), 1)), GLApp.VIsDBNulls(dr("AccountID"), 0) & "%")
            Next
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            MsgShow(ex, "04037", "更新多栏账失败。", "")
        End Try
    End Sub

    ''' <summary>
    ''' Adds the account row (ClsID and DetailNumber '*') that an account lacks when it only has
    ''' item rows, summed from those rows, per currency, base, year and period.
    ''' </summary>
    Private Sub gInsertToBalance()
        ModDTSCall.ExecuteAccess("INSERT INTO Balance (AccountID,ClsID,DetailNumber,CurrencyID,Base,FYear,Period,BeginBalance,Debit,Credit,YtdDebit,YtdCredit,EndBalance)" & _
            " SELECT a.AccountID,'*','*',a.CurrencyID,a.Base,a.FYear,a.Period,Sum(a.BeginBalance),Sum(a.Debit),Sum(a.Credit),Sum(a.YtdDebit),Sum(a.YtdCredit),Sum(a.EndBalance)" & _
            " FROM Balance AS a WHERE a.ClsID<>'*' AND a.DetailNumber<>'*' AND NOT EXISTS (SELECT 1 FROM Balance AS b WHERE b.AccountID=a.AccountID AND b.ClsID='*' AND b.DetailNumber='*'" & _
            " AND b.CurrencyID=a.CurrencyID AND b.Base=a.Base AND b.FYear=a.FYear AND b.Period=a.Period) GROUP BY a.AccountID,a.CurrencyID,a.Base,a.FYear,a.Period", True)
    End Sub

    '在临时库连接上执行带参数的语句
    Private Sub ExecuteParams(ByVal sql As String, ByVal ParamArray values() As Object)
        Using cmd As New OleDbCommand(sql, ModDTSCall.oOlecon)
            For Each value As Object In values
                cmd.Parameters.AddWithValue("?", value)
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub
End Module
