Namespace Base64
    ''' <summary>
    ''' Base64 decoding of the licence text. The decrypted buffer keeps bytes after the text, so
    ''' decoding stops at the first character outside the Base64 alphabet.
    ''' </summary>
    Public Class Base64
        Public Shared Function Decode(ByVal text As String, ByVal key As Integer) As String
            Dim body As String = System.Text.RegularExpressions.Regex.Match(text, "^[A-Za-z0-9+/]*={0,2}").Value
            body = body.Substring(0, body.Length - body.Length Mod 4)
            Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(body))
        End Function
    End Class
End Namespace
