' Loads a language file into a serial-connected device's EEPROM from a Windows Forms window, and
' keeps the port, baud rate and file path in user settings. The send button handler checks the
' device ID, indexes the file by scanning for text markers, writes a not-programmed flag, sends
' five sections in a fixed order, then writes a programmed flag and reports status by group. Each
' section sender reopens the file and seeks to the position found during indexing. It then writes
' the section's length and start address to the device and sends 256-byte pages, resending a page
' while the device's result or checksum disagrees. The order matters: each sender leaves in shared
' fields the start address the next section uses, and SendHelpIndex takes its size from the help
' contents byte count.
Imports System.IO

Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled in frmMain_Load with the serial port names found on the machine, which are then added
    ''' to the port combo box.
    ''' </summary>
    Dim strPorts() As String = Nothing

    ''' <summary>
    ''' Runs the whole load in a fixed order: open the port, check the device ID, make the
    ''' Ethernet-disable call, check the EEPROM type, index the file, run the five section transfers
    ''' between the not-programmed and programmed flag writes, then close the port and report. Each
    ''' checked failure jumps to CloseConnection, so the port close and the status summary still
    ''' run. The section order matters because each sender stores in shared fields the address or
    ''' size the next one uses.
    ''' </summary>
    Private Sub btnSendEEPROM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendEEPROM.Click


        ' Each section's flag stays "Fail" until its sender returns something other than -1. After
        ' a jump to CloseConnection the summary therefore shows which groups finished, and a
        ' section that was never reached reads as failed.
        Dim strHelpContents As String = "Fail"
        Dim strHelpIndex As String = "Fail"
        Dim strMenuTitles As String = "Fail"
        Dim strMenuContent As String = "Fail"
        Dim strHelp As String
        Dim strMenu As String
        Dim strFontLoad As String
        Dim strFont As String = "Fail"


        ' The text box, button and page progress are locked and reset for the transfer; they are
        ' restored only after the port closes successfully.
        txtLangFile.ReadOnly = True
        txtLangFile.BackColor = Color.White
        btnSendEEPROM.BackColor = Color.Red
        btnSendEEPROM.Text = "Sending Language Pack"
        btnSendEEPROM.Enabled = False
        ProgressBar1.Value = 0
        Me.Refresh()
        lblPageProgress.Text = "0"


        'Open the RS232 port
        ProgressBar2.Value = 0
        Me.Refresh()
        ' An already open port, such as one left open by the comm test, is reused. Otherwise the
        ' port is opened with the saved port name and baud rate, where an unknown saved rate gives
        ' 19200.
        If comm.IsOpen = False Then 'open the RS232 port
            If PM_Connection_Open(strDevice, getPortNumber(), getBaudRate()) = 0 Then
                MsgBox("RS232 communication port failed to open." & vbCrLf & _
                       " Ensure that no other resources are accessing" & vbCrLf & _
                       " the RS232 port and retry.")

                GoTo CloseConnection
            End If
        End If

        ProgressBar2.PerformStep()
        lblOverallProgress.Text = ProgressBar2.Value.ToString() & "%"
        Me.Refresh()


        'main activity here
        Dim strID As String
        Dim strData() As String

        ' The ID reply is split into at most four comma-separated fields; the first is shown as
        ' serial number, the second and third as firmware and hardware versions.
        strID = PM_ID(strDevice)
        strData = Split(strID, ",", 4)

        ' A reply whose first field lacks this fixed text is treated as a failed link, and nothing
        ' is written to the device.
        If strData(0).Contains("1000082") = False Then
            MsgBox("RS232 communications have failed.")
            GoTo CloseConnection
        Else
            txtboxSerNum.Text = strData(0)
            txtboxFWVer.Text = strData(1)
            txtboxHWVer.Text = strData(2)
            Me.Refresh()
        End If

        'disable ethernet so it doesn't interfere with eeprom write
        PM1000_EthernetDisable()


        ProgressBar2.PerformStep()
        lblOverallProgress.Text = ProgressBar2.Value.ToString() & "%"
        Me.Refresh()

        'verify the PM1000+ is hardware revision 52 or greater
        If PM_QueryEEPROMType("PM1000+") < 1 Then
            ' PM_QueryEEPROMType is checked before any file work or EEPROM write; a result below 1
            ' stops the load and goes straight to closing the port.
            MsgBox("Could not verify proper hardware configuration.  PM1000+" & vbCrLf & _
                    "must be hardware version 52 or greater." & vbCrLf & _
                    "Error: Echo 7 Charlie", vbCritical + vbOKOnly, "PM1000+ Language Loader Error")
            GoTo CloseConnection
        End If

        'run through the fail safe routine
        If GetIndicesForInputFile() < 1 Then
            ' Indexing must succeed first. It sets the five file positions that every section
            ' sender seeks to, and it resets intPageCount to 0, which SendHelpContents counts up
            ' from.
            GoTo CloseConnection
        End If

        ProgressBar2.PerformStep()
        lblOverallProgress.Text = ProgressBar2.Value.ToString() & "%"
        Me.Refresh()

        'Indicate to the PM1000+ that the EEPROM has not been programmed (set to 65535)
        If PM_Uint16WritetoEEPROM(strDevice, intLargeEepromFittedAddr, EEPROM_Not_Prog_Flag) = False Then
            ' The not-programmed value is written before any section, so a load that stops part
            ' way leaves this value in place. The programmed value at the end is written only
            ' after all five sections report success.
            MsgBox("Failed to write EEPROM not programmed flag to PM1000+.", vbCritical + vbOKOnly, "PM1000+ Language Loader Error")
            GoTo CloseConnection
        End If

        'Start Sending the menu contents (help file contents)
        If SendHelpContents() = -1 Then
            ' strErrorCode is set by the sender only when the device gives an empty reply. For
            ' other failures the sender shows its own message box first, and this text shows
            ' whatever strErrorCode held before.
            MsgBox("Transfer has failed while sending the Help Contents" & vbCrLf & _
                   "and will now exit.  If this problem persists please contact" & vbCrLf & _
                   "your Mellato representative." & vbCrLf & _
                   "Error: " & strErrorCode, vbCritical + vbOKOnly, "PM1000+ Language Loader Error")
            GoTo CloseConnection
        Else
            ' SendHelpContents leaves Uint_HelpByteCount set, which SendHelpIndex uses to place
            ' the index after the help pages, so the two must run in this order.
            strHelpContents = "OK"
        End If

        ProgressBar2.PerformStep()
        lblOverallProgress.Text = ProgressBar2.Value.ToString() & "%"
        Me.Refresh()

        'Start Sending the menu index
        If SendHelpIndex() = -1 Then
            MsgBox("Transfer has failed while sending the Help Index Array" & vbCrLf & _
                   "and will now exit.  If this problem persists please contact your" & vbCrLf & _
                   "Mellato representative." & vbCrLf & _
                   "Error: " & strErrorCode, vbCritical + vbOKOnly, "PM1000+ Language Loader Error")
            GoTo CloseConnection
        Else
            ' SendHelpIndex sets intMenuTitleStartAddress to the page after the index, which
            ' SendMenuTitles then writes as its start pointer.
            strHelpIndex = "OK"
        End If

        ProgressBar2.PerformStep()
        lblOverallProgress.Text = ProgressBar2.Value.ToString() & "%"
        Me.Refresh()

        'Start Sending the menu headers (menu titles)
        If SendMenuTitles() = -1 Then
            MsgBox("Transfer has failed while sending the menus titles and will" & vbCrLf & _
                   "now exit.  If this problem persists please contact your Mellato" & vbCrLf & _
                   "representative." & vbCrLf & _
                   "Error: " & strErrorCode, vbCritical + vbOKOnly, "PM1000+ Language Loader Error")
            GoTo CloseConnection
        Else
            ' SendMenuTitles leaves intMenuContentStartAddress at the page after its last page,
            ' and SendMenuLines starts there.
            strMenuTitles = "OK"
        End If

        ProgressBar2.PerformStep()
        lblOverallProgress.Text = ProgressBar2.Value.ToString() & "%"
        Me.Refresh()

        'Start Sending Menu Content 
        If SendMenuLines() = -1 Then
            MsgBox("Transfer has failed while sending the menu contents and will" & vbCrLf & _
                   "now exit.  If this problem persists please contact your Mellato" & vbCrLf & _
                   "representative." & vbCrLf & _
                   "Error: " & strErrorCode, vbCritical + vbOKOnly, "PM1000+ Language Loader Error")
            GoTo CloseConnection
        Else
            ' SendMenuLines leaves intFontStartAddress at the page after its last page, and
            ' SendFont starts there.
            strMenuContent = "OK"
        End If


        ProgressBar2.PerformStep()
        lblOverallProgress.Text = ProgressBar2.Value.ToString() & "%"
        Me.Refresh()

        If SendFont() = -1 Then
            MsgBox("Transfer has failed while sending the Non-English Font Characters and will" & vbCrLf & _
                   "now exit.  If this problem persists please contact your Mellato" & vbCrLf & _
                   "representative." & vbCrLf & _
                   "Error: " & strErrorCode, vbCritical + vbOKOnly, "PM1000+ Language Loader Error")
            GoTo CloseConnection
        Else
            strFont = "OK"
        End If

        ProgressBar2.PerformStep()
        lblOverallProgress.Text = ProgressBar2.Value.ToString() & "%"
        Me.Refresh()

        'write the EEPROM programmed flag (43605 (as opposed to 65535))
        If PM_Uint16WritetoEEPROM(strDevice, intLargeEepromFittedAddr, EEPROM_Prog_Flag) = False Then
            ' When this write fails every section flag is already OK, so after this box the
            ' summary below still reports all groups as loaded.
            MsgBox("Failed to write EEPROM programmed flag to PM1000+.", vbCritical + vbOKOnly, "PM1000+ Language Loader Error")
            GoTo CloseConnection
        End If


