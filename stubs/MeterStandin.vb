''' <summary>
''' Stand-in for a Mellato PM1000+ power meter on RS232, for running the loader where no meter is
''' connected. It opens a pseudo-terminal, links its slave at the path given with --link (never
''' replacing an existing file) and answers the commands PMComm sends, each reply ending in LF.
''' It keeps a 64 KB EEPROM image, erased (&amp;HFF), loaded from the --eeprom file when that file
''' exists and written back to it after every write.
''' Options: --link PATH, --eeprom FILE, --serial S, --firmware F, --hardware H, --caldate D,
''' --bad-checksums N (the first N data blocks are not written and get a wrong checksum).
''' </summary>
Module MeterStandin
    Declare Function grantpt Lib "libc" (ByVal fd As Integer) As Integer
    Declare Function unlockpt Lib "libc" (ByVal fd As Integer) As Integer
    Declare Function ptsname Lib "libc" (ByVal fd As Integer) As IntPtr
    Declare Function symlink Lib "libc" (ByVal target As String, ByVal linkpath As String) As Integer

    Dim bytEEPROM(65535) As Byte
    Dim intEEPROMAddress As Integer = 0
    Dim strEEPROMFile As String = ""
    Dim fsMaster As IO.FileStream

    Function Main(ByVal args() As String) As Integer
        Dim strLink As String = ""
        Dim strSerial As String = "1000082-0001"
        Dim strFirmware As String = "1.00"
        Dim strHardware As String = "52"
        Dim strCalDate As String = "2026-01-01"
        Dim intBadChecksums As Integer = 0
        Dim i As Integer

        For i = 0 To args.Length - 2 Step 2
            Select Case args(i)
                Case "--link" : strLink = args(i + 1)
                Case "--eeprom" : strEEPROMFile = args(i + 1)
                Case "--serial" : strSerial = args(i + 1)
                Case "--firmware" : strFirmware = args(i + 1)
                Case "--hardware" : strHardware = args(i + 1)
                Case "--caldate" : strCalDate = args(i + 1)
                Case "--bad-checksums" : intBadChecksums = CInt(args(i + 1))
            End Select
        Next
        If strLink = "" Then
            Console.Error.WriteLine("usage: MeterStandin.exe --link PATH [--eeprom FILE] [--serial S] [--firmware F] [--hardware H] [--caldate D] [--bad-checksums N]")
            Return 2
        End If

        For i = 0 To 65535
            bytEEPROM(i) = &HFF
        Next
        If strEEPROMFile <> "" AndAlso IO.File.Exists(strEEPROMFile) Then
            Dim bytFile() As Byte = IO.File.ReadAllBytes(strEEPROMFile)
            Array.Copy(bytFile, bytEEPROM, Math.Min(bytFile.Length, 65536))
        End If

        'open the pseudo-terminal, hold its slave open so that the master never reads a hangup, make it raw
        fsMaster = New IO.FileStream("/dev/ptmx", IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite, 1)
        Dim intFd As Integer = fsMaster.SafeFileHandle.DangerousGetHandle().ToInt32()
        If grantpt(intFd) <> 0 Or unlockpt(intFd) <> 0 Then
            Console.Error.WriteLine("grantpt or unlockpt failed")
            Return 1
        End If
        Dim strSlave As String = Runtime.InteropServices.Marshal.PtrToStringAnsi(ptsname(intFd))
        Dim fsSlave As New IO.FileStream(strSlave, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite, 1)
        Diagnostics.Process.Start("stty", "-F " & strSlave & " raw -echo").WaitForExit()
        If symlink(strSlave, strLink) <> 0 Then
            Console.Error.WriteLine("cannot link " & strLink & " (it exists already?)")
            Return 1
        End If
        Console.WriteLine("PM1000+ stand-in on " & strSlave & ", linked at " & strLink)

        Dim strLine As String = ""
        Dim intByte As Integer
        Do
            intByte = fsMaster.ReadByte()
            If intByte < 0 Then Exit Do
            If intByte <> 10 Then
                strLine &= Chr(intByte)
                Continue Do
            End If

            Dim strCommand() As String = Split(Trim(Replace(strLine, vbCr, "")), " ", 2)
            strLine = ""
            Try
                Select Case strCommand(0)
                    Case "*IDN?" : SendReply("Mellato,PM1000+," & strSerial & ",Ver." & strFirmware)
                    Case ":SYST:HW:VER?" : SendReply(strHardware)
                    Case ":CAL:DATE?" : SendReply(strCalDate)
                    Case ":COM:ETH:DIS"
                    Case ":SYST:EEP:DATA:ADDR" : intEEPROMAddress = CInt(strCommand(1))
                    Case ":SYST:EEP:UIWRITE" : WriteEEPROM(BitConverter.GetBytes(CUShort(strCommand(1))))
                    Case ":SYST:EEP:FLWRITE" : WriteEEPROM(BitConverter.GetBytes(CSng(Val(strCommand(1)))))
                    Case ":SYST:EEP:READ?" : SendReply(BitConverter.ToInt16(bytEEPROM, CInt(strCommand(1))).ToString())
                    Case ":SYST:EEP:DATA"
                        'the next 256 raw bytes are the block
                        Dim bytBlock(255) As Byte
                        Dim intChecksum As Integer = 0
                        For i = 0 To 255
                            bytBlock(i) = CByte(fsMaster.ReadByte())
                            intChecksum += bytBlock(i)
                        Next
                        If intBadChecksums > 0 Then
                            'taken as garbled on the line: not written, and answered with a wrong checksum
                            intBadChecksums -= 1
                            intChecksum += 1
                        Else
                            WriteEEPROM(bytBlock)
                        End If
                        SendReply("1," & (intChecksum And &HFF).ToString())
                    Case Else
                        Console.Error.WriteLine("unknown command: " & Join(strCommand, " "))
                End Select
            Catch ex As Exception
                Console.Error.WriteLine("command failed: " & Join(strCommand, " ") & ": " & ex.Message)
            End Try
        Loop
        fsSlave.Close()
        Return 0
    End Function

    Private Sub SendReply(ByVal strReply As String)
        Dim bytReply() As Byte = Text.Encoding.ASCII.GetBytes(strReply & vbLf)
        fsMaster.Write(bytReply, 0, bytReply.Length)
        fsMaster.Flush()
    End Sub

    Private Sub WriteEEPROM(ByVal bytData() As Byte)
        Array.Copy(bytData, 0, bytEEPROM, intEEPROMAddress, bytData.Length)
        If strEEPROMFile <> "" Then
            IO.File.WriteAllBytes(strEEPROMFile, bytEEPROM)
        End If
    End Sub
End Module
