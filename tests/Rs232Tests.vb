''' <summary>
''' RS232 Comms Test and Send Language Pack through PMComm on the meter stand-in. Every meter
''' command waits the program's own 10 s, so these take minutes.
''' </summary>
Public Class Rs232Tests

    <Fact>
    Public Sub CommsTestFillsSerialFirmwareAndHardware()
        ' Nothing means no EEPROM file is written first, so the meter process starts with its
        ' image all &HFF.
        Using meter As New StandinMeter(Nothing, "--serial", "1000082-0417", "--firmware", "2.31", "--hardware", "53")
            Dim frm As frmMain = NewMainForm()
            Using boxes As New MsgBoxCloser
                frm.btnCommTest.PerformClick()
                ' A good test shows no box at all; any warning or error would fail here.
                Assert.Empty(boxes.strBoxes)
            End Using
            Assert.Equal("1000082-0417", frm.txtboxSerNum.Text)
            ' The firmware and hardware boxes are compared trimmed, so padding around the reply
            ' does not matter.
            Assert.Equal("2.31", frm.txtboxFWVer.Text.Trim())
            Assert.Equal("53", frm.txtboxHWVer.Text.Trim())
        End Using
    End Sub

    <Fact>
    Public Sub CommsTestWarnsOnASerialWithout1000082()
        Using meter As New StandinMeter(Nothing, "--serial", "2000093-0001")
            Dim frm As frmMain = NewMainForm()
            Using boxes As New MsgBoxCloser
                frm.btnCommTest.PerformClick()
                Assert.Equal({"PM1000+ EEPROM Loader Warning"}, boxes.Titles())
            End Using
            ' After the serial warning all three boxes stay empty.
            Assert.Equal({"", "", ""}, {frm.txtboxSerNum.Text, frm.txtboxFWVer.Text, frm.txtboxHWVer.Text})
        End Using
    End Sub

    <Fact>
    Public Sub CommsTestWarnsWhenThePortFailsToOpen()
        ' SelPort names a path in a new empty folder, so opening the port must fail.
        SaveSetting(strSettingsApp, strSettingsSection, "SelPort", Path.Combine(NewTempFolder(), "ttyNone"))
        Dim frm As frmMain = NewMainForm()
        Using boxes As New MsgBoxCloser
            frm.btnCommTest.PerformClick()
            ' The failed open gives three boxes in this order: error, communication failure, then
            ' the warning.
            Assert.Equal({"PM1000+ EEPROM Loader Error", "PM1000+ Communication Failure", "PM1000+ EEPROM Loader Warning"}, boxes.Titles())
        End Using
        Assert.Equal("", frm.txtboxSerNum.Text)
    End Sub

    <Fact>
    Public Sub SendWritesEverySectionWhereItsPointerSaysAndResendsARejectedPage()
        Dim strHelpTopics() As String = {"Voltage range: the voltage input range, auto or fixed.", "Current range: the current input range, auto or fixed.",
            "Averaging: readings averaged for each displayed result, 1 to 64.", "Blanking: readings below the noise floor show as zero.",
            "Filter: the low pass filter applied before measurement, in Hz."}
        Dim strMenuTitles() As String = {"Setup", "Display"}
        Dim strMenuLines() As String = {"Volts", "Amps", "Watts"}
        Dim bytFont() As Byte = {&H81, &H2, &HFF, &H7F, &HC3, &H10}
        Dim bytHelp() As Byte = ZeroEndedBytes(strHelpTopics)
        ' Over 256 bytes of help means more than one 256-byte data block, so the help is split
        ' into pages.
        Assert.True(bytHelp.Length > 256)
        SaveSetting(strSettingsApp, strSettingsSection, "LangFilePath", BuildPack(strHelpTopics, strMenuTitles, strMenuLines, bytFont))

        'the first data block, the help's first page, is taken as garbled
        Using meter As New StandinMeter(Nothing, "--bad-checksums", "1")
            Dim frm As frmMain = NewMainForm()
            Using boxes As New MsgBoxCloser
                frm.btnSendEEPROM.PerformClick()
                ' The status box comes first and lists each load as OK before the final box.
                Assert.Equal({"PM1000+ Language Loader Status", "PM1000+ Language Loader"}, boxes.Titles())
                For Each strLoad As String In {"Help", "Menu", "Font"}
                    Assert.Contains(strLoad & " Load ->" & vbTab & vbTab & "OK", boxes.strBoxes(0))
                Next
            End Using

            Dim bytEEPROM() As Byte = meter.EEPROM()
            ' After a full send this word reads 43605, while a failed help send leaves it at the
            ' erased 65535.
            Assert.Equal(43605, BitConverter.ToUInt16(bytEEPROM, intLargeEepromFittedAddr))
            ' The help start pointer is stored as a Single, so 16640 is compared as 16640.0F.
            Assert.Equal(16640.0F, BitConverter.ToSingle(bytEEPROM, intHelpStartPtrAddr))
            ' The expected index is rebuilt as Form1 builds it: each topic's address is the
            ' previous one plus its length and a zero.
            Dim intTopicAddress As Integer = 16640
            Dim bytIndex As New List(Of Byte)
            For Each strTopic As String In strHelpTopics
                bytIndex.AddRange(BitConverter.GetBytes(CUShort(intTopicAddress)))
                intTopicAddress += strTopic.Length + 1
            Next
            AssertSection(bytEEPROM, intHelpLengthAddr, intHelpStartPtrAddr, bytHelp.Length, bytHelp)
            ' The help index length is the topic count, 5, not its 10 bytes.
            AssertSection(bytEEPROM, intHelpIndexLengthAddr, intHelpIndexStartPtrAddr, strHelpTopics.Length, bytIndex.ToArray())
            AssertSection(bytEEPROM, intMenuTitleLengthAddr, intMenuTitlePtrAddr, ZeroEndedBytes(strMenuTitles).Length, ZeroEndedBytes(strMenuTitles))
            AssertSection(bytEEPROM, intMenuContentLengthAddr, intMenuContentPtrAddr, ZeroEndedBytes(strMenuLines).Length, ZeroEndedBytes(strMenuLines))
            AssertSection(bytEEPROM, intFontLengthAddr, intFontStartAddr, bytFont.Length, bytFont)
        End Using
    End Sub

    <Fact>
    Public Sub SendFailsAndLeavesTheFlagUnprogrammedWhenTheHelpsLastPageIsRejected()
        ' One six-byte topic makes a single help page, sent after the paging loop, so the rejected
        ' first data block is that page.
        SaveSetting(strSettingsApp, strSettingsSection, "LangFilePath", BuildPack({"Topic"}, {"Title"}, {"Line"}, {1, 2}))
        'the help's only page, sent after the loop, is the first data block
        Using meter As New StandinMeter(Nothing, "--bad-checksums", "1")
            Dim frm As frmMain = NewMainForm()
            Using boxes As New MsgBoxCloser
                frm.btnSendEEPROM.PerformClick()
                Assert.Contains(boxes.strBoxes, Function(strBox) strBox.Contains("Transfer has failed while sending the Help Contents"))
            End Using
            ' No EEPROM file was given, so the erased word 65535 shows the flag was never written
            ' after the failure.
            Assert.Equal(65535, BitConverter.ToUInt16(meter.EEPROM(), intLargeEepromFittedAddr))
        End Using
    End Sub

    'The header holds the section's length and start pointer; the data stands at that pointer.
    Private Sub AssertSection(ByVal bytEEPROM() As Byte, ByVal intLengthAddr As Integer, ByVal intPtrAddr As Integer, ByVal intLength As Integer, ByVal bytData() As Byte)
        ' Lengths and pointers are written as Singles, so the expected length is converted with
        ' CSng before the comparison.
        Assert.Equal(CSng(intLength), BitConverter.ToSingle(bytEEPROM, intLengthAddr))
        ' The Single pointer is turned back into a byte offset to find where the data must start.
        Dim intStart As Integer = CInt(BitConverter.ToSingle(bytEEPROM, intPtrAddr))
        Assert.Equal(bytData, bytEEPROM.Skip(intStart).Take(bytData.Length).ToArray())
    End Sub

    <Fact>
    Public Sub SendStopsWithTheHardwareBoxWhenTheEEPROMWordIsUnknown()
        Dim bytEEPROM(65535) As Byte
        ' An all-zero image with &H1234 in the flag word gives a value the program does not
        ' recognise.
        BitConverter.GetBytes(&H1234S).CopyTo(bytEEPROM, intLargeEepromFittedAddr)
        Using meter As New StandinMeter(bytEEPROM)
            Dim frm As frmMain = NewMainForm()
            Using boxes As New MsgBoxCloser
                frm.btnSendEEPROM.PerformClick()
                Assert.Equal({"PM1000+ Language Loader Error", "PM1000+ Language Loader Status", "PM1000+ Language Loader"}, boxes.Titles())
                ' The first box names hardware version 52, the meter process's default hardware
                ' reply.
                Assert.Contains("hardware version 52", boxes.strBoxes(0))
            End Using
            ' The image file still equals what was given, so nothing was changed on the meter.
            Assert.Equal(bytEEPROM, meter.EEPROM())
        End Using
    End Sub

    <Fact>
    Public Sub SendStopsBeforeTheNotProgrammedFlagWhenThePackLacksTheFontMarker()
        Dim strPack As String = BuildPack({"Topic"}, {"Title"}, {"Line"}, {1, 2})
        Dim bytPack() As Byte = File.ReadAllBytes(strPack)
        ' Code page 28591 maps each byte to one character, so the string index of 'Font Start' is
        ' also its byte offset, and the pack is cut just before that marker.
        File.WriteAllBytes(strPack, bytPack.Take(Text.Encoding.GetEncoding(28591).GetString(bytPack).IndexOf("Font Start")).ToArray())
        SaveSetting(strSettingsApp, strSettingsSection, "LangFilePath", strPack)
        'a programmed meter, so that a not-programmed flag would show
        Dim bytEEPROM(65535) As Byte
        ' The flag is set as programmed so that any write of a not-programmed flag would change
        ' the image.
        BitConverter.GetBytes(CUShort(EEPROM_Prog_Flag)).CopyTo(bytEEPROM, intLargeEepromFittedAddr)

        Using meter As New StandinMeter(bytEEPROM)
            Dim frm As frmMain = NewMainForm()
            Using boxes As New MsgBoxCloser
                frm.btnSendEEPROM.PerformClick()
                ' Indexing fails first, reported in the first box, before anything is sent.
                Assert.Contains("Exception while indexing input file.", boxes.strBoxes(0))
            End Using
            Assert.Equal(bytEEPROM, meter.EEPROM())
        End Using
    End Sub
End Class
