Imports System.Management
Imports System.Security.Cryptography
Imports System.IO

''' <summary>
''' Checks this program's license file against a code built from the machine's hardware, and
''' produces that code for the user to send in a license request. ReadLicFile checks the file's RSA
''' signature with one of the public keys in PubKey, decrypts it with Rijndael and Base64-decodes
''' it, then hands the text to ResumeFileInfo, which unscrambles it and parses its fields.
''' getSoftwareCode builds the code from DiskNumber, which uses a COM component that CheckDllFile
''' extracts, registers and hash-checks, and falls back to FGetHddInfo or GetMachineInfo. The same
''' code is used in three places: SelectKey uses it to choose the default key, ResumeFileInfo uses
''' it to unscramble the text, and ResumeFileInfo compares it with the licensed host. So the code
''' must come out the same on every call on the same machine.
''' </summary>
Module mdlReg

    ''' <summary>
    ''' Cached license path; it stays empty until licFile first runs.
    ''' </summary>
    Dim mLicFile As String = ""
    Friend RegInfo As LicInfo

#Region "授权信息公共密钥  继承的格式： PublicKey+1 "

    ''' <summary>
    ''' Ten RSA public keys in XML form. SelectKey uses Mod PubKey.Length, so its result always
    ''' falls in 0 to 9. A key index read from a license file's trailer is used to index this array
    ''' directly.
    ''' </summary>
    Private PubKey() As String = _
        {"<RSAKeyValue><Modulus>" & _
        "5qp7GdXBbpR9EsUf6pnxce0Sbxg0Qdc+oh8C1Th9ee2lBho5SEySJWw3RrN2ETP8YVqOB/v9nbt9tRIPZrNMD" & _
        "APTjo6S/Ri+/1B9N57x+EQsvC2aEsmePZY64U8C+2C69cuovway6yJhSlTR1j8YUFGqPQXKOp3qR1zj5j//OqE=" & _
        "</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>", _
        "<RSAKeyValue><Modulus>" & _
        "x19VAYTgdoRrdi3hHLRvvX1pF9p6AnYDqNQLLuQdnfboEkayoa2SsNOWv2jil+MJOmkx6F1epVJfuzIzYU2M6Y" & _
        "Y2+1BgPOVLkVdeomNZYxIory2B7zYYYWF6lV4zDUpbzVCFvcaWsOXaB8FSmwoBSSZAIUlo07rS8vcSGLttqM0=" & _
        "</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>", _
        "<RSAKeyValue><Modulus>" & _
        "nrM99agOnfxMQSxLCRgoL8gjFMvDGYVwKSMtUrocqMXcG2Q/rPd7O/jOfz3L6EaFiQPtMjsfXAg5lZXDpw2EW" & _
        "ugbuDs5du5Hpg/cAJsK83evZedEoSQkjORz4Lt8ggGp7WGUMyM+vbsS6Q0dKySYpB15FPBfS1ZBH7dIMutB4jk=" & _
        "</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>", _
        "<RSAKeyValue><Modulus>" & _
        "qg588bQtYBJC1+h0sC4vAVyjRuyqkkeBO+lSwp6Gs5HXDABlq/TU2ENwUjDxTxtjnHioBtsPovc4oB7HMyDBjt" & _
        "/fHE+ILp5qgnaeaKgOW9utnpAqviopR/5ojwVXJqS36+nIstuWKSejydk607xXQ+c7HNVzAOBb0u1L8OSFlpc=" & _
        "</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>", _
        "<RSAKeyValue><Modulus>" & _
        "w6biVNLhfcPE/Xu5xYNYCrX835/RQIs8qP3zy2rcU3d33BvjnwxFQh3XY7kthmzv3jGEOYZHt6R1Ev55MwF3sr" & _
        "cQFQp9TMjO5jro0y1Vya6TAw/3WAzMaz7v48i8k6DstmArs3NQyJhMNlvefpDVWCKc3V/MvN1JoaRfTb15NoU=" & _
        "</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>", _
        "<RSAKeyValue><Modulus>" & _
        "yxCVHFWsxwu+PPF0T8PCF325QGPHz6+Rs9u3U0XMDJhqivwtqOcs4sJ1YBpGmgDeZRNk4OBIrwXsYkT2uad4Yo" & _
        "c61Zx0zWErImdD1ShzJ1X3gKsxmFPi/6/K2Zejsk9FiWCGYbqTC5H82JnKEnhy+lrQ3xIU8PcJcOWkXb/C6Mk=" & _
        "</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>", _
        "<RSAKeyValue><Modulus>" & _
        "qtHQm3fzZPEPHe98OxMqqEFfrlH+CASu7nvEIC07+vb1FQsmFV/+Vp8GqNE8Qq5+SRaCIPIOUEZSvt+/7Lu1bw" & _
        "YsoLMxHVe0m0FT+6smvEBHi+AzCA0evVMSj4iyLw+EUcIOl72lGO4DvAuMEA" & _
        "F+p/EPpgecQnCTWltmG4WQfLE=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>", _
        "<RSAKeyValue><Modulus>" & _
        "2puMcxsDhmPUG+v68zief0hEYjhMfqzRham4BEnSUT1+Ud1XZ5g5s0nKpxF5+xnQHpuhO3rsu9Vi0Oy1lksR89" & _
        "8KgybQW6hg6/tP/N6tVJ82C0HzefWeKJwTMGwA9tAiUsbi2PlMjwejyjUPlwKNL80CKKSM3gyHn/lxCXXohvs=" & _
        "</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>", _
        "<RSAKeyValue><Modulus>" & _
        "0rczo9XeGNAYl1y0gekAZ1dr3zPyKYAWKIPRdpMshXIKfNbu7kd6j8XPSCnrOq/5Ht828LScwAiAEWGwIaXXj" & _
        "nwVYWpvIrgcExooJKYyks2oNMobVNZqG5ADmzF+oRNzL12krj+3q2rUyyGcq/nM3zEqxybyc42IVXTzrymWEpM=" & _
        "</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>", _
        "<RSAKeyValue><Modulus>" & _
        "o9zGZT9I9RUzPedvT0l37Pap85oStq6fgqTtXFgoeJhqZfq2vm9j0YpOYoX8mlU3jNExTHFYiTFNzNO+7Sr0wz" & _
        "NRgI93aNOLxE+sgHyMnd88RdV9bJvidNbUELUZNmEbMcEHaYPJ+UFbRiR2ErSGjd+WbN77HWZ83kb7C3bvntc=" & _
        "</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"}
#End Region

#Region "保护软件密钥"
    ''' <summary>
    ''' Path of the component file that CheckDllFile writes from the embedded resource and
    ''' registers. Its MD5 is compared with a fixed digest.
    ''' </summary>
    Private dllFile As String = PubModel.AppPath() & "img.src"
    ''' <summary>
    ''' CheckSoftCode adds each character of these strings to the code as a digit. Every character
    ''' must therefore be a decimal digit, or CDbl throws and the check step returns empty.
    ''' </summary>
    Private CheckSoftCode1 As String = "11"     '校验码1 长度 2
    Private CheckSoftCode2 As String = "11"     '校验码2 长度 2
#End Region

    ''' <summary>
    ''' Builds the path once under the application folder and reuses it on later calls.
    ''' </summary>
    Public Function licFile() As String

        If mLicFile = "" Then
            mLicFile = PubModel.AppPath & "UnPrint.lic"
        End If
        Return mLicFile

    End Function

    ''' <summary>
    ''' The first 128 bytes of the file are the signature and the rest is the body. The body may end
    ''' in a key byte followed by four bytes of value 20. The Result field of the returned LicInfo
    ''' tells the caller which stage stopped: NoExist, ReadError, CheckError or HostError, or
    ''' Success with the fields parsed by ResumeFileInfo.
    ''' </summary>
    Friend Function ReadLicFile() As LicInfo

        Dim Rv As New LicInfo   '最终返回值
        Dim Rr As Boolean       '验签 成功与否
        Dim Re As Boolean       '验签或解密失败

        Dim rf As System.IO.FileStream
        Dim cc128() As Byte, Lic() As Byte
        Dim key As Integer
        Dim bOK As Boolean

        If Not System.IO.File.Exists(licFile) Then
            Rv.Result = ReadLicResult.NoExist
            Return Rv
        End If

        ' The default key index comes from the machine code. A trailer on the body overrides it
        ' below.
        key = SelectKey(getSoftwareCode)
        Try
            rf = New FileStream(licFile, FileMode.Open)                     '授权文件
            ReDim cc128(127)
            ' The upper bound Length-129 gives Length-128 elements, which is exactly the body
            ' after the signature. A file shorter than 128 bytes makes the bound invalid, and the
            ' Catch reports ReadError.
            ReDim Lic(rf.Length - 129)
            rf.Read(cc128, 0, 128)
            rf.Read(Lic, 0, CType(rf.Length - 128, Integer))
            rf.Close()
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            Rv.Result = ReadLicResult.ReadError
            Return Rv
        End Try

        Dim er As Integer
        bOK = False
        ' All four last bytes must equal 20, and the first mismatch ends the check with bOK False.
        ' For example, a body ending 3, 20, 20, 20, 20 selects key 3 and loses its last five
        ' bytes.
        For er = 1 To 4
            If Lic(Lic.Length - er) <> 20 Then
                bOK = False
                Exit For
            Else
                bOK = True
            End If
        Next
        If bOK Then
            key = CType(Lic(Lic.Length - 5), Integer)
            ' tmpLic holds Length-5 elements. The signature, the decryption and the decoding all
            ' use this trimmed body, so the trailer itself is not signed.
            Dim tmpLic(Lic.Length - 6) As Byte
            Array.Copy(Lic, tmpLic, Lic.Length - 5)
            Lic = tmpLic
        End If

        Dim rsaHash As SHA1Managed                             'Hash
        Dim hh() As Byte
        rsaHash = New SHA1Managed
        hh = rsaHash.ComputeHash(Lic)
        Dim rsa As New RSACryptoServiceProvider                '验证签名是否真实
        rsa.FromXmlString(PubKey(key))
        ' The SHA1 hash of the body is checked against the 128-byte signature. On a mismatch the
        ' method returns CheckError before any decryption is attempted.
        Rr = rsa.VerifyHash(hh, CryptoConfig.MapNameToOID("SHA1"), cc128)
        rsa = Nothing
        If Rr = False Then
            Rv.Result = ReadLicResult.CheckError
            Return Rv
        End If

        '解密
        Dim myRijndael As RijndaelManaged = New RijndaelManaged
        Dim encryptor As ICryptoTransform
        ' The IV and Key are cut from the fixed strings to the default IV and key byte lengths of
        ' RijndaelManaged. The strings are ASCII, so the character count equals the byte count.
        myRijndael.IV = System.Text.Encoding.UTF8.GetBytes("zAzMys3N55DUwM66SsxN".Substring(0, myRijndael.IV.Length))
        myRijndael.Key = System.Text.Encoding.UTF8.GetBytes("x65c65md8fgkkfjgr5sf46sdfpkwerkjdsowei".Substring(0, myRijndael.Key.Length))
        encryptor = myRijndael.CreateDecryptor
        Dim mStream As MemoryStream
        Dim cStream As CryptoStream
        Try
            mStream = New MemoryStream(Lic, 0, Lic.Length)
            cStream = New CryptoStream(mStream, encryptor, CryptoStreamMode.Read)
            ' The decrypted bytes are read back into the same Lic buffer, then turned into a
            ' string as UTF-8.
            cStream.Read(Lic, 0, Lic.Length)
            Dim s As String = System.Text.Encoding.UTF8.GetString(Lic) 'Lic解密
            ' The decoder also receives the key index, so the same index that chose the public key
            ' also drives the decoding.
            s = UnPrint.Base64.Base64.Decode(s, key)   'BASE64 解码

            ' The machine code is computed again here. ResumeFileInfo needs it both to unscramble
            ' the text and to check the host.
            Rv = ResumeFileInfo(s, getSoftwareCode)
            Return Rv

        Catch ex As Exception
            ' Any failure in decryption, decoding or parsing ends up here and is reported as
            ' ReadError. An empty machine code lands here too, because the Mod in ResumeFileInfo
            ' then divides by zero.
            PubModel.WriteErrorLogs(ex.ToString)
            Rv.Result = ReadLicResult.ReadError
            Return Rv
        End Try


    End Function
  
    ''' <summary>
    ''' Undoes a character shuffle keyed by the machine code. At each step it takes one character
    ''' from a position in the remaining text, prepends it to tmpFour and removes it from
    ''' EncryptInfo. The position is tmpk = Asc(code char) Mod (remaining length - 1). For example,
    ''' with 10 characters left and code char "A" (65), tmpk = 65 Mod 9 = 2, so the third character
    ''' is taken. The loop bounds are fixed at the start, while EncryptInfo.Length shrinks with each
    ''' step.
    ''' </summary>
    Private Function ResumeFileInfo(ByVal EncryptInfo As String, ByVal SoftCode As String) As LicInfo

        Dim RetV As New LicInfo
        Dim tmpArray() As String
        Dim tmpFour As String = String.Empty
        Dim tmpWG1 As String = String.Empty
        Dim tmpi As Integer = 0
        Dim tmpk As Integer

        '复原加密信息
        For tmpi = EncryptInfo.Length - 1 To 0 Step -1
            ' Code characters are used in the order tmpi Mod SoftCode.Length, counting down from
            ' the end of the text.
            tmpWG1 = SoftCode.Substring(tmpi Mod SoftCode.Length, 1)
            ' When only one character is left, it is taken at position 0, which also avoids a Mod
            ' by zero.
            If EncryptInfo.Length < 2 Then
                tmpk = 0
            Else
                tmpk = Asc(tmpWG1) Mod (EncryptInfo.Length - 1)
            End If
            tmpFour = EncryptInfo.Substring(tmpk, 1) & tmpFour
            EncryptInfo = EncryptInfo.Remove(tmpk, 1)
        Next

        '授权信息(1)| 组件授权信息(2)| 组件1授权信息(3)|...| 组件n授权信息(3+n)
        On Error GoTo L1
        ' Field 0 holds the 16-character machine code, an 8-digit begin date, an 8-digit end date
        ' and then the user name. Field 1 is the extra information. Fewer than four fields also
        ' gives CheckError.
        tmpArray = tmpFour.Split("|"c)
        If tmpArray.Length >= 4 Then
            tmpWG1 = tmpArray(0).Substring(0, 16)
            ' A wrong host gives HostError, not CheckError, so the caller can tell a valid license
            ' for another machine from a damaged file.
            If tmpWG1 <> SoftCode Then
                RetV.Result = ReadLicResult.HostError
                Return RetV
            Else
                RetV.SoftCode = tmpWG1
            End If
            tmpWG1 = tmpArray(0).Substring(16, 8)
            ' The dates are only checked with IsNumeric and are stored as text, without being
            ' parsed as dates.
            If Not IsNumeric(tmpWG1) Then
                GoTo L1
            Else
                RetV.bDate = CType(tmpWG1, String)
            End If
            tmpWG1 = tmpArray(0).Substring(24, 8)
            If Not IsNumeric(tmpWG1) Then
                GoTo L1
            Else
                RetV.eDate = CType(tmpWG1, String)
            End If
            ' Everything from position 32 onward is the user name, which may be empty.
            tmpWG1 = tmpArray(0).Substring(32)
            RetV.UserName = tmpWG1
            RetV.AddInfo = tmpArray(1)
            RetV.Result = ReadLicResult.Success
            Return RetV
        End If

