Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts short text with DES, the key's 8 ASCII characters serving as key and IV as in
''' Encrypto; the cipher text is kept as Base64.
''' </summary>
Public Class clsEncrypt
    Private mKey() As Byte

    Public Sub New(ByVal key As String)
        mKey = Encoding.ASCII.GetBytes(key)
    End Sub

    Public Function EncryptData(ByVal text As String) As String
        Dim data() As Byte = Encoding.UTF8.GetBytes(text)
        Using des As New DESCryptoServiceProvider
            Return Convert.ToBase64String(des.CreateEncryptor(mKey, mKey).TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    Public Function DecryptData(ByVal text As String) As String
        Dim data() As Byte = Convert.FromBase64String(text)
        Using des As New DESCryptoServiceProvider
            Return Encoding.UTF8.GetString(des.CreateDecryptor(mKey, mKey).TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function
End Class
