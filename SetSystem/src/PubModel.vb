''' <summary>
''' Returns the running executable's associated icon, or logs the failure and returns Nothing.
''' </summary>
Module PubModel
    '程序图标
    Public Function GetIcon() As Icon
        Try
            Return Icon.ExtractAssociatedIcon(Application.ExecutablePath)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Return Nothing
        End Try
    End Function
End Module