' Shared failure exit for short fields, non-numeric dates and errors caught by On Error.
L1:     '检验失败
        RetV.Result = ReadLicResult.CheckError
        Return RetV

    End Function

    Public Sub ShowRegForm()
        Dim RegForm As New UnPrint.frmReg
        ' The registration form opens modally, with gMainform as its owner.
        RegForm.ShowDialog(gMainform)
    End Sub

    ''' <summary>
    ''' Adds the character codes of the first and last characters and takes the result Mod 10. For
    ''' example, a code starting with "A" (65) and ending with "Z" (90) gives 155 Mod 10 = 5. A code
    ''' shorter than 4 characters, including the empty code from a failed getSoftwareCode, uses key
    ''' 0.
    ''' </summary>
    Private Function SelectKey(ByVal code As String) As Integer
        If code.Length < 4 Then Return 0
        Return (Asc(code.Substring(0, 1)) + Asc(code.Substring(code.Length - 1, 1))) Mod PubKey.Length
    End Function


#Region "产生授权申请码"
    '获取申请码
    Friend Function getSoftwareCode() As String
        ' Turns the hardware string into a fixed-length code. It pads or trims the string to 16
        ' characters, rotates it once for each character of a fixed prefix plus the last three
        ' hardware characters, and passes each 8-character half through CheckSoftCode.
        ' CheckSoftCode keeps lengths, so a successful result has 16 characters, which is the
        ' length ResumeFileInfo compares. Any exception, including one from an empty hardware
        ' string, returns an empty string.
        Dim SW_Alphabet As String = "ABC3WESTUX2K45FG01VLMNO78I6PQR9HJDYZ"
        Dim tmpSort() As String = {"5I4GU6D0", "N8O34NP2", "S4Q8D5U6", "2AE4D2I9", "4H3D7O2M", _
                                   "4X7L2W89", "2OE85CNS", "DF1K6E5Z", "RG5O2W7M", "D2IE42A9"}
        Dim tmpStr1 As String
        Dim tmpStr2 As String
        Dim tmpErr As String
        Dim tmpMidStr1 As String
        Dim tmpMidStr2 As String
        Dim tmpIndex As Integer
        Dim i As Integer
        Dim tmpi As Integer
        Dim tmpStr6 As String
        Dim tmpStr7 As String

        Try
            '获得硬件信息
            tmpStr1 = DiskNumber()
            tmpMidStr1 = ""
            If tmpStr1.Length > 4 Then
                tmpMidStr2 = tmpStr1.Substring(0, 4)
                tmpErr = tmpStr1.Substring(tmpStr1.Length - 3)
            Else
                tmpMidStr2 = tmpStr1
                tmpErr = tmpStr1
            End If
            If tmpStr1.Length > 16 Then
                ' Only the last 16 characters are kept.
                tmpStr1 = tmpStr1.Substring(tmpStr1.Length - 16)

            End If
            If tmpStr1.Length < 16 Then  '序列号前三个字符
                tmpi = 16 - tmpStr1.Length
                If tmpi > 4 Then
                    tmpMidStr2 = tmpStr1.Substring(0, tmpi)

                End If
                ' The upper bound is evaluated once, before tmpi is reused as the counter, so the
                ' loop runs once per missing character. A 13-character string gets 3 padding
                ' characters, each taken from tmpSort: the row is the alphabet index Mod 10 and
                ' the column is the index Mod 8.
                For tmpi = 0 To tmpi - 1
                    tmpMidStr1 = tmpMidStr2.Substring(tmpi Mod tmpMidStr2.Length, 1)
                    tmpIndex = SW_Alphabet.IndexOf(tmpMidStr1)
                    If tmpIndex = -1 Then
                        tmpIndex = 2
                    End If
                    tmpStr1 += tmpSort(tmpIndex Mod tmpSort.Length).Substring(tmpIndex Mod 8, 1)
                Next
            End If

            tmpErr = "48C369B" + tmpErr

            For i = 0 To tmpErr.Length - 1  '序列号后三个字符
                ' VB's Mod keeps the sign, so a character missing from the alphabet still gives -1
                ' and is then replaced by 5.
                tmpIndex = SW_Alphabet.IndexOf(tmpErr.Substring(i, 1)) Mod tmpStr1.Length
                If tmpIndex = -1 Then
                    tmpIndex = 5
                End If
                ' Each pass cuts the first tmpIndex characters and inserts them back at tmpIndex
                ' Mod the remaining length. The length stays 16. For example, with tmpIndex 3 the
                ' three cut characters go back in at 3 Mod 13 = 3, and with tmpIndex 0 nothing
                ' moves.
                tmpMidStr1 = tmpStr1.Substring(0, tmpIndex)
                tmpStr1 = tmpStr1.Substring(tmpIndex)
                tmpStr1 = tmpStr1.Insert((tmpIndex Mod tmpStr1.Length), tmpMidStr1)
            Next

            ' Each half gets its own check digits, from CheckSoftCode1 and CheckSoftCode2
            ' respectively.
            tmpStr6 = tmpStr1.Substring(0, 8)
            tmpStr7 = tmpStr1.Substring(8)

            tmpStr6 = CheckSoftCode(tmpStr6, CheckSoftCode1)  '第一个校验码
            tmpStr7 = CheckSoftCode(tmpStr7, CheckSoftCode2)  '第二个校验码

            tmpStr2 = tmpStr6 & tmpStr7

        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            tmpStr2 = String.Empty
        End Try

        Return tmpStr2

    End Function

    '获取硬盘序列号
    Private Function DiskNumber() As String
        ' When CheckDllFile is False, or on any exception, this returns FGetHddInfo's string
        ' without applying the character mapping below. The COM reply is split at commas; field 1
        ' is followed by the first and last characters of field 0. A reply with no comma throws
        ' and falls back as well.
        Dim SW_Alphabet As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim SW_DPTAlphabet As String = "45F6O78NIBC3WAKPQR9HX21VES0GYZJDTULM"
        Dim retStr1 As String
        Dim DiskInfo As String
        Dim retStr2 As String
        Dim tmpStr1 As String
        Dim tmpMidStr1 As String
        Dim tmpMidStr2 As String = ""
        Dim tmpInt1 As Integer
        Dim i As Integer
        Dim Obj As Object = Nothing

        Try
            If Not CheckDllFile() Then
                retStr1 = FGetHddInfo()
                Return retStr1
            End If
            Obj = CreateObject("VALRALINDiskInfo.DiskInfo")
            DiskInfo = CStr(Obj.GetHardDiskInfo(0, 0)).Replace(" ", "")
            Try
                System.Runtime.InteropServices.Marshal.ReleaseComObject(Obj)
            Catch ex As Exception
                PubModel.WriteErrorLogs(ex.ToString)
                retStr1 = FGetHddInfo()
                Return retStr1
            Finally
                Obj = Nothing
            End Try

            tmpStr1 = DiskInfo
            Dim temp() As String = tmpStr1.Split(","c)
            tmpStr1 = temp(0)
            If tmpStr1.Length > 0 Then
                tmpStr1 = tmpStr1.Substring(0, 1) & tmpStr1.Substring(tmpStr1.Length - 1)
            End If
            tmpStr1 = temp(1) & tmpStr1
            ' An empty combination falls back to GetMachineInfo. If that is also empty, the method
            ' returns empty.
            If tmpStr1 = String.Empty Then
                Dim tmpData As String
                tmpData = GetMachineInfo()
                If tmpData = "" Then
                    retStr1 = ""
                    Return retStr1
                Else
                    tmpStr1 = tmpData
                End If
            End If
            ' Characters found in SW_Alphabet are replaced by the character at the same position
            ' in SW_DPTAlphabet. Any other character, such as a lowercase letter, becomes the
            ' SW_Alphabet character at position i Mod 36.
            For i = 0 To tmpStr1.Length - 1  '序列号字符转换
                tmpMidStr1 = tmpStr1.Substring(i, 1)
                tmpInt1 = SW_Alphabet.IndexOf(tmpMidStr1)
                If tmpInt1 <> -1 Then
                    tmpMidStr2 += SW_DPTAlphabet.Substring(tmpInt1, 1)
                Else
                    tmpMidStr2 += SW_Alphabet.Substring(i Mod SW_Alphabet.Length, 1)
                End If
            Next
            retStr1 = tmpMidStr2
            Return retStr1
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            retStr1 = FGetHddInfo()
            Return retStr1
        End Try

    End Function

    ''' <summary>
    ''' Joins the model, serial number, firmware and capacity of drive 0. A result shorter than 16
    ''' characters is padded with the start of a fixed string; for example, 10 characters get the
    ''' first 6. The result is uppercased. An error returns empty.
    ''' </summary>
    Private Function FGetHddInfo() As String
        Dim tmpStr As String
        Dim temp As UnPrint.RegHardware.HardDiskInfo

        Try
            temp = UnPrint.RegHardware.AtapiDevice.GetHddInfo(0)
            Dim Temps As String
            Dim tmpStr1 As String
            Temps = "QAZ379KDASYUAHSYQBNIUYAZSDWQICVMN3R2ASDNY8OR90SWQRTYGVB4PX"
            tmpStr1 = temp.ModuleNumber + temp.SerialNumber + temp.Firmware + CStr(temp.Capacity)
            If Len(tmpStr1) < 16 Then
                tmpStr1 = tmpStr1 & Temps.Substring(0, 16 - tmpStr1.Length)
            End If
            FGetHddInfo = UCase(tmpStr1)
            Return FGetHddInfo

        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            FGetHddInfo = String.Empty
            Return FGetHddInfo
        End Try

    End Function

    ''' <summary>
    ''' Joins the first IP-enabled adapter's MAC address with its colons removed, the first
    ''' non-empty processor ID and the first non-empty baseboard serial. Each has a fixed fallback
    ''' when nothing is found. The result is padded to 16 characters and uppercased. A property
    ''' holding no value makes ToString throw, and the whole method then returns empty.
    ''' </summary>
    Private Function GetMachineInfo() As String
        Try
            Dim tmpStr1 As String = ""
            Dim tmpStr2 As String = ""
            Dim tmpStr3 As String = ""
            Dim cls As ManagementClass
            Dim ManageObject As ManagementObject
            Dim groupCollection As ManagementObjectCollection
            Dim searcher As New ManagementObjectSearcher()
            With searcher     '获取CPU序列号
                .Query = New ObjectQuery("Select * From Win32_Processor")
                groupCollection = .Get
            End With
            For Each ManageObject In groupCollection
                tmpStr2 = ManageObject.Item("ProcessorId").ToString().Replace(" ", "")
                If tmpStr2 <> "" Then Exit For
            Next
            If tmpStr2 = "" Then tmpStr2 = "ERTYUIOP1CX"


            With searcher    '获取主板序列号
                .Query = New ObjectQuery("Select * From Win32_BaseBoard")
                groupCollection = .Get
            End With
            For Each ManageObject In groupCollection
                tmpStr3 = ManageObject.Item("SerialNumber").ToString().Replace(" ", "")
                If tmpStr3 <> "" Then Exit For
            Next
            If tmpStr3 = "" Then tmpStr3 = "ASDFGHJKLM3"

            cls = New ManagementClass("Win32_NetworkAdapterConfiguration")  '获取第一个可用网卡MAC地址
            Dim objCol As ManagementObjectCollection = cls.GetInstances
            For Each objMO As ManagementObject In objCol
                If CType(objMO("IPEnabled"), Boolean) Then
                    tmpStr1 = objMO("MacAddress").ToString
                    Exit For
                End If
                objMO.Dispose()
            Next
            If tmpStr1 = "" Then
                tmpStr1 = "ZVGTOPLQS56C"
            Else
                tmpStr1 = tmpStr1.Replace(":", "").Trim
            End If

            Dim s As String = "DWUQI23GCZXDFEIJ215ZAQPOIUYC2SSAZQ12X7SASKCVMN32ASDNUJHY8OR3"
            Dim mStrInfo As String = tmpStr1 & tmpStr2 & tmpStr3
            If Len(mStrInfo) < 16 Then
                mStrInfo = mStrInfo & s.Substring(0, 16 - mStrInfo.Length)
            End If
            Return UCase(mStrInfo)

        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            Return String.Empty
        End Try

    End Function

    '检查DLL文件
    Private Function CheckDllFile() As Boolean
        ' The result is computed once per process. HasChecked is set before the work, so a failed
        ' check is also cached. Callers that arrive while InChecking is set sleep in 100 ms steps
        ' until it clears. A missing file is first written from the embedded resource and
        ' registered silently with regsvr32 in the application folder, waiting for it to finish.
        ' After that, the file's MD5 must match the stored 16-byte digest byte for byte.
        Dim dllMd5() As Byte = {&H33, &HEA, &H5, &HE1, &H49, &H55, _
         &H4F, &HDB, &H9B, &H8C, &H5C, &H42, &H4B, &H15, &HC1, &HCA}
        Dim Result As Boolean
        Static InChecking As Boolean = False
        Static HasChecked As Boolean = False
        Static CheckResult As Boolean = False

        Do While InChecking
            Threading.Thread.Sleep(100)
        Loop
        If HasChecked Then Return CheckResult
        InChecking = True
        HasChecked = True

        Try
            Result = False
            If Not System.IO.File.Exists(dllFile) Then
                Dim Rb() As Byte = My.Resources.Info.img
                Dim fs As New IO.FileStream(dllFile, IO.FileMode.CreateNew)
                fs.Write(Rb, 0, Rb.Length)
                fs.Close()
                Dim p As New Process
                With p.StartInfo
                    .WorkingDirectory = PubModel.AppPath
                    .CreateNoWindow = True
                    .FileName = "regsvr32.exe"
                    .Arguments = "/s img.src"
                    p.Start()
                    p.WaitForExit()
                End With
                p.Close()
                Result = True
            End If

            Dim fs1 As New IO.FileStream(dllFile, IO.FileMode.Open)
            Dim md5sp As New Security.Cryptography.MD5CryptoServiceProvider
            Dim md5result() As Byte = md5sp.ComputeHash(fs1)
            md5sp.Clear()
            fs1.Close()
            fs1.Dispose()
            If md5result.Length <> dllMd5.Length Then
                CheckResult = False
                Return CheckResult
            End If
            For i = 0 To md5result.Length - 1
                If md5result(i) <> dllMd5(i) Then
                    CheckResult = False
                    Return CheckResult
                End If
            Next
            CheckResult = True
            Return CheckResult
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            CheckResult = False
            Return CheckResult
        Finally
            InChecking = False
        End Try

    End Function

    '校验码的生成
    Private Function CheckSoftCode(ByVal softcode As String, ByVal checkcode As String) As String
        ' Keeps the first character, then adds the checkcode digits in turn to the base-36 value
        ' of each following character, carrying 1 when a sum passes 35. It stops once the last
        ' checkcode digit has been used with no carry pending, and copies the remaining characters
        ' unchanged, so the length is kept. With "11", the input "A0Z5B" becomes "A107C": 0+1
        ' gives 1, Z+1 wraps to 0 with a carry, 5+1+1 gives 7, and B+1 gives C.
        Dim SW_Alphabet As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim retStr As String
        Dim WG9 As Boolean
        Dim WG10 As Short
        Dim WG11 As Short
        Dim WG12 As Boolean

        Try
            WG9 = False
            WG10 = 1
            WG11 = 0
            WG12 = False
            retStr = softcode.Substring(0, 1)
            While WG10 < softcode.Length And WG9 = False
                Dim s1 As Short
                ' A character outside the alphabet has index -1, so with digit 1 it becomes "0".
                s1 = CShort(SW_Alphabet.IndexOf(softcode.Substring(WG10, 1)))
                s1 += CDbl(checkcode.Substring(WG11, 1))
                If WG12 Then
                    s1 += CShort(1)
                    WG12 = False
                End If
                If s1 > (SW_Alphabet.Length - 1) Then
                    WG12 = True
                    s1 = s1 Mod SW_Alphabet.Length
                End If
                retStr += SW_Alphabet.Substring(s1, 1)
                If (WG11 >= (checkcode.Length - 1)) And WG12 = False Then WG9 = True
                WG10 += CShort(1)
                WG11 = CShort((WG11 + 1) Mod checkcode.Length)
            End While
            ' When every character has been consumed there is nothing left to append.
            If WG10 = softcode.Length Then Return retStr
            Return (retStr & softcode.Substring(WG10))
        Catch ex As Exception
            PubModel.WriteErrorLogs(ex.ToString)
            retStr = String.Empty
            Return retStr
        End Try

    End Function

#End Region

End Module