' Reached by falling through after the programmed flag and by every GoTo above, so the port close
' and status report run once on both outcomes.
CloseConnection:
        ' End the activity here
        If PM_Connection_Close(strDevice) = 0 Then
            ' When the close fails the controls are not unlocked, so the send button stays
            ' disabled until the program restarts, which this message asks for.
            MsgBox("RS232 communication port failed to close." & vbCrLf & _
                   "Exit the PM1000+ Language Loader software " & vbCrLf & _
                   "and cycle the power on the PM1000+ to ensure " & vbCrLf & _
                   "comms reset.", vbCritical + vbOKOnly, "PM1000+ Language Loader Error")
        Else

            ''----------------------------enable front control-----------------------------

            txtLangFile.ReadOnly = False
            ' Restores the idle state set up at the start of the handler: editable file box, green
            ' enabled button, idle label and empty page progress.
            btnSendEEPROM.BackColor = Color.LimeGreen
            btnSendEEPROM.Text = "Press to Send Language Pack"
            btnSendEEPROM.Enabled = True
            lblLoading.Text = "Idle"
            lblPageProgress.Text = "0"
            ProgressBar1.Value = 0
            Me.Refresh()
        End If

        ' The overall bar is shown full after both success and failure, then reset to 0 once the
        ' user has dismissed the message boxes below.
        ProgressBar2.Value = 100
        lblOverallProgress.Text = ProgressBar2.Value.ToString() & "%"
        Me.Refresh()

        'give the user feedback on what went wrong/right 

        'Evaluate the menu data (font, titles, and lines)
        If strHelpContents = "Fail" Or strHelpIndex = "Fail" Then
            strHelp = "Fail"
        Else
            strHelp = "OK"
        End If
        If strMenuTitles = "Fail" Or strMenuContent = "Fail" Then
            strMenu = "Fail"
        Else
            strMenu = "OK"
        End If
        If strFont = "Fail" Then
            strFontLoad = "Fail"
        Else
            strFontLoad = "OK"
        End If
        MsgBox("PM1000+ Language Download Status:" & vbCrLf & vbCrLf & _
               "Help Load ->" & vbTab & vbTab & strHelp & vbCrLf & _
               "Menu Load ->" & vbTab & vbTab & strMenu & vbCrLf & _
               "Font Load ->" & vbTab & vbTab & strFontLoad & vbCrLf, _
               vbOKOnly, "PM1000+ Language Loader Status")

        'tell the user to restart
        If strHelp = "OK" And strMenu = "OK" And strFontLoad = "OK" Then
            ' Both branches ask for a power cycle; only the wording depends on whether all three
            ' groups are OK.
            MsgBox("Please cycle the power on your PM1000+ to ensure proper operation.", vbInformation + vbOKOnly, "PM1000+ Language Loader")
        Else
            MsgBox("Before retry, please cycle the power on your PM1000+.", vbInformation + vbOKOnly, "PM1000+ Language Loader")
        End If

        ProgressBar2.Value = 0
        lblOverallProgress.Text = ProgressBar2.Value.ToString() & "%"
        Me.Refresh()


    End Sub

    ''' <summary>
    ''' Sends the help contents section and returns 1, or -1 after a message box on any failure,
    ''' including caught exceptions. It seeks to longHelpContFilePtr, reads the UInt16 byte count
    ''' into the shared Uint_HelpByteCount and writes that count and HelpBaseAddress to the device.
    ''' It then sends full 256-byte pages in a resend loop, followed by one final partial page with
    ''' a single try. Each page is preceded by PM_SetEEPROMDestAddress and checked against the
    ''' result and checksum the device returns.
    ''' </summary>
    Private Function SendHelpContents() As Integer
        'At this point, the help contents has been indexed

        Dim strLangFilePath As String = GetSetting("Mellato PM1000 EEPROM Load Software", "User Settings", "LangFilePath", "")
        Dim bl_result As Boolean
        Dim bytes() As Byte
        Dim fs As FileStream
        Dim i As Integer
        Dim byteCount As Integer
        Dim datablocCount As Integer
        Dim j As Integer
        Dim k As Integer
        Dim msg As String
        Dim strData() As String
        Dim PM_Retry As Integer
        ' i_result, j and k start as a passing state (result 1, both checksums 0), so the first
        ' loop pass, if any, reads a new page.
        Dim i_result As Integer = 1

        Try
            'open the input file
            fs = New FileStream(strLangFilePath, FileMode.Open, FileAccess.Read)

            bl_result = False
            datablocCount = 0
            k = 0
            j = 0
            ' These initial array sizes are replaced by the arrays that Split and ReadBytes
            ' return.
            ReDim strData(2)

            ReDim bytes(300)

            lblLoading.Text = "Help Contents"

            ''-------------------------------------read data using a binary filestream-----------------------------------
            Using reader As New BinaryReader(fs)

                ' The stored position points at the section header: a UInt16 byte count followed
                ' by six bytes that are read and discarded, after which the help text starts.
                fs.Seek(longHelpContFilePtr, SeekOrigin.Begin)
                ' BinaryReader reads the UInt16 little-endian, low byte first.
                Uint_HelpByteCount = reader.ReadUInt16()
                reader.ReadBytes(2)
                reader.ReadBytes(2)
                reader.ReadBytes(2)


                ''-------------------------write help length and start pointer and send number of pages to be sent----------------------------------
                datablocCount = Uint_HelpByteCount / 256 + 1
                ' The page count computed just above uses floating division, and assigning the
                ' result to an Integer rounds to the nearest whole number. For 600 bytes, 600 /
                ' 256 + 1 = 3.34 gives 3, matching the 256 + 256 + 88 pages sent. Here the count
                ' only feeds the progress display, but SendHelpIndex repeats the same formula to
                ' place the index.
                bl_result = PM_FloatWritetoEEPROM(strDevice, intHelpLengthAddr, Uint_HelpByteCount)
                If bl_result = False Then
                    MsgBox("Failed to write Help length to PM1k+ EEPROM.", vbCritical, "PM1000+ Language Loader Error")
                    Return -1
                End If

                ' The first page lands on HelpBaseAddress, which SendHelpIndex also counts from.
                bl_result = PM_FloatWritetoEEPROM(strDevice, intHelpStartPtrAddr, HelpBaseAddress)
                If bl_result = False Then
                    MsgBox("Failed to write Help start pointer to PM1k+ EEPROM.", vbCritical, "PM1000+ Language Loader Error")
                    Return -1
                End If

                ' byteCount tracks the bytes not yet read. The loop takes 256 while more than 256
                ' remain, so the final page holds between 1 and 256 bytes, or none when the count
                ' is 0.
                byteCount = Uint_HelpByteCount
                ' The address is advanced before each send, so starting here puts the first page
                ' at HelpBaseAddress.
                intCurrentEEPROMAddress = HelpBaseAddress - 256

                'transfer data from input stream to EEPROM in 256 byte chunks
                ' A rejected page is sent again even when it leaves 256 bytes or fewer.
                While byteCount > 256 Or j <> k Or i_result <> 1
                    ' A new page is read only when the previous send was accepted, that is, the
                    ' device checksum k equals the local j and the result is 1. Otherwise the same
                    ' bytes go again to the same address.
                    If (j = k) And (i_result = 1) Then
                        PM_Retry = 0

                        intCurrentEEPROMAddress += 256
                        byteCount -= 256
                        bytes = reader.ReadBytes(256)

                        'calculate the checksum value when all the bytes are read
                        j = 0
                        ' Full pages sum all 256 bytes with no padding; the And &HFF below keeps
                        ' the low 8 bits, so bytes summing to 300 give 44.
                        For i = 0 To 255
                            j += bytes(i)
                        Next
                        j = j And &HFF

                        'increment the page counter
                        intPageCount += 1

                    End If

                    'add the EEPROM destination address
                    bl_result = PM_SetEEPROMDestAddress(strDevice, intCurrentEEPROMAddress)
                    If bl_result = False Then
                        MsgBox("Failed to send address on page " & intPageCount.ToString() & ".", vbCritical, "PM1000+ Language Loader Error")
                        Return -1
                    End If

                    'send the help contents to the PM1000+
                    msg = PM_Send_EEPROM_Block(strDevice, bytes, 256)

                    ' An empty reply ends the section at once with an error code for the caller's
                    ' message; no resend is tried.
                    If msg = vbNullString Then
                        strErrorCode = "Error: Echo 7 Sierra"
                        Return -1
                    End If
                    ' The reply is parsed as "result,checksum". Both parts are converted to
                    ' Integer implicitly, so a non-numeric reply throws and is caught below as a
                    ' general exception.
                    strData = Split(msg, ",", 2)
                    i_result = strData(0)
                    k = strData(1)

                    lblPageProgress.Text = intPageCount.ToString() & "/" & datablocCount.ToString()
                    ProgressBar1.Value = ProgressBarValue(intPageCount / (datablocCount) * 100)
                    Me.Refresh()

                    ' PM_Retry counts sends of the current page and is reset only when a new page
                    ' is read. The check below runs after every send, so more than five sends of
                    ' one page ends the section.
                    PM_Retry += 1

                    'if a page transfer has failed 5 times, then exit the function
                    If PM_Retry > 5 Then
                        MsgBox("Data block transfer has failed on page " & intPageCount.ToString() & "." & vbCrLf & _
                               PM_Retry.ToString() & " retries.", vbCritical, "PM1000+ Language Loader Error")
                        Return -1
                    End If

                End While

                ''----------------------------after the while loop, the data is less than 256--------------------------


                'read the last (partial) chunk
                bytes = reader.ReadBytes(byteCount)

                'increment the page counter
                intPageCount += 1

                'compute the checksum
                j = 0
                ' The last page sums only the bytes actually read and then adds 94 for each of the
                ' 256 - byteCount unused positions. For 88 bytes summing to 5000 that is 5000 +
                ' 168 * 94 = 20792, and 20792 And &HFF = 56.
                For i = 0 To byteCount - 1
                    j += bytes(i)
                Next
                j = j + 94 * (256 - byteCount)
                'keep the LSB of the checksum
                j = j And &HFF

                ' intCurrentEEPROMAddress still holds the last full page's address, or
                ' HelpBaseAddress - 256 if there was none, so this step places the final page
                ' right after it.
                intCurrentEEPROMAddress += 256

                'add the EEPROM destination address
                bl_result = PM_SetEEPROMDestAddress(strDevice, intCurrentEEPROMAddress)
                If bl_result = False Then
                    MsgBox("Failed to send address on page " & intPageCount.ToString() & ".", vbCritical, "PM1000+ Language Loader Error")
                    Return -1
                End If

                'send the help contents to the PM1000+
                msg = PM_Send_EEPROM_Block(strDevice, bytes, byteCount)
                If msg = vbNullString Then
                    strErrorCode = "Error: Echo 7 Sierra"
                    Return -1
                End If
                strData = Split(msg, ",", 2)
                i_result = strData(0)
                k = strData(1)
                lblPageProgress.Text = intPageCount.ToString() & "/" & datablocCount.ToString()
                ProgressBar1.Value = ProgressBarValue(intPageCount / (datablocCount) * 100)
                Me.Refresh()

                ' The final page is sent once, with no resend; a rejected page fails the section.
                If j <> k Or i_result <> 1 Then
                    MsgBox("Data block transfer has failed on page " & intPageCount.ToString() & ".", vbCritical, "PM1000+ Language Loader Error")
                    Return -1
                End If

            End Using

        Catch ex1 As ArgumentException
            ' Exceptions are mapped to messages by type. ArgumentException covers an empty or
            ' invalid saved path, and anything else, including conversion errors from the reply,
            ' falls to the general handler.
            MsgBox("Improper file name, Argument Exception!", vbExclamation, "PM1000+ Language Loader | Argument Exception")
            Return -1
        Catch ex2 As System.IO.FileNotFoundException
            MsgBox("Input file not found exception!", vbExclamation, "PM1000+ Language Loader | File Not Found Exception")
            Return -1
        Catch ex3 As TimeoutException
            MsgBox("Communication timeout error." & vbCrLf & _
                   "Check RS232 connection and baud rate and cycle the" & vbCrLf & _
                   "PM1000+ power to reset communications." & vbCrLf & ex3.ToString(), vbCritical, "PM1000+ Language Loader Error")
            Return -1
        Catch ex4 As Exception
            MsgBox("Exception while sending English Help Contents." & vbCrLf & ex4.ToString(), vbCritical, "PM1000+ Language Loader Error")
            Return -1
        End Try

        Return 1
    End Function


    ''' <summary>
    ''' Sends the help index section as a single page. It takes its entry count from the file
    ''' header, where each entry is two bytes, and places the page right after the help pages using
    ''' the shared Uint_HelpByteCount, so SendHelpContents must run first. Failures return -1 after
    ''' a message box, and the caller checks only for -1.
    ''' </summary>
    Private Function SendHelpIndex() As Integer

        Dim bytes() As Byte
        Dim bl_result As Boolean
        Dim fs As FileStream
        Dim myChecksum As Integer = 0
        Dim i As Integer
        Dim HelpIndexContentStartAddress As Integer
        Dim msg As String
        Dim strData() As String
        Dim result As Integer
        Dim chunkCount As Integer
        Dim chunkSize As UShort
        Dim returnChecksum As Integer
        Dim strHelpContFilePath As String = GetSetting("Mellato PM1000 EEPROM Load Software", "User Settings", "LangFilePath", "")

        'open the input file
        fs = New FileStream(strHelpContFilePath, FileMode.Open, FileAccess.Read)

        result = 1

        Try
            'initialize for sending data

            chunkCount = Uint_HelpByteCount / 256 + 1

            ' The help pages occupy chunkCount pages from HelpBaseAddress, and the index goes on
            ' the next page. With a 600-byte help section chunkCount is 3, so the index starts at
            ' HelpBaseAddress + 768.
            HelpIndexContentStartAddress = HelpBaseAddress + chunkCount * 256
            ' One 256-byte page is reserved for the index, so the menu titles start one page
            ' later; the padding below assumes the index is at most 256 bytes.
            intMenuTitleStartAddress = HelpIndexContentStartAddress + 256
            lblLoading.Text = "Help Index Array"
            intPageCount = 0
            lblPageProgress.Text = intPageCount.ToString() & "/1"

            'read data using a binary filestream
            Using reader As New BinaryReader(fs)

                fs.Seek(longHelpIndexFilePtr, SeekOrigin.Begin)
                ' The count read here is a number of two-byte entries, not bytes: the block read
                ' and sent is 2 * chunkSize long.
                chunkSize = reader.ReadUInt16()
                reader.ReadBytes(2)

                'write help index length and start pointer
                bl_result = PM_FloatWritetoEEPROM(strDevice, intHelpIndexLengthAddr, chunkSize)
                If bl_result = False Then
                    MsgBox("Failed to write Help Index length to PM1k+ EEPROM.", vbCritical, "PM1000+ Language Loader Error")
                    Return -1
                End If

                bl_result = PM_FloatWritetoEEPROM(strDevice, intHelpIndexStartPtrAddr, HelpIndexContentStartAddress)
                If bl_result = False Then
                    MsgBox("Failed to write Help Index start pointer to PM1k+ EEPROM.", vbCritical, "PM1000+ Language Loader Error")
                    Return -1
                End If
                intPageCount = 1
                lblPageProgress.Text = intPageCount.ToString() & "/1"

                bytes = reader.ReadBytes(2 * chunkSize)

                'compute the checksum
                myChecksum = 0
                For i = 0 To 2 * chunkSize - 1
                    myChecksum += bytes(i)
                Next
                ' Unused positions of the page are added into the checksum at 94 each, as for the
                ' last help page. For example, 40 entries give 80 bytes, so 176 * 94 is added
                ' before the low 8 bits are kept.
                myChecksum = myChecksum + (256 - 2 * chunkSize) * 94
                'keep the LSB of the checksum
                myChecksum = myChecksum And &HFF


                'add the EEPROM destination address
                bl_result = PM_SetEEPROMDestAddress(strDevice, HelpIndexContentStartAddress)
                If bl_result = False Then
                    MsgBox("Failed to send address for the English Help Index.", vbCritical, "PM1000+ Language Loader Error")
                    Return -1
                End If

                'send the help index to the PM1000+
                msg = PM_Send_EEPROM_Block(strDevice, bytes, 2 * chunkSize)
                If msg = vbNullString Then
                    strErrorCode = "Error: Oscar 6 Romeo"
                    Return -1
                End If
                strData = Split(msg, ",", 2)
                result = strData(0)
                returnChecksum = strData(1)

                ' Unlike the paged sections there is no resend: a wrong checksum or a result other
                ' than 1 fails the section at once.
                If myChecksum <> returnChecksum Or result <> 1 Then
                    MsgBox("Data block transfer has failed during Help Index Array transfer.", vbCritical, "PM1000+ Language Loader Error")
                    Return -1
                End If


            End Using

        Catch ex As Exception
            MsgBox("Exception while sending Help Index Array." & vbCrLf & ex.ToString(), vbCritical, "PM1000+ Language Loader Error")
            Return -1
        End Try


    End Function

    ''' <summary>
    ''' Sends the menu lines section to consecutive 256-byte pages starting at
    ''' intMenuContentStartAddress, which SendMenuTitles must have set. Each pass either reads the
    ''' next chunk of up to 256 bytes or, after a rejected send, resends the same chunk to the same
    ''' address, so every chunk, including the last, can be resent. After the loop it stores the
    ''' next free page in intFontStartAddress for SendFont. Returns 1, or -1 after a message box.
    ''' </summary>
    Private Function SendMenuLines() As Integer
        Dim fs As FileStream
        Dim bytes() As Byte
        Dim bl_result As Boolean
        Dim br As BinaryReader

        Dim i As Integer
        Dim checksum As Integer
        Dim returnChecksum As Integer
        Dim returncount As Integer
        Dim chunkSize As UShort
        Dim strInputFilePath As String = GetSetting("Mellato PM1000 EEPROM Load Software", "User Settings", "LangFilePath", "")
        Dim msg As String
        Dim result As Integer
        Dim datablocCount As Integer
        Dim strData() As String
        Dim recvSize As Integer
        Dim PM_Retry As Integer


        'open the input file
        fs = New FileStream(strInputFilePath, FileMode.Open, FileAccess.Read)
        ' The file and reader are opened before the Try, so only errors after this point are
        ' turned into -1 by the handler below.
        br = New BinaryReader(fs)

        ReDim bytes(300)
        result = 1
        recvSize = 0

        lblLoading.Text = "Menu Lines"

        intPageCount = 0
        lblPageProgress.Text = intPageCount.ToString()
        ProgressBar1.Value = 0
        Me.Refresh()

        Try
            'read data using a binary filestream
            fs.Seek(longMenuLinesFilePtr, SeekOrigin.Begin)
            chunkSize = br.ReadUInt16()
            br.ReadBytes(2)

            ' Used only for the page progress text and bar. The rounding works as in
            ' SendHelpContents; for example, 600 bytes gives 3 blocks.
            datablocCount = chunkSize / 256 + 1

            'write menu_content length and start pointer
            bl_result = PM_FloatWritetoEEPROM(strDevice, intMenuContentLengthAddr, chunkSize)
            If bl_result = False Then
                MsgBox("Failed to write Menu Content length to PM1k+ EEPROM.", vbCritical, "PM1000+ Language Loader Error| Menu Content")
                Return -1
            End If

            ' The start pointer written here is the address SendMenuTitles left, so the menu lines
            ' follow the titles with no gap.
            bl_result = PM_FloatWritetoEEPROM(strDevice, intMenuContentPtrAddr, intMenuContentStartAddress)
            If bl_result = False Then
                MsgBox("Failed to write Non-English Menu Content start pointer to PM1k+ EEPROM.", vbCritical, "PM1000+ Language Loader Error| Menu Content")
                Return -1
            End If

            'transfer data from input stream to EEPROM in 256 byte chunks
            returncount = chunkSize

            ' Starting one page early lets the increment at the top of each new chunk land the
            ' first chunk on intMenuContentStartAddress.
            intCurrentEEPROMAddress = intMenuContentStartAddress - 256

            ' A zero-length section sends nothing, and intFontStartAddress then equals
            ' intMenuContentStartAddress.
            ' A rejected page is sent again even when it was the last one.
            While returncount > 0 Or checksum <> returnChecksum Or result <> 1

                ' checksum, returnChecksum and result start as 0, 0 and 1, so the first pass reads
                ' a new chunk whenever the length is above 0.
                If (checksum = returnChecksum) And (result = 1) Then

                    'determine chunk size
                    If returncount > 256 Then
                        ' Chunks are 256 bytes until the last, which takes the remainder; 600
                        ' bytes go as 256, 256 and 88.
                        recvSize = 256
                    Else
                        recvSize = returncount
                    End If

                    'reset the retry counter at the beginning of the page
                    PM_Retry = 0

                    intCurrentEEPROMAddress += 256
                    returncount -= recvSize

                    'read the next chunk
                    bytes = br.ReadBytes(recvSize)

                    'calculate the checksum value when all the bytes are read
                    checksum = 0
                    For i = 0 To recvSize - 1
                        checksum += bytes(i)
                    Next

                    ' The loop above leaves i at recvSize, so this adds 94 once for each of the
                    ' 256 - recvSize unused positions. A full chunk adds nothing, and an 88-byte
                    ' chunk adds 168 * 94.
                    For i = i To 255
                        checksum += 94
                    Next

                    'keep the LSB of the checksum
                    checksum = checksum And &HFF

                    'increment the page counter
                    intPageCount += 1
                ElseIf result = 0 Then
                    ' A result of 0 with no new chunk read sounds a beep before the same chunk is
                    ' resent; other rejections resend silently.
                    Beep()
                End If

                'add the EEPROM destination address
                bl_result = PM_SetEEPROMDestAddress(strDevice, intCurrentEEPROMAddress)
                If bl_result = False Then
                    MsgBox("Failed to send address on page " & intPageCount.ToString() & ".", vbCritical, "PM1000+ Language Loader Error| Menu Content")
                    Return -1
                End If

                'send the menu lines to the PM1000+
                Sleep(50)
                ' Only this section waits via Sleep(50) before each block send, including resends.
                msg = PM_Send_EEPROM_Block(strDevice, bytes, recvSize)

                If msg = vbNullString Then
                    strErrorCode = "Error: Echo 5 Hotel"
                    Return -1
                End If

                strData = Split(msg, ",", 2)
                result = strData(0)
                returnChecksum = strData(1)

                lblPageProgress.Text = intPageCount.ToString() & "/" & datablocCount.ToString()
                ' The bar is set directly here, without ProgressBarValue. The page count never
                ' exceeds the rounded block count, so the value stays at or below 100.
                ProgressBar1.Value = intPageCount / (datablocCount) * 100
                Me.Refresh()

                ' As in SendHelpContents, the counter resets only when a new chunk is read, so
                ' more than five sends of one chunk fails the section.
                PM_Retry += 1

                'if a page transfer has failed 5 times, then exit the function
                If PM_Retry > 5 Then
                    MsgBox("Data block transfer has failed on page " & intPageCount.ToString() & "." & vbCrLf & _
                           PM_Retry.ToString() & " retries.", vbCritical, "PM1000+ Language Loader Error| Menu Content")
                    Return -1
                End If

            End While

            ' The display is forced to complete because the rounded block count can be larger than
            ' the number of pages actually sent.
            lblPageProgress.Text = datablocCount.ToString() & "/" & datablocCount.ToString()
            ProgressBar1.Value = 100
            Me.Refresh()

            ' SendFont writes this value as the font start pointer; it is the page after the last
            ' chunk sent.
            intFontStartAddress = intCurrentEEPROMAddress + 256

            br.Close()


        Catch ex As Exception
            MsgBox("Exception in SendForeignMenuContents()." & vbCrLf & ex.ToString(), vbCritical, "PM1000+ Language Loader Error| Non-English Menu Content")
            Return -1
        Finally
            ' Runs on every exit, including the early Return -1 paths inside the Try, so the
            ' reader and its file are closed even when a send fails.
            br.Close()
        End Try

        Return 1
    End Function

    ''' <summary>
    ''' Sends the menu titles section with the same page loop as SendMenuLines, but without the
    ''' delay or beep. It starts at intMenuTitleStartAddress, which SendHelpIndex sets, and stores
    ''' the page after its last chunk in intMenuContentStartAddress for SendMenuLines. Returns 1 on
    ''' success, or -1 after a message box.
    ''' </summary>
    Private Function SendMenuTitles() As Integer
        Dim fs As FileStream
        Dim bytes() As Byte
        Dim bl_result As Boolean
        Dim br As BinaryReader

        Dim i As Integer
        Dim checksum As Integer
        Dim returnChecksum As Integer
        Dim returncount As Integer
        Dim chunkSize As UShort
        Dim strInputFilePath As String = GetSetting("Mellato PM1000 EEPROM Load Software", "User Settings", "LangFilePath", "")
        Dim msg As String
        Dim result As Integer
        Dim datablocCount As Integer
        Dim strData() As String
        Dim recvSize As Integer
        Dim PM_Retry As Integer

        'open the input file
        fs = New FileStream(strInputFilePath, FileMode.Open, FileAccess.Read)
        br = New BinaryReader(fs)

        ReDim bytes(300)
        result = 1
        recvSize = 0

        lblLoading.Text = "Menu Titles"

        intPageCount = 0
        lblPageProgress.Text = intPageCount.ToString()
        ProgressBar1.Value = 0
        Me.Refresh()

        Try
            'read data using a binary filestream
            fs.Seek(longMenuTitlesFilePtr, SeekOrigin.Begin)
            ' The header at the stored position is a UInt16 byte count plus two skipped bytes,
            ' after which the title text is read in chunks.
            chunkSize = br.ReadUInt16()
            br.ReadBytes(2)

            datablocCount = chunkSize / 256 + 1

            'write menu_titles length and start pointer
            bl_result = PM_FloatWritetoEEPROM(strDevice, intMenuTitleLengthAddr, chunkSize)
            If bl_result = False Then
                MsgBox("Failed to write Menu Titles length to PM1k+ EEPROM.", vbCritical, "PM1000+ Language Loader Error| Menu Titles")
                Return -1
            End If

            bl_result = PM_FloatWritetoEEPROM(strDevice, intMenuTitlePtrAddr, intMenuTitleStartAddress)
            If bl_result = False Then
                MsgBox("Failed to write Menu Titles start pointer to PM1k+ EEPROM.", vbCritical, "PM1000+ Language Loader Error| Menu Titles")
                Return -1
            End If

            'transfer data from input stream to EEPROM in 256 byte chunks
            returncount = chunkSize

            ' Set one page early, since each new chunk advances the address before it is sent, so
            ' the first chunk lands on intMenuTitleStartAddress.
            intCurrentEEPROMAddress = intMenuTitleStartAddress - 256

            ' A rejected page is sent again even when it was the last one.
            While returncount > 0 Or checksum <> returnChecksum Or result <> 1

                ' A new chunk is read only after an accepted send. A rejected one is sent again
                ' unchanged to the same address, with its checksum computed as in SendMenuLines.
                If (checksum = returnChecksum) And (result = 1) Then

                    'determine chunk size
                    If returncount > 256 Then
                        recvSize = 256
                    Else
                        recvSize = returncount
                    End If

                    'reset the retry counter at the beginning of the page
                    PM_Retry = 0

                    intCurrentEEPROMAddress += 256
                    returncount -= recvSize

                    'read the next chunk
                    bytes = br.ReadBytes(recvSize)

                    'calculate the checksum value when all the bytes are read
                    checksum = 0
                    For i = 0 To recvSize - 1
                        checksum += bytes(i)
                    Next

                    For i = i To 255
                        checksum += 94
                    Next

                    'keep the LSB of the checksum
                    checksum = checksum And &HFF

                    'increment the page counter
                    intPageCount += 1
                End If

                'add the EEPROM destination address
                bl_result = PM_SetEEPROMDestAddress(strDevice, intCurrentEEPROMAddress)
                If bl_result = False Then
                    MsgBox("Failed to send address on page " & intPageCount.ToString() & ".", vbCritical, "PM1000+ Language Loader Error| Menu Titles")
                    Return -1
                End If


                'send the menu titles to the PM1000+
                msg = PM_Send_EEPROM_Block(strDevice, bytes, recvSize)

                If msg = vbNullString Then
                    strErrorCode = "Error: Echo 6 Bravo"
                    Return -1
                End If

                strData = Split(msg, ",", 2)
                result = strData(0)
                returnChecksum = strData(1)

                lblPageProgress.Text = intPageCount.ToString() & "/" & datablocCount.ToString()
                ProgressBar1.Value = ProgressBarValue(intPageCount / (datablocCount) * 100)
                Me.Refresh()

                PM_Retry += 1

                'if a page transfer has failed 5 times, then exit the function
                If PM_Retry > 5 Then
                    MsgBox("Data block transfer has failed on page " & intPageCount.ToString() & "." & vbCrLf & _
                           PM_Retry.ToString() & " retries.", vbCritical, "PM1000+ Language Loader Error| Menu Titles")
                    Return -1
                End If

            End While

            lblPageProgress.Text = datablocCount.ToString() & "/" & datablocCount.ToString()
            ProgressBar1.Value = 100
            Me.Refresh()

            ' With no titles the loop never runs, so the menu lines start at
            ' intMenuTitleStartAddress itself.
            intMenuContentStartAddress = intCurrentEEPROMAddress + 256

            br.Close()

        Catch ex As Exception
            MsgBox("Exception in SendForeignHelpContents()." & vbCrLf & ex.ToString(), vbCritical, "PM1000+ Language Loader Error| Menu Titles")
            Return -1
        Finally
            ' The close in Finally also covers the Return -1 paths inside the Try.
            br.Close()
        End Try

        Return 1
    End Function
    ''' <summary>
    ''' Sends the font section with the same page loop, starting at intFontStartAddress from
    ''' SendMenuLines, and stores the page after its last chunk in intForFontCharIndexStartAddress.
    ''' Its header differs from the menu sections: after the UInt16 byte count, six bytes are
    ''' skipped. Returns 1, or -1 after a message box.
    ''' </summary>
    Private Function SendFont() As Integer
        Dim fs As FileStream
        Dim bytes() As Byte
        Dim bl_result As Boolean
        Dim br As BinaryReader

        Dim i As Integer
        Dim checksum As Integer
        Dim returnChecksum As Integer
        Dim returncount As Integer
        Dim chunkSize As UShort
        Dim strInputFilePath As String = GetSetting("Mellato PM1000 EEPROM Load Software", "User Settings", "LangFilePath", "")
        Dim msg As String
        Dim result As Integer
        Dim datablocCount As Integer
        Dim strData() As String
        Dim recvSize As Integer
        Dim PM_Retry As Integer


        'open the input file
        fs = New FileStream(strInputFilePath, FileMode.Open, FileAccess.Read)
        br = New BinaryReader(fs)

        ' returncount is set again from the header before the loop, so this initial value is never
        ' tested.
        returncount = -1
        bl_result = False
        ReDim bytes(300)
        recvSize = 0
        result = 1

        lblLoading.Text = "Font"

        intPageCount = 0
        lblPageProgress.Text = intPageCount.ToString()
        ProgressBar1.Value = 0
        Me.Refresh()


        Try
            'read data using a binary filestream
            fs.Seek(longFontFilePtr, SeekOrigin.Begin)

            chunkSize = br.ReadUInt16()
            datablocCount = chunkSize / 256 + 1
            br.ReadBytes(6)

            'write font length and start pointer
            bl_result = PM_FloatWritetoEEPROM(strDevice, intFontLengthAddr, chunkSize)
            If bl_result = False Then
                MsgBox("Failed to write Font length to PM1k+ EEPROM.", vbCritical, "PM1000+ Language Loader Error| Font")
                Return -1
            End If

            ' intFontStartAddress is set only by a successful SendMenuLines, which the send
            ' handler runs just before this.
            bl_result = PM_FloatWritetoEEPROM(strDevice, intFontStartAddr, intFontStartAddress)
            If bl_result = False Then
                MsgBox("Failed to write Font start pointer to PM1k+ EEPROM.", vbCritical, "PM1000+ Language Loader Error| Font")
                Return -1
            End If

            'transfer data from input stream to EEPROM in 256 byte chunks
            returncount = chunkSize

            intCurrentEEPROMAddress = intFontStartAddress - 256

            ' A rejected page is sent again even when it was the last one.
            While returncount > 0 Or checksum <> returnChecksum Or result <> 1

                ' A failed send leaves checksum and bytes unchanged, so the next pass resends the
                ' same chunk to the same address.
                If (checksum = returnChecksum) And (result = 1) Then

                    'determine chunk size
                    If returncount > 256 Then
                        recvSize = 256
                    Else
                        recvSize = returncount
                    End If

                    'reset the retry counter at the beginning of the page
                    PM_Retry = 0

                    intCurrentEEPROMAddress += 256
                    returncount -= recvSize

                    'read the next chunk
                    bytes = br.ReadBytes(recvSize)

                    'calculate the checksum value when all the bytes are read
                    checksum = 0
                    For i = 0 To recvSize - 1
                        checksum += bytes(i)
                    Next

                    For i = i To 255
                        checksum += 94
                    Next

                    'keep the LSB of the checksum
                    checksum = checksum And &HFF

                    'increment the page counter
                    intPageCount += 1
                End If

                'add the EEPROM destination address
                bl_result = PM_SetEEPROMDestAddress(strDevice, intCurrentEEPROMAddress)
                If bl_result = False Then
                    MsgBox("Failed to send address on page " & intPageCount.ToString() & ".", vbCritical, "PM1000+ Language Loader Error| Font")
                    Return -1
                End If

                'send the font to the PM1000+
                msg = PM_Send_EEPROM_Block(strDevice, bytes, recvSize)

                If msg = vbNullString Then
                    strErrorCode = "Error: Echo 7 Oscar"
                    Return -1
                End If
                strData = Split(msg, ",", 2)
                result = strData(0)
                returnChecksum = strData(1)

                lblPageProgress.Text = intPageCount.ToString() & "/" & datablocCount.ToString()
                ProgressBar1.Value = ProgressBarValue(intPageCount / (datablocCount) * 100)
                Me.Refresh()

                PM_Retry += 1

                'if a page transfer has failed 5 times, then exit the function
                If PM_Retry > 5 Then
                    MsgBox("Data block transfer has failed on page " & intPageCount.ToString() & "." & vbCrLf & _
                           PM_Retry.ToString() & " retries.", vbCritical, "PM1000+ Language Loader Error| Font")
                    Return -1
                End If

            End While

            lblPageProgress.Text = datablocCount.ToString() & "/" & datablocCount.ToString()
            ProgressBar1.Value = 100
            Me.Refresh()

            ' Holds the page after the font's last chunk; with an empty font section it equals
            ' intFontStartAddress.
            intForFontCharIndexStartAddress = intCurrentEEPROMAddress + 256

            br.Close()

        Catch ex As Exception
            MsgBox("Exception in SendForeignFontChars()." & vbCrLf & ex.ToString(), vbCritical, "PM1000+ Language Loader Error| Font")
            Return -1
        Finally
            br.Close()
        End Try

        Return 1
    End Function

    ''' <summary>
    ''' Returns the saved port name, or an empty string when none was saved.
    ''' </summary>
    Private Function getPortNumber() As String
        Return GetSetting("Mellato PM1000 EEPROM Load Software", "User Settings", "SelPort", "")
    End Function

    Private Function getBaudRate() As Integer
        Dim strBaudRate As String = GetSetting("Mellato PM1000 EEPROM Load Software", "User Settings", "BaudRate", "")

        If strBaudRate = "9600" Then Return 9600
        If strBaudRate = "19200" Then Return 19200
        If strBaudRate = "38400" Then Return 38400

        ' An empty or unrecognised saved rate falls back to 19200.
        Return 19200
    End Function

    ''' <summary>
    ''' The dialog opens in the saved language file path; choosing a file sets the text box, whose
    ''' TextChanged handler saves the new path.
    ''' </summary>
    Private Sub btnBrowse3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse3.Click
        OpenFileDialog2.InitialDirectory = GetSetting("Mellato PM1000 EEPROM Load Software", "User Settings", "LangFilePath", "")
        If OpenFileDialog2.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            txtLangFile.Text = OpenFileDialog2.FileName
        End If
    End Sub

    Private Sub txtLangFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLangFile.TextChanged
        ' TextBox.ToString includes the control's text after the type name, so this tests the
        ' entered text for a caret. Only text without one is saved as the language file path that
        ' every sender and the indexer read.
        If txtLangFile.ToString.Contains("^") = False Then
            SaveSetting("Mellato PM1000 EEPROM Load Software", "User Settings", "LangFilePath", txtLangFile.Text)
            Exit Sub
        ElseIf txtLangFile.Text = "^^~~MellatoPahokee" Then
            btnOpenFileBuild.Visible = True
            Me.Refresh()
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Restores saved settings into the controls and lists the machine's serial ports. Setting the
    ''' file text fires TextChanged, which saves the same path back.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        cmboboxPortSelect.Text = GetSetting("Mellato PM1000 EEPROM Load Software", "User Settings", "SelPort", "")
        Me.Text = "PM1000+ Language Loader | VPN: 28-322 " & strSoftwareVersion
        txtLangFile.Text = GetSetting("Mellato PM1000 EEPROM Load Software", "User Settings", "LangFilePath", "")

        strPorts = IO.Ports.SerialPort.GetPortNames()            'save all COM ports
        cmboboxPortSelect.Items.AddRange(strPorts)


        Dim strOldBaudRate As String = GetSetting("Mellato PM1000 EEPROM Load Software", "User Settings", "BaudRate", "")

        ' Checking a radio button fires its CheckedChanged handler, which saves the same rate
        ' back; when no rate was saved, none of the buttons is changed here.
        If strOldBaudRate = "9600" Then
            radbtn9600.Checked = True
            radbtn19200.Checked = False
            radbtn38400.Checked = False
        ElseIf strOldBaudRate = "19200" Then
            radbtn9600.Checked = False
            radbtn19200.Checked = True
            radbtn38400.Checked = False
        ElseIf strOldBaudRate = "38400" Then
            radbtn9600.Checked = False
            radbtn19200.Checked = False
            radbtn38400.Checked = True
        End If

        lblLoading.Text = "Idle"
        txtboxSerNum.Text = ""
        txtboxFWVer.Text = ""
        txtboxHWVer.Text = ""

        ProgressBar1.Value = 0
        Me.Refresh()

    End Sub

    Private Sub btnOpenFileBuild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenFileBuild.Click
        Form1.Show()
    End Sub

    Private Sub cmboboxPortSelect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmboboxPortSelect.SelectedIndexChanged
        ' The port name is saved as soon as it is picked, and getPortNumber reads it back on the
        ' next open.
        SaveSetting("Mellato PM1000 EEPROM Load Software", "User Settings", "SelPort", cmboboxPortSelect.Text)
    End Sub

    Private Sub radbtn9600_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radbtn9600.CheckedChanged
        If radbtn9600.Checked = True Then
            ' Saving only when checked ignores the unchecked event that the previously chosen
            ' button raises.
            SaveSetting("Mellato PM1000 EEPROM Load Software", "User Settings", "BaudRate", "9600")
        End If
    End Sub

    Private Sub radbtn19200_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radbtn19200.CheckedChanged
        ' InitializeComponent checks this button before the form has a handle; that is not saved,
        ' so frmMain_Load still finds the saved rate.
        If radbtn19200.Checked = True And Me.IsHandleCreated Then
            SaveSetting("Mellato PM1000 EEPROM Load Software", "User Settings", "BaudRate", "19200")
        End If
    End Sub

    Private Sub radbtn38400_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radbtn38400.CheckedChanged
        If radbtn38400.Checked = True Then
            SaveSetting("Mellato PM1000 EEPROM Load Software", "User Settings", "BaudRate", "38400")
        End If
    End Sub

    'verifies that the PM is connected and communications is working
    Private Sub btnCommTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCommTest.Click


        'see if we can com with the PM
        Try
            ' Checks the link without writing to the EEPROM: it opens the port if needed, reads
            ' the ID and shows the serial and version fields. An open failure is reported, but the
            ' ID request still runs, and any exception lands in the handler below. The port is
            ' left open, and btnSendEEPROM_Click reuses an open port.
            txtboxSerNum.Text = ""
            txtboxFWVer.Text = ""
            txtboxHWVer.Text = ""
            Dim strID As String
            Dim strData() As String

            If comm.IsOpen = False Then 'open the RS232 port
                If PM_Connection_Open(strDevice, getPortNumber(), getBaudRate()) = 0 Then
                    MsgBox("RS232 communication port failed to open in comm test.", vbCritical, "PM1000+ EEPROM Loader Error")
                End If
            End If


            strID = PM_ID(strDevice)
            strData = Split(strID, ",", 4)


            ' This is the same acceptance test as in the send handler: the first ID field must
            ' contain this fixed text.
            If strData(0).Contains("1000082") = False Then
                MsgBox("RS232 communications have returned incorrect result.", vbExclamation, "PM1000+ EEPROM Loader Warning")
                Exit Sub
            Else

                txtboxSerNum.Text = strData(0)
                txtboxFWVer.Text = strData(1)
                txtboxHWVer.Text = strData(2)
                Me.Refresh()
            End If

        Catch ex As Exception
            MsgBox("Exception while testing communications." & vbCrLf & ex.ToString(), vbCritical, "PM1000+ Language Loader Error")
        End Try


    End Sub


    ''' <summary>
    ''' End stops the program at once, without raising form closing events.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        End
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        formAbout.Show()
    End Sub

    ''' <summary>
    ''' Scans the language file once from the start for five text markers in a fixed order. For each
    ''' marker it stores the file position two bytes past the marker's end, and the section senders
    ''' seek there to read their headers. Returns 1, or -1 after a message box when the file cannot
    ''' be opened or a marker is not found before the end of file, where ReadByte throws.
    ''' </summary>
    Public Function GetIndicesForInputFile() As Integer

        Dim strDummyStr As String
        Dim fs As FileStream
        Dim strLangFilePath As String

        ' Scanning appends every byte to this one string and tests the whole string, so each later
        ' search also matches text already scanned. The markers must appear in the file in the
        ' order searched, or a later marker found early makes its loop exit at once with the
        ' position in the wrong place.
        strDummyStr = "Init"
        strLangFilePath = GetSetting("Mellato PM1000 EEPROM Load Software", "User Settings", "LangFilePath", "")

        Try

            ' fs is assigned only if the open succeeds, which is why Finally checks it for
            ' Nothing.
            fs = New FileStream(strLangFilePath, FileMode.Open, FileAccess.Read)
            Dim br As BinaryReader = New BinaryReader(fs)

            lblLoading.Text = "Indexing Input Language File"
            ' Resets intPageCount to 0; SendHelpContents does not reset it and counts its pages up
            ' from here.
            intPageCount = 0
            lblPageProgress.Text = intPageCount.ToString()
            ProgressBar1.Value = 0
            Me.Refresh()

            'find help contents index
            Do While strDummyStr.Contains("Help Start") = False
                ' Chr turns each byte into a character so the markers can be matched as text; the
                ' search stops on the byte that completes the marker.
                strDummyStr &= Chr(br.ReadByte)
            Loop

            'advance the file pointer by 2 bytes
            br.ReadBytes(2)
            ' The sender reads its UInt16 length from the position stored here; a marker whose
            ' last byte is at offset 99 gives a stored position of 102.
            longHelpContFilePtr = fs.Position

            lblLoading.Text = "Indexing Input Language File: Help Start"
            lblPageProgress.Text = "1/5"
            ProgressBar1.Value = 20
            Me.Refresh()

            'find help indices
            Do While strDummyStr.Contains("Help Index Start") = False
                strDummyStr &= Chr(br.ReadByte)
            Loop

            'advance the file pointer by 2 bytes
            br.ReadBytes(2)
            longHelpIndexFilePtr = fs.Position

            lblLoading.Text = "Indexing Input Language File: Help Index Start"
            lblPageProgress.Text = "2/5"
            ProgressBar1.Value = 40
            Me.Refresh()

            'find menu titles
            Do While strDummyStr.Contains("Menu Title Start") = False
                strDummyStr &= Chr(br.ReadByte)
            Loop

            'advance the file pointer by 2 bytes
            br.ReadBytes(2)
            longMenuTitlesFilePtr = fs.Position

            lblLoading.Text = "Indexing Input Language File: Menu Title Start"
            lblPageProgress.Text = "3/5"
            ProgressBar1.Value = 60
            Me.Refresh()

            'find menu content
            Do While strDummyStr.Contains("Menu Lines Start") = False
                strDummyStr &= Chr(br.ReadByte)
            Loop

            'advance the file pointer by 2 bytes
            br.ReadBytes(2)
            longMenuLinesFilePtr = fs.Position

            lblLoading.Text = "Indexing Input Language File: Menu Lines Start"
            lblPageProgress.Text = "4/5"
            ProgressBar1.Value = 80
            Me.Refresh()

            'find font
            Do While strDummyStr.Contains("Font Start") = False
                strDummyStr &= Chr(br.ReadByte)
            Loop

            'advance the file pointer by 2 bytes
            br.ReadBytes(2)
            longFontFilePtr = fs.Position


            lblLoading.Text = "Indexing Input Language File: Font Start"
            lblPageProgress.Text = "5/5"
            ProgressBar1.Value = 100
            Me.Refresh()
            ' Closing the reader also closes fs, so the close in Finally has no further effect on
            ' this path.
            br.Close()

        Catch ex1 As ArgumentException
            MsgBox("Improper file name, Argument Exception!", vbExclamation, "PM1000+ Language Loader | File Error")
            Return -1
        Catch ex2 As System.IO.FileNotFoundException
            MsgBox("Input file not found exception!", vbExclamation, "PM1000+ Language Loader | File Error")
            Return -1
        Catch ex3 As System.Data.ReadOnlyException
            MsgBox("Read Only Exception!", vbExclamation, "PM1000+ Language Loader | File Error")
            Return -1
        Catch ex4 As Exception
            MsgBox("Exception while indexing input file." & vbCrLf & ex4.ToString(), vbCritical, "PM1000+ Language Loader Error")
            Return -1
        Finally
            If fs IsNot Nothing Then fs.Close()
        End Try

        Return 1

    End Function

    ''' <summary>
    ''' Reapplies the saved baud rate to the radio buttons, as frmMain_Load does. Checking a button
    ''' fires its handler, which saves the same value again, and when no rate was saved nothing
    ''' changes.
    ''' </summary>
    Private Sub btnLoadDef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadDef.Click

        Dim strOldBaudRate As String = GetSetting("Mellato PM1000 EEPROM Load Software", "User Settings", "BaudRate", "")

        If strOldBaudRate = "9600" Then
            radbtn9600.Checked = True
            radbtn19200.Checked = False
            radbtn38400.Checked = False
        ElseIf strOldBaudRate = "19200" Then
            radbtn9600.Checked = False
            radbtn19200.Checked = True
            radbtn38400.Checked = False
        ElseIf strOldBaudRate = "38400" Then
            radbtn9600.Checked = False
            radbtn19200.Checked = False
            radbtn38400.Checked = True
        End If

    End Sub
End Class
