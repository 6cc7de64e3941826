Imports System.Runtime.InteropServices

Namespace RegHardware
    '硬盘的型号、序列号、固件版本与容量(MB)
    Public Structure HardDiskInfo
        Public ModuleNumber As String
        Public Firmware As String
        Public SerialNumber As String
        ''' <summary>
        ''' Size in MB: the sector count read from the disk divided by 2048, the number of 512-byte
        ''' sectors in one MB.
        ''' </summary>
        Public Capacity As UInteger
    End Structure

    ''' <summary>
    ''' Reads a physical disk's IDENTIFY DEVICE data through the Windows SMART interface. Where the
    ''' disk or kernel32 is missing the call throws, and the caller treats that as no disk info.
    ''' </summary>
    Public Class AtapiDevice
        ''' <summary>
        ''' Control code that makes DeviceIoControl send the command in cmdIn to the disk and return
        ''' the command's 512-byte result sector in cmdOut.
        ''' </summary>
        Private Const SMART_RCV_DRIVE_DATA As UInteger = &H7C088UI

        <DllImport("kernel32.dll", SetLastError:=True, CharSet:=CharSet.Auto)> _
        Private Shared Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As UInteger, ByVal dwShareMode As UInteger, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As UInteger, ByVal dwFlagsAndAttributes As UInteger, ByVal hTemplateFile As IntPtr) As IntPtr
        End Function

        <DllImport("kernel32.dll", SetLastError:=True)> _
        Private Shared Function DeviceIoControl(ByVal hDevice As IntPtr, ByVal dwIoControlCode As UInteger, ByVal lpInBuffer As Byte(), ByVal nInBufferSize As Integer, ByVal lpOutBuffer As Byte(), ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByVal lpOverlapped As IntPtr) As Boolean
        End Function

        <DllImport("kernel32.dll")> _
        Private Shared Function CloseHandle(ByVal hObject As IntPtr) As Boolean
        End Function

        Public Shared Function GetHddInfo(ByVal driveIndex As Byte) As HardDiskInfo
            '读写方式打开 \\.\PhysicalDriveN
            Dim hDevice As IntPtr = CreateFile("\\.\PhysicalDrive" & driveIndex, &HC0000000UI, 3UI, IntPtr.Zero, 3UI, 0UI, IntPtr.Zero)
            ' CreateFile returns -1 when the open fails, and SetLastError lets Win32Exception
            ' carry that error code. The throw comes before the Try, so Finally never closes a
            ' handle that was not opened.
            If hDevice = New IntPtr(-1) Then Throw New System.ComponentModel.Win32Exception()
            Try
                ' SENDCMDINPARAMS: buffer size, IDE registers (sector count 1, sector number 1,
                ' drive/head, command ECh IDENTIFY DEVICE), drive number.
                Dim cmdIn(32) As Byte
                ' The first four bytes hold the expected result size, 512, as a little-endian
                ' integer.
                BitConverter.GetBytes(512).CopyTo(cmdIn, 0)
                cmdIn(5) = 1
                cmdIn(6) = 1
                ' Bit 4 selects the device by the parity of the index, so index 0 gives A0h and
                ' index 1 gives B0h.
                cmdIn(9) = CByte(&HA0 Or ((driveIndex And 1) << 4))
                cmdIn(10) = &HEC
                cmdIn(12) = driveIndex
                ' SENDCMDOUTPARAMS: buffer size and driver status (16 bytes), then the 512-byte sector.
                Dim cmdOut(16 + 512 - 1) As Byte
                Dim returned As Integer
                ' A failed call throws, and Finally still closes the handle.
                If Not DeviceIoControl(hDevice, SMART_RCV_DRIVE_DATA, cmdIn, cmdIn.Length, cmdOut, cmdOut.Length, returned, IntPtr.Zero) Then
                    Throw New System.ComponentModel.Win32Exception()
                End If
                Dim info As New HardDiskInfo
                ' Result fields start after the 16-byte header, at twice their word number: the
                ' serial at word 10, firmware at word 23 and model at word 27.
                info.SerialNumber = AtaString(cmdOut, 16 + 20, 20)
                info.Firmware = AtaString(cmdOut, 16 + 46, 8)
                info.ModuleNumber = AtaString(cmdOut, 16 + 54, 40)
                ' The sector count is the 32-bit value at words 60 and 61. Integer division drops
                ' any partial MB, so 2,097,152 sectors give 1024.
                info.Capacity = BitConverter.ToUInt32(cmdOut, 16 + 120) \ 2048UI
                Return info
            Finally
                ' Runs on both the return path and the exception path, so the handle opened above
                ' is closed either way.
                CloseHandle(hDevice)
            End Try
        End Function

        'ATA 字符串每个字中高字节在前
        Private Shared Function AtaString(ByVal data As Byte(), ByVal offset As Integer, ByVal length As Integer) As String
            ' Each pair of bytes is swapped before it becomes characters, so the bytes "eS" read
            ' as "Se". Each byte maps to the character with that code, and Trim then drops the
            ' space padding.
            Dim chars(length - 1) As Char
            For i As Integer = 0 To length - 1 Step 2
                chars(i) = ChrW(data(offset + i + 1))
                chars(i + 1) = ChrW(data(offset + i))
            Next
            Return New String(chars).Trim()
        End Function
    End Class
End Namespace
