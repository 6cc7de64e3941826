Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts or decrypts one file in place with DES, using the ASCII bytes of a caller's key string
''' as both key and IV. A caller sets SourceFileName first, then calls EncryptFile or DecryptFile.
''' Each method writes its output to temp.dat in the current directory, and SwapFiles then copies
''' that file over the source and deletes it. The algorithm named in the constructor only decides
''' the array sizes set by ReDimByteArrays, because the file methods build their own DES provider.
''' </summary>
Friend Class Encrypto

    'Course symmetric encryption and decryption objects
    Private crpSym As SymmetricAlgorithm
    'File encryption vector
    Private abytIV As Byte()
    'Encrypted key
    Private abytKey As Byte()
    'Dummy value for key generation
    Private abytSalt As Byte()
    'original file name
    Private strSourceFile As String = ""


    Public Sub New(ByVal strCryptoName As String)
        '实例化
        crpSym = Security.Cryptography.SymmetricAlgorithm.Create(strCryptoName)
        ReDimByteArrays()
    End Sub


    ''' <summary>
    ''' The setter accepts only a path that exists at that moment. Otherwise it throws
    ''' FileNotFoundException and keeps the previous value, which starts as "".
    ''' </summary>
    Public Property SourceFileName() As String
        Get
            Return strSourceFile
        End Get
        Set(ByVal Value As String)
            'Check for the existing file
            If File.Exists(Value) Then
                strSourceFile = Value
            Else
                Throw New FileNotFoundException(Value & "文件不存在！")
            End If
        End Set
    End Property


    Public Sub EncryptFile(ByVal mEnKeys As String)
        Try
            Using mStreamIn As New FileStream(strSourceFile, FileMode.Open, FileAccess.Read)
            Using mStreamOut As New FileStream("temp.dat", FileMode.Create, FileAccess.Write)
            Dim mEncrypto As New DESCryptoServiceProvider
            ' DES needs exactly 8 key bytes, so a key string of another length makes this setter
            ' throw. The Catch then reports it, and the source file is untouched.
            mEncrypto.Key = ASCIIEncoding.ASCII.GetBytes(mEnKeys)
            mEncrypto.IV = ASCIIEncoding.ASCII.GetBytes(mEnKeys)
            Dim mDencrypt As ICryptoTransform = mEncrypto.CreateEncryptor()
            Dim mCSW As New CryptoStream(mStreamOut, mDencrypt, CryptoStreamMode.Write)

            ' An upper bound of Length - 1 gives exactly Length bytes. An empty file gives a
            ' zero-length array, yet still encrypts to one 8-byte padding block.
            Dim myB(mStreamIn.Length - 1) As Byte
            mStreamIn.Read(myB, 0, myB.Length)
            mCSW.Write(myB, 0, myB.Length)

            ' Closing the CryptoStream writes the final padded block, so DES in its default
            ' CBC/PKCS7 mode turns a 20-byte file into 24 bytes and a 16-byte file into 24 bytes.
            mCSW.Close()
            mStreamIn.Close()
            mStreamOut.Close()
            End Using
            End Using

            ' This runs only after both Using blocks have released the source and temp.dat, so the
            ' copy can overwrite the source.
            SwapFiles(False)
        Catch ex As Exception
            ' Failures are logged and shown under code 05001 but not rethrown, so callers see no
            ' exception.
            WriteErrorLogs(ex.ToString())
            MsgShow(ex, "05001", "加密失败！", "")
        End Try

    End Sub


    ''' <summary>
    ''' With a wrong key or a damaged file, decryption usually fails on padding with a
    ''' CryptographicException during CopyTo.
    ''' </summary>
    Public Sub DecryptFile(ByVal mDeKeys As String)

        Try
            Dim mDecrypto As New DESCryptoServiceProvider
            mDecrypto.Key = ASCIIEncoding.ASCII.GetBytes(mDeKeys)
            mDecrypto.IV = ASCIIEncoding.ASCII.GetBytes(mDeKeys)
            Using mStreamIn As New FileStream(strSourceFile, FileMode.Open, FileAccess.Read)
            Dim mDencrypt As ICryptoTransform = mDecrypto.CreateDecryptor()
            Dim mCSW As New CryptoStream(mStreamIn, mDencrypt, CryptoStreamMode.Read)
            Dim mWriter As New FileStream("temp.dat", FileMode.Create, FileAccess.Write)

            Try

                mCSW.CopyTo(mWriter)
                mWriter.Flush()

            Catch ex As System.Security.Cryptography.CryptographicException
                ' The exception is rewrapped with the same message and the original kept as its
                ' inner exception. The outer Catch then logs it under 05002 and rethrows it to the
                ' caller.
                Throw New System.Security.Cryptography.CryptographicException(ex.Message, ex)
            Finally
                ' Both streams are closed even on failure, so temp.dat is released before the
                ' outer handler runs.
                mWriter.Close()
                mStreamIn.Close()
            End Try
            End Using

            SwapFiles(True)
        Catch ex As Exception
            WriteErrorLogs(ex.ToString())
            MsgShow(ex, "05002", "解密失败！", "")
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' The exact runtime type is tested, so only RijndaelManaged gets a 32-byte key, 16-byte salt
    ''' and 16-byte IV. Every other type, subclasses included, gets 24, 12 and 8 bytes.
    ''' </summary>
    Private Sub ReDimByteArrays()
        Debug.WriteLine(crpSym.GetType.ToString() & " legal key sizes in bits:")
        Try
            'Key size is stored in bits. Byte array is in bytes
            For Each sizes As KeySizes In crpSym.LegalKeySizes
                With sizes
                    ' The division by 8 is floating-point, so each line prints a value such as
                    ' "192 bits (24 bytes)".
                    Debug.WriteLine("Max=" & .MaxSize & " bits (" & _
                    .MaxSize / 8 & " bytes)")
                    Debug.WriteLine("Min=" & .MinSize & " bits (" & _
                    .MinSize / 8 & " bytes)")
                    Debug.WriteLine("Skip=" & .SkipSize & " bits (" & _
                    .SkipSize / 8 & " bytes)")
                End With
            Next
            If crpSym.GetType Is GetType(RijndaelManaged) Then
                '32 byte key = 256 bits
                abytKey = New Byte(31) {}
                '16 byte salt. Always bytesize / 2, depends on
                'implementing algorithm
                abytSalt = New Byte(15) {}
                '16 byte IV = 128 bits
                abytIV = New Byte(15) {}
            Else
                '24 byte key = 192 bits
                abytKey = New Byte(23) {}
                '12 byte salt = 96 bits
                abytSalt = New Byte(11) {}
                '8 byte IV = 64 bits
                abytIV = New Byte(7) {}
            End If
        Catch ex As Exception
            WriteErrorLogs(ex.ToString())
            MsgShow(ex, "05003", "设置安全码错误！", "")
        End Try
    End Sub

    ''' <summary>
    ''' temp.dat is a relative path, so it resolves against the current directory, the same place
    ''' both file methods write it.
    ''' </summary>
    Private Sub SwapFiles(ByVal UseFileAccessWait As Boolean)
        'If we need it, wait until we have exclusive access to the
        'source file
        If UseFileAccessWait Then
            WaitForExclusiveAccess(strSourceFile)
        End If
        'Clean up original file
        File.Copy("temp.dat", strSourceFile, True)
        File.Delete("temp.dat")
    End Sub

    Private Sub WaitForExclusiveAccess(ByVal fullPath As String)
    End Sub


End Class
