' Drives two families of power meter over one shared serial port. Every call takes a device
' string, "PM1000+" or "PM6000", that picks the command set and the line terminator. The public
' PM_ functions build command text from the private constants and send it through TxRs232, or
' through TxRs232Data for raw EEPROM bytes. Most then read a reply with comm.ReadLine and compare
' it with what was requested, returning 1/0, True/False or the reply text. PM_Connection_Open must
' run first to configure and open comm, and replies must arrive in the order the queries were
' sent. Option Strict Off is relied on throughout, because string replies are compared with
' numbers and assigned to Integer variables through implicit conversion.
Option Strict Off
Option Explicit On
Module PMComm

    ''' <summary>
    ''' The single serial port shared by every function here. Configuring, opening, writing and
    ''' reading all go through this one instance, so only one meter can be connected at a time.
    ''' </summary>
    Public comm As New System.IO.Ports.SerialPort
    Public iCommPort As Integer
    ''' <summary>
    ''' Holds one sText entry for each send that waits for a reply. The transmit routines add an
    ''' entry before waiting and remove the newest one if the wait times out. Collection is 1-based,
    ''' so Remove(Count) drops the last item.
    ''' </summary>
    Public Tx_Response As New Collection
    ''' <summary>
    ''' Win32 Sleep blocks the calling thread for the given milliseconds. Every pause between a
    ''' command and its read uses it, and no window messages are processed during those pauses.
    ''' </summary>
    Public Declare Sub Sleep Lib "kernel32" Alias "Sleep" (ByVal dwMilliseconds As UInteger)
    ''' <summary>
    ''' Win32 millisecond tick count since system start. It is the clock for the 10-second reply
    ''' waits in TxRs232 and TxRs232Data.
    ''' </summary>
    Public Declare Function GetTickCount Lib "kernel32.dll" () As UInteger
    Private Const comRTS As Integer = 2
    Private Const comNone As Integer = 0
    Private Const comEvReceive As Integer = 2
    Private Response As Integer
    Public Rx_buffer As String
    ''' <summary>
    ''' Set to False by the transmit routines just before each write and polled by their wait loops.
    ''' A wait ends early only if other code sets it True while DoEvents is running.
    ''' </summary>
    Public fLfRxd As Boolean
    Public output As String
#Region "public_commands"

    'PM1000+ and PM1006 and PM1007
    Private cmd_PM1000_IDN As String = "*IDN?"
    ''' <summary>
    ''' Command strings that end with a space take an argument appended by the caller. For example,
    ''' cmd_PM1000_VRangeFix &amp; 3 sends ":RNG:VLT:FIX 3". Strings ending in "?" are queries whose
    ''' reply is read with comm.ReadLine. None of these constants stores a terminator, because
    ''' TxRs232 adds one.
    ''' </summary>
    Private cmd_PM1000_VRangeAuto As String = ":RNG:VLT:AUT"
    Private cmd_PM1000_VRangeFix As String = ":RNG:VLT:FIX "
    Private cmd_PM1000_VRangeQuery As String = ":RNG:VLT?"
    Private cmd_PM1000_AutoVRangeQuery As String = ":RNG:VLT:AUT?"
    Private cmd_PM1000_ARangeAuto As String = ":RNG:AMP:AUT"
    Private cmd_PM1000_ARangeFix As String = ":RNG:AMP:FIX "
    Private cmd_PM1000_ARangeQuery As String = ":RNG:AMP?"
    Private cmd_PM1000_AutoARangeQuery As String = ":RNG:AMP:AUT?"
    Private cmd_PM1000_Reset As String = "*RST"
    Private cmd_PM1000_SelVrng As String = ":SEL:VRNG"
    Private cmd_PM1000_FRF As String = ":FRF?"
    Private cmd_PM1000_FRD As String = ":FRD?"
    Private cmd_PM1000_HWVer As String = ":SYST:HW:VER?"
    Private cmd_PM1000_CalDate As String = ":CAL:DATE?"
    Private cmd_PM1000_SetFilter As String = ":INP:FILT:LPAS "
    Private cmd_PM1000_FilterCheck As String = ":INP:FILT:LPAS?"
    Private cmd_PM1000_SetAveraging As String = ":AVG "
    Private cmd_PM1000_AveragingCheck As String = ":AVG?"
    Private cmd_PM1000_ExternalShunt As String = ":SHU:EXT"
    Private cmd_PM1000_InternalShunt As String = ":SHU:INT"
    Private cmd_PM1000_CheckShunt As String = ":SHU?"
    Private cmd_PM1000_EnableBlanking As String = ":BLK:ENB"
    Private cmd_PM1000_DisableBlanking As String = ":BLK:DIS"
    Private cmd_PM1000_QueryBlanking As String = ":BLK?"
    Private cmd_PM1000_ClearSelection As String = ":SEL:CLR"
    Private cmd_PM1000_SelectVrms As String = ":SEL:VLT"
    Private cmd_PM1000_SelectArms As String = ":SEL:AMP"
    Private cmd_PM1000_SelectWatt As String = ":SEL:WAT"
    Private cmd_PM1000_SelectVA As String = ":SEL:VAS"
    Private cmd_PM1000_SelectVAr As String = ":SEL:VAR"
    Private cmd_PM1000_SelectPF As String = ":SEL:PWF"
    Private cmd_PM1000_SelectFrequency As String = ":SEL:FRQ"
    Private cmd_PM1000_SelectVcf As String = ":SEL:VCF"
    Private cmd_PM1000_SelectAcf As String = ":SEL:ACF"
    Private cmd_PM1000_Show4 As String = ":DSP:Z04"
    Private cmd_PM1000_Show14 As String = ":DSP:Z14"
    Private cmd_PM1000_HmxVFormat As String = ":HMX:VLT:FOR "
    Private cmd_PM1000_HmxAFormat As String = ":HMX:AMP:FOR "
    Private cmd_PM1000_HmxVSeq As String = ":HMX:VLT:SEQ "
    Private cmd_PM1000_HmxASeq As String = ":HMX:AMP:SEQ "
    Private cmd_PM1000_SelectVHmx As String = ":SEL:VHM"
    Private cmd_PM1000_SelectAHmx As String = ":SEL:AHM"
    Private cmd_PM1000_HmxVRange As String = ":HMX:VLT:RNG "
    Private cmd_PM1000_HmxARange As String = ":HMX:AMP:RNG "
    Private cmd_PM1000_EepromData As String = ":SYST:EEP:DATA "
    Private cmd_PM1000_EepromDataAddr As String = ":SYST:EEP:DATA:ADDR "
    Private cmd_PM1000_EepromFloatWrite As String = ":SYST:EEP:FLWRITE "
    Private cmd_PM1000_EepromUint16Write As String = ":SYST:EEP:UIWRITE "
    Private cmd_PM1000_RemoteOff As String = ":REM:OFF"
    ''' <summary>
    ''' Same text as cmd_PM1000_EepromUint16Read. PM_QueryEEPROMType appends an address to it, so
    ''' the type check reads a stored value at that address.
    ''' </summary>
    Private cmd_PM1000_EEPROMType As String = ":SYST:EEP:READ? "
    Private cmd_PM1000_SoftRESET As String = ":SYST:RST:SOFT"
    Private cmd_PM1000_EthernetDisable As String = ":COM:ETH:DIS"
    Private cmd_PM1000_EepromUint16Read As String = ":SYST:EEP:READ? "

    'PM6000 and PM6012 and PM6006 and PM6018
    Private cmd_PM6000_DisableEcho As String = ":CFG 275,0"
    ''' <summary>
    ''' The group number is appended, so Group 2 gives ":INST:NSEL 2". The PM6000 range and filter
    ''' functions send this first, so the setting that follows applies to that group.
    ''' </summary>
    Private cmd_PM6000_SelectGroup As String = ":INST:NSEL "
    Private cmd_PM6000_IDN As String = "*IDN?"
    ''' <summary>
    ''' Callers append " n, A" or " n, S" (card number, then analogue or shunt). The text sent
    ''' therefore has two spaces before the card number, for example ":SYST:CTYPE?  1, A".
    ''' </summary>
    Private cmd_PM6000_IDN2 As String = ":SYST:CTYPE? "
    ''' <summary>
    ''' Card number and type are appended directly, so "1, S" gives ":SYST:CDATE 1, S". The reply is
    ''' read like a query even though the text has no "?".
    ''' </summary>
    Private cmd_PM6000_CalDate As String = ":SYST:CDATE "
    Private cmd_PM6000_VRangeAuto As String = ":RNG:VLT:AUT"
    Private cmd_PM6000_VRangeFix As String = ":RNG:VLT:FIX "
    Private cmd_PM6000_VRangeQuery As String = ":RNG:VLT?"
    Private cmd_PM6000_ARangeAuto As String = ":RNG:AMP:AUT"
    Private cmd_PM6000_ARangeFix As String = ":RNG:AMP:FIX "
    Private cmd_PM6000_ARangeQuery As String = ":RNG:AMP?"
    Private cmd_PM6000_Reset As String = "*RST"
    Private cmd_PM6000_SelVpk As String = ":SEL:VPK"
    Private cmd_PM6000_FRFch1 As String = ":FRF:CH1?"
    Private cmd_PM6000_FRD As String = ":FRD?"
    ''' <summary>
    ''' PM_Read_Harmonics completes this with the channel number and "?", so channel 3 gives
    ''' ":BRD:CH3?".
    ''' </summary>
    Private cmd_PM6000_BRD As String = ":BRD:CH"
    Private cmd_PM6000_SetFilter As String = ":INP:FILT:LPAS "
    Private cmd_PM6000_FilterCheck As String = ":INP:FILT:LPAS?"
    ''' <summary>
    ''' The averaging count is appended. PM_Set_Averaging only sends values from 1 to 64.
    ''' </summary>
    Private cmd_PM6000_SetAveraging As String = ":AVG:FIX "
    Private cmd_PM6000_ResetAverage As String = ":RAV"
    Private cmd_PM6000_EnableBlanking As String = ":CFG 26,1"
    Private cmd_PM6000_DisableBlanking As String = ":CFG 26,0"
    Private cmd_PM6000_ClearSelection As String = ":SEL:CLR"
    Private cmd_PM6000_SelectVrms As String = ":SEL:VLT"
    Private cmd_PM6000_SelectArms As String = ":SEL:AMP"
    Private cmd_PM6000_SelectWatt As String = ":SEL:WAT"
    Private cmd_PM6000_SelectVA As String = ":SEL:VAS"
    Private cmd_PM6000_SelectVAr As String = ":SEL:VAR"
    Private cmd_PM6000_SelectPF As String = ":SEL:PWF"
    Private cmd_PM6000_SelectFrequency As String = ":SEL:FRQ"
    Private cmd_PM6000_SelectVcf As String = ":SEL:VCF"
    Private cmd_PM6000_SelectAcf As String = ":SEL:ACF"

    Private cmd_PM6000_HmxOddMax As String = ":HMX:ODD "
    Private cmd_PM6000_SelectVHmx As String = ":SEL:VHM"
    Private cmd_PM6000_SelectAHmx As String = ":SEL:AHM"

    Private cmd_PM6000_SelChannel As String = ":SEL:CH"
    Private cmd_PM6000_MultipleResults As String = ":CFG 276,1"
    Private cmd_PM6000_HarmonicForAmp As String = ":CFG 18,1"
    Private cmd_PM6000_Trigger As String = "*TRG"
#End Region

    ''############################################################################################################################
    ''############################################################################################################################
    ''# MODULE DETAILS: PM1000_PM6000_CommLibrary                                                                                #
    ''############################################################################################################################
    ''############################################################################################################################
    ''# Module includes the most frequently used functions and subroutines when running the PM1000+/PM6000.                     #
    ''# This module provides sending of commands and responses to comm port (COM1,COM2,COM3...ect)                              #
    ''############################################################################################################################
    ''##################################################### PM1000+/PM6000 specific commands #####################################
    ''############################################################################################################################
    'PM1000+
    'Configure the PM1000+ averaging filter.    :SEL:VRNG
    'Configure the PM1000+ low pass filter.     :FRF?
    'Read the PM harmonic data                  :FRD?
    'Sets the frequency filter (Hz)             :INP:FILT:LPAS             ('1' - 10Mhz, '2' - 1Hz, '3' - 44Hz, '4' - 250Hz, '5' - 1000Hz)
    'Reads the frequency filter (Hz)            :INP:FILT:LPAS?
    'Sets the averaging: 1,2,3,4,5,6            :AVG                               (0 to 64 - This means 2^N where N is anything within 0-6)
    'Reads the averaging: 1,2,3,4,5,6           :AVG?
    'Select external shunt.                     :SHU:EXT
    'Select internal shunt.                     :SHU:INT
    'Check the shunt type.                      :SHU?
    'Enable signal blanking                     :BLK:ENB
    'Disable signal blanking                    :BLK:DIS
    'Query blanking status '0' - off, '1' - on  :BLK?

    'PM6000
    'Selects the channel for measurement        :INST:NSEL                 ('1','2' and '3' are lef to right analog cards, '4','5','6' are correesponding shunt cards)
    'Selects the low-pass filter in Hz          :INP:FILT:LPAS             ('1' - 10Mhz, '2' - 1Hz, '3' - 44Hz, '4' - 250Hz, '5' - 1000Hz) 
    'Reads the frequency filter (Hz)            :INP:FILT:LPAS?
    'query the PM6000 filter state              :INP:FILT:LPAS?
    'Sets the averaging: 1,2,3,4,...,64         :AVG:FIX 
    'Reads the averaging: 1,2,3,4,...,64        :AVG?
    'Turn the blanking circuitry on or off      :CFG 26,
    'Query the PM6000 blanking state            :CFG 26,

    '###########################################################################################################################
    '############################################################################################################################
    ''################################################# Open communication to COM PORT ###########################################
    '############################################################################################################################
    '# This function connects the PM1000+ to the specified COM PORT.
    '# Need to be either 'PM1000+' or 'PM6000' device.
    '# Error codes: 
    '#             1 = sucess, 
    '#             0 = failure
    '############################################################################################################################
    Public Function PM_Connection_Open(ByVal device As String, ByVal CommPortNum As String, ByVal BaudRate As Integer) As Integer
        'PM1000+
        If (device = "PM1000+") Then
            ' An already open port is not reused and returns 0, so PM_Connection_Close must run
            ' before reopening, even for a different port or baud rate.
            If comm.IsOpen = False Then
                ' Handshaking is always requested, so OpenPortRs232 sets RTS flow control. The
                ' Integer BaudRate passes into its String parameter by implicit conversion.
                ' Success is judged from comm.IsOpen afterwards, not from OpenPortRs232's return
                ' value.
                OpenPortRs232(CommPortNum, BaudRate, True)
                If comm.IsOpen = True Then
                    Return 1
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        End If
        'PM6000
        If (device = "PM6000") Then
            If comm.IsOpen = False Then
                OpenPortRs232(CommPortNum, BaudRate, True)
                If comm.IsOpen = True Then
                    ' Only the PM6000 gets a configuration command straight after opening, and its
                    ' reply is not read. Because TxRs232 waits on fLfRxd, this can add up to 10
                    ' seconds to the open.
                    TxRs232(device, cmd_PM6000_DisableEcho)
                    Return 1
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        End If
        ' Any device string other than the two recognised ones returns 0 without touching the
        ' port. The comparisons are case-sensitive.
        Return 0
    End Function
    '############################################################################################################################
    ''################################################# Close communication to COM PORT ##########################################
    '############################################################################################################################
    '# This function closes connection to the specified COM PORT.
    '# Need to be either 'PM1000+' or 'PM6000' device.
    '# Error codes: 
    '#             1 = sucess, 
    '#             0 = failure
    '############################################################################################################################
    Public Function PM_Connection_Close(ByVal device As String) As Integer
        'PM1000+
        If (device = "PM1000+") Then
            ' Returns 0 when the port was already closed, so a second close reports 0 even though
            ' the port ends up closed.
            If comm.IsOpen = True Then
                ClosePortRs232()
                If comm.IsOpen = False Then
                    Return 1
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        End If
        'PM6000
        If (device = "PM6000") Then
            If comm.IsOpen = True Then
                ClosePortRs232()
                If comm.IsOpen = False Then
                    Return 1
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        End If
        ' An unrecognised device string returns 0 and leaves the port as it was.
        Return 0
    End Function
    '############################################################################################################################
    ''###################################################### calibration date ####################################################
    '############################################################################################################################
    '# Queries the calibration date from the PM1000+
    '############################################################################################################################
    Public Function PM_Cal(ByVal Device As String) As String
        ' These are Object locals, so one variable can hold either the 0 placeholder for a missing
        ' reply or the date text. Concatenation later turns the 0 into "0".
        Dim CalDate As Object
        Dim CalDate_Shunt As Object
        Dim Result As String
        'PM1000+
        If (Device = "PM1000+") Then
            ' The PM1000+ answers with one line, which is returned exactly as read, with no prefix
            ' stripping.
            TxRs232(Device, cmd_PM1000_CalDate)
            Result = comm.ReadLine
            Return Result
            'PM6000+
        ElseIf Device = "PM6000" Then
            'Analog cards
            'Card 1
            TxRs232(Device, cmd_PM6000_CalDate & "1, A")  'Card 1
            ' The 200 ms pause after each card query gives the meter time to answer. ReadLine
            ' still waits up to the 5000 ms ReadTimeout set in OpenPortRs232 and throws
            ' TimeoutException if nothing arrives; nothing here catches it.
            Sleep(200)
            CalDate = comm.ReadLine
            ' A Nothing reply becomes 0. Otherwise the fixed text prefix and the trailing period
            ' with CR LF are removed, leaving only the date.
            If (CalDate = Nothing) Then
                CalDate = 0
            Else
                CalDate = Replace(CalDate, "MELLATO, Analogue card date adjusted: ", "")
                CalDate = Replace(CalDate, "." & vbCrLf, "")
            End If
            'Shunt cards
            'Card 1
            TxRs232(Device, cmd_PM6000_CalDate & "1, S")  'Card 4
            Sleep(200)
            ' The shunt card follows the same pattern but strips its own prefix. Each result is
            ' joined to the running text with ", ".
            CalDate_Shunt = comm.ReadLine
            If (CalDate_Shunt = Nothing) Then
                CalDate_Shunt = 0
            Else
                CalDate_Shunt = Replace(CalDate_Shunt, "MELLATO, Shunt date adjusted: ", "")
                CalDate_Shunt = Replace(CalDate_Shunt, "." & vbCrLf, "")
            End If
            'Full date displayed
            CalDate = CalDate & ", " & CalDate_Shunt
            'Card 2
            'Analog cards
            TxRs232(Device, cmd_PM6000_CalDate & "2, A")
            Sleep(200)
            CalDate_Shunt = comm.ReadLine
            If (CalDate_Shunt = Nothing) Then
                CalDate_Shunt = 0
            Else
                CalDate_Shunt = Replace(CalDate_Shunt, "MELLATO, Analogue card date adjusted: ", "")
                CalDate_Shunt = Replace(CalDate_Shunt, "." & vbCrLf, "")
            End If
            'Full date displayed
            CalDate = CalDate & ", " & CalDate_Shunt
            'Shunt cards
            'Card 2
            TxRs232(Device, cmd_PM6000_CalDate & "2, S")
            Sleep(200)
            CalDate_Shunt = comm.ReadLine
            If (CalDate_Shunt = Nothing) Then
                CalDate_Shunt = 0
            Else
                CalDate_Shunt = Replace(CalDate_Shunt, "MELLATO, Shunt date adjusted: ", "")
                CalDate_Shunt = Replace(CalDate_Shunt, "." & vbCrLf, "")
            End If
            'Full date displayed
            CalDate = CalDate & ", " & CalDate_Shunt
            'Card 3
            'Analog cards
            TxRs232(Device, cmd_PM6000_CalDate & "3, A")
            Sleep(200)
            CalDate_Shunt = comm.ReadLine
            If (CalDate_Shunt = Nothing) Then
                CalDate_Shunt = 0
            Else
                CalDate_Shunt = Replace(CalDate_Shunt, "MELLATO, Analogue card date adjusted: ", "")
                CalDate_Shunt = Replace(CalDate_Shunt, "." & vbCrLf, "")
            End If
            'Full date displayed
            CalDate = CalDate & ", " & CalDate_Shunt
            'Shunt cards
            'Card 3
            TxRs232(Device, cmd_PM6000_CalDate & "3, S")
            Sleep(200)
            CalDate_Shunt = comm.ReadLine
            If (CalDate_Shunt = Nothing) Then
                CalDate_Shunt = 0
            Else
                CalDate_Shunt = Replace(CalDate_Shunt, "MELLATO, Shunt date adjusted: ", "")
                CalDate_Shunt = Replace(CalDate_Shunt, "." & vbCrLf, "")
            End If
            'Full date displayed
            CalDate = CalDate & ", " & CalDate_Shunt
            'Card 4
            'Analog cards
            TxRs232(Device, cmd_PM6000_CalDate & "4, A")
            Sleep(200)
            CalDate_Shunt = comm.ReadLine
            If (CalDate_Shunt = Nothing) Then
                CalDate_Shunt = 0
            Else
                CalDate_Shunt = Replace(CalDate_Shunt, "MELLATO, Analogue card date adjusted: ", "")
                CalDate_Shunt = Replace(CalDate_Shunt, "." & vbCrLf, "")
            End If
            'Full date displayed
            CalDate = CalDate & ", " & CalDate_Shunt
            'Shunt cards
            'Card 4
            TxRs232(Device, cmd_PM6000_CalDate & "4, S")
            Sleep(200)
            CalDate_Shunt = comm.ReadLine
            If (CalDate_Shunt = Nothing) Then
                CalDate_Shunt = 0
            Else
                CalDate_Shunt = Replace(CalDate_Shunt, "MELLATO, Shunt date adjusted: ", "")
                CalDate_Shunt = Replace(CalDate_Shunt, "." & vbCrLf, "")
            End If
            'Full date displayed
            CalDate = CalDate & ", " & CalDate_Shunt
            'Card 5
            'Analog cards
            TxRs232(Device, cmd_PM6000_CalDate & "5, A")
            Sleep(200)
            CalDate_Shunt = comm.ReadLine
            If (CalDate_Shunt = Nothing) Then
                CalDate_Shunt = 0
            Else
                CalDate_Shunt = Replace(CalDate_Shunt, "MELLATO, Analogue card date adjusted: ", "")
                CalDate_Shunt = Replace(CalDate_Shunt, "." & vbCrLf, "")
            End If
            'Full date displayed
            CalDate = CalDate & ", " & CalDate_Shunt
            'Shunt cards
            'Card 5
            TxRs232(Device, cmd_PM6000_CalDate & "5, S")
            Sleep(200)
            CalDate_Shunt = comm.ReadLine
            If (CalDate_Shunt = Nothing) Then
                CalDate_Shunt = 0
            Else
                CalDate_Shunt = Replace(CalDate_Shunt, "MELLATO, Shunt date adjusted: ", "")
                CalDate_Shunt = Replace(CalDate_Shunt, "." & vbCrLf, "")
            End If
            'Full date displayed
            CalDate = CalDate & ", " & CalDate_Shunt
            'Card 6
            'Analog cards
            TxRs232(Device, cmd_PM6000_CalDate & "6, A")
            Sleep(200)
            CalDate_Shunt = comm.ReadLine
            If (CalDate_Shunt = Nothing) Then
                CalDate_Shunt = 0
            Else
                CalDate_Shunt = Replace(CalDate_Shunt, "MELLATO, Analogue card date adjusted: ", "")
                CalDate_Shunt = Replace(CalDate_Shunt, "." & vbCrLf, "")
            End If
            'Full date displayed
            CalDate = CalDate & ", " & CalDate_Shunt
            'Shunt cards
            TxRs232(Device, cmd_PM6000_CalDate & "6, S")
            Sleep(200)
            CalDate_Shunt = comm.ReadLine
            If (CalDate_Shunt = Nothing) Then
                CalDate_Shunt = 0
            Else
                CalDate_Shunt = Replace(CalDate_Shunt, "MELLATO, Shunt date adjusted: ", "")
                CalDate_Shunt = Replace(CalDate_Shunt, "." & vbCrLf, "")
            End If
            'Full date displayed
            CalDate = CalDate & ", " & CalDate_Shunt
            ' The result has twelve entries in the order card 1 analogue, card 1 shunt, card 2
            ' analogue, and so on up to card 6 shunt. Twelve queries with 200 ms pauses take at
            ' least 2.4 seconds. An unknown device falls through to Return 0, which the String
            ' return type turns into "0".
            Return CalDate
        End If
        'Invalid device, return 0
        Return 0
    End Function
    '################################## Query type of device connected ##########################################################
    Public Function PM_ID(ByVal device As String) As String
        ' resp builds up the final text, while resp1 holds each card reply as it is cleaned.
        Dim resp, resp1 As String
        'PM1000+
        If (device = "PM1000+") Then
            ' Only the PM1000+ path is guarded. Any exception while sending or reading shows a
            ' message box, and Exit Function then returns Nothing.
            Try
                TxRs232(device, cmd_PM1000_IDN)
                ' Line feeds are removed first, then the fixed maker/model prefix, then "Ver." is
                ' replaced by a space, leaving the version part of the identity.
                resp = Replace(comm.ReadLine(), vbLf, "")
                resp = Replace(resp, "Mellato,PM1000+,", "")
                resp = Replace(resp, "Ver.", " ")
                TxRs232(device, cmd_PM1000_HWVer)
                ' The hardware version and the calibration date are appended with ", " separators.
                ' The final text is identity, hardware version, calibration date; the last reply
                ' is added without any Replace.
                resp = Replace((resp + ", " + comm.ReadLine()), vbLf, "")
                TxRs232(device, cmd_PM1000_CalDate)
                resp = resp + ", " + comm.ReadLine()
                Return resp
            Catch ex As Exception
                MsgBox("Communication failure.  Please check all comms connections." & vbNewLine & "It may be necessary to cycle the PM1000+ power.", MsgBoxStyle.Information, "PM1000+ Communication Failure")
                Exit Function
            Finally

            End Try
            'PM6000
        ElseIf (device = "PM6000") Then
            ' This path has no Try, so a ReadLine timeout or a port error propagates to the
            ' caller.
            TxRs232(device, cmd_PM6000_IDN)
            Sleep(200)
            resp = comm.ReadLine()
            resp = Replace(resp, "MELLATO, PM6000,", "")
            ' Every lowercase "v" left in the reply is removed, not only one at the start.
            resp = Replace(resp, "v", "")
            resp = Replace(resp, vbCrLf, "")
            ' Each card adds "; " + identity + ", " + date. A missing identity becomes "0, 0" and
            ' a missing date "0". For example, identity "X, Y" with date "D" adds "; X, Y, D".
            TxRs232(device, cmd_PM6000_IDN2 & " 1, A")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0, 0"
            Else
                resp1 = Replace(resp1, "MELLATO, ANALOGUE CARD, ", "")
                resp1 = Replace(resp1, vbCrLf, "")
            End If
            resp = resp + "; " + resp1 + ", "
            TxRs232(device, cmd_PM6000_CalDate & "1, A")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0"
            Else
                resp1 = Replace(resp1, "MELLATO, Analogue card date adjusted: ", "")
                resp1 = Replace(resp1, "." & vbCrLf, "")
            End If
            resp = resp + resp1
            'shunt card one
            TxRs232(device, cmd_PM6000_IDN2 & " 1, S")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0, 0"
            Else
                resp1 = Replace(resp1, "MELLATO, SHUNT MODULE, ", "")
                resp1 = Replace(resp1, vbCrLf, "")
            End If
            resp = resp + "; " + resp1 + ", "
            TxRs232(device, cmd_PM6000_CalDate & "1, S")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0"
            Else
                resp1 = Replace(resp1, "MELLATO, Shunt date adjusted: ", "")
                resp1 = Replace(resp1, "." & vbCrLf, "")
            End If
            resp = resp + resp1
            'analog card two
            TxRs232(device, cmd_PM6000_IDN2 & " 2, A")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0, 0"
            Else
                resp1 = Replace(resp1, "MELLATO, ANALOGUE CARD, ", "")
                resp1 = Replace(resp1, vbCrLf, "")
            End If
            resp = resp + "; " + resp1 + ", "
            TxRs232(device, cmd_PM6000_CalDate & "2, A")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0"
            Else
                resp1 = Replace(resp1, "MELLATO, Analogue card date adjusted: ", "")
                resp1 = Replace(resp1, "." & vbCrLf, "")
            End If
            resp = resp + resp1
            'shunt card two
            TxRs232(device, cmd_PM6000_IDN2 & " 2, S")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0, 0"
            Else
                resp1 = Replace(resp1, "MELLATO, SHUNT MODULE, ", "")
                resp1 = Replace(resp1, vbCrLf, "")
            End If
            resp = resp + "; " + resp1 + ", "
            TxRs232(device, cmd_PM6000_CalDate & "2, S")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0"
            Else
                resp1 = Replace(resp1, "MELLATO, Shunt date adjusted: ", "")
                resp1 = Replace(resp1, "." & vbCrLf, "")
            End If
            resp = resp + resp1
            'analog card three
            TxRs232(device, cmd_PM6000_IDN2 & " 3, A")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0, 0"
            Else
                resp1 = Replace(resp1, "MELLATO, ANALOGUE CARD, ", "")
                resp1 = Replace(resp1, vbCrLf, "")
            End If
            resp = resp + "; " + resp1 + ", "
            TxRs232(device, cmd_PM6000_CalDate & "3, A")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0"
            Else
                resp1 = Replace(resp1, "MELLATO, Analogue card date adjusted: ", "")
                resp1 = Replace(resp1, "." & vbCrLf, "")
            End If
            resp = resp + resp1
            'shunt card three
            TxRs232(device, cmd_PM6000_IDN2 & " 3, S")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0, 0"
            Else
                resp1 = Replace(resp1, "MELLATO, SHUNT MODULE, ", "")
                resp1 = Replace(resp1, vbCrLf, "")
            End If
            resp = resp + "; " + resp1 + ", "
            TxRs232(device, cmd_PM6000_CalDate & "3, S")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0"
            Else
                resp1 = Replace(resp1, "MELLATO, Shunt date adjusted: ", "")
                resp1 = Replace(resp1, "." & vbCrLf, "")
            End If
            resp = resp + resp1
            'analog card four
            TxRs232(device, cmd_PM6000_IDN2 & " 4, A")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0, 0"
            Else
                resp1 = Replace(resp1, "MELLATO, ANALOGUE CARD, ", "")
                resp1 = Replace(resp1, vbCrLf, "")
            End If
            resp = resp + "; " + resp1 + ", "
            TxRs232(device, cmd_PM6000_CalDate & "4, A")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0"
            Else
                resp1 = Replace(resp1, "MELLATO, Analogue card date adjusted: ", "")
                resp1 = Replace(resp1, "." & vbCrLf, "")
            End If
            resp = resp + resp1
            'shunt card four
            TxRs232(device, cmd_PM6000_IDN2 & " 4, S")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0, 0"
            Else
                resp1 = Replace(resp1, "MELLATO, SHUNT MODULE, ", "")
                resp1 = Replace(resp1, vbCrLf, "")
            End If
            resp = resp + "; " + resp1 + ", "
            TxRs232(device, cmd_PM6000_CalDate & "4, S")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0"
            Else
                resp1 = Replace(resp1, "MELLATO, Shunt date adjusted: ", "")
                resp1 = Replace(resp1, "." & vbCrLf, "")
            End If
            resp = resp + resp1
            'analog card five
            TxRs232(device, cmd_PM6000_IDN2 & " 5, A")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0, 0"
            Else
                resp1 = Replace(resp1, "MELLATO, ANALOGUE CARD, ", "")
                resp1 = Replace(resp1, vbCrLf, "")
            End If
            resp = resp + "; " + resp1 + ", "
            TxRs232(device, cmd_PM6000_CalDate & "5, A")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0"
            Else
                resp1 = Replace(resp1, "MELLATO, Analogue card date adjusted: ", "")
                resp1 = Replace(resp1, "." & vbCrLf, "")
            End If
            resp = resp + resp1
            'shunt card five
            TxRs232(device, cmd_PM6000_IDN2 & " 5, S")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0, 0"
            Else
                resp1 = Replace(resp1, "MELLATO, SHUNT MODULE, ", "")
                resp1 = Replace(resp1, vbCrLf, "")
            End If
            resp = resp + "; " + resp1 + ", "
            TxRs232(device, cmd_PM6000_CalDate & "5, S")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0"
            Else
                resp1 = Replace(resp1, "MELLATO, Shunt date adjusted: ", "")
                resp1 = Replace(resp1, "." & vbCrLf, "")
            End If
            resp = resp + resp1
            'analog card six
            TxRs232(device, cmd_PM6000_IDN2 & " 6, A")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0, 0"
            Else
                resp1 = Replace(resp1, "MELLATO, ANALOGUE CARD, ", "")
                resp1 = Replace(resp1, vbCrLf, "")
            End If
            resp = resp + "; " + resp1 + ", "
            TxRs232(device, cmd_PM6000_CalDate & "6, A")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0"
            Else
                resp1 = Replace(resp1, "MELLATO, Analogue card date adjusted: ", "")
                resp1 = Replace(resp1, "." & vbCrLf, "")
            End If
            resp = resp + resp1
            'shunt card six
            TxRs232(device, cmd_PM6000_IDN2 & " 6, S")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0, 0"
            Else
                resp1 = Replace(resp1, "MELLATO, SHUNT MODULE, ", "")
                resp1 = Replace(resp1, vbCrLf, "")
            End If
            resp = resp + "; " + resp1 + ", "
            TxRs232(device, cmd_PM6000_CalDate & "6, S")
            Sleep(200)
            resp1 = comm.ReadLine()
            If (resp1 = Nothing) Then
                resp1 = "0"
            Else
                resp1 = Replace(resp1, "MELLATO, Shunt date adjusted: ", "")
                resp1 = Replace(resp1, "." & vbCrLf, "")
            End If
            resp = resp + resp1
            ' Firmware identity comes first, then analogue and shunt entries for cards 1 to 6.
            ' That is 25 queries with 200 ms pauses, so at least 5 seconds. An unknown device
            ' reaches Return 0, which yields "0".
            Return resp
        End If
        Return 0
    End Function
    '############################################################################################################################
    ''############################################################ Set Vrange ###################################################
    '############################################################################################################################
    '# Sets the Vrange range of the PM1000+/PM6000.
    '# Must equal either 900V, 200V, 25V and 5V
    '############################################################################################################################
    Public Function PM_Set_V_Range(ByVal Device As String, ByVal Range As Double, ByVal Group As Integer) As Integer
        ' v_range holds the meter's range code: a positive code for a fixed range, or -1 to
        ' request auto range.
        Dim v_range As Integer
        Dim Response As String
        ' Set only when the PM1000+ confirms auto range. It lets the final check pass even though
        ' the read-back is not a range code.
        Dim autoRange As Boolean = False
        'PM1000+
        If (Device = "PM1000+") Then
            'Condition to check for correct voltage input
            If (Device = "PM1000+") Then
                'Look up and configure correct voltage channel
                If (Range = 900.0) Then
                    ' Range must equal one of these volt values exactly, since this is Double
                    ' equality. For example, 215.0 maps to code 3 and sends ":RNG:VLT:FIX 3". A
                    ' value of 0 selects auto range; any other value returns 0 before anything is
                    ' sent.
                    v_range = 4
                ElseIf (Range = 215.0) Then
                    v_range = 3
                ElseIf (Range = 46.0) Then
                    v_range = 2
                ElseIf (Range = 10.0) Then
                    v_range = 1
                ElseIf (Range = 0) Then
                    v_range = -1
                Else
                    Return 0
                End If
                'Check if instrument is in Auto Range for Voltage, if so then don't try to set a range
                If (v_range = -1) Then   'Autorange ON
                    'Query the range selected
                    TxRs232(Device, cmd_PM1000_VRangeAuto)
                    ' After switching to auto range, the auto-range query is expected to answer 1.
                    ' The string reply is compared with 1 numerically, so a non-numeric reply
                    ' throws InvalidCastException.
                    TxRs232(Device, cmd_PM1000_AutoVRangeQuery)
                    Response = comm.ReadLine
                    If (Response = 1) Then
                        autoRange = True
                    End If
                Else
                    'If not then try to set a specific voltage range
                    TxRs232(Device, cmd_PM1000_VRangeFix & v_range)
                    ' A fixed range is followed by the range query, whose reply should be the same
                    ' code.
                    TxRs232(Device, cmd_PM1000_VRangeQuery)
                End If
                ' Succeeds when the read-back equals v_range or when auto range was already
                ' confirmed above.
                Response = comm.ReadLine
                If (Response = v_range Or autoRange) Then
                    Return 1
                Else
                    Return 0
                End If
            End If
        ElseIf (Device = "PM6000") Then
            'Select Group
            TxRs232(Device, cmd_PM6000_SelectGroup & Group)
            ' The group command just sent stays in effect even if Range is then rejected, because
            ' validation comes after it. The pause gives the meter time to switch group.
            Sleep(200)
            'Look up and configure correct voltage channel
            If (Range = 2000.0) Then
                ' The PM6000 uses codes 1 to 9 for 5 V up to 2000 V. For example, Range 50.0 gives
                ' code 4 and sends ":RNG:VLT:FIX 4".
                v_range = 9
            ElseIf (Range = 1000.0) Then
                v_range = 8
            ElseIf (Range = 500.0) Then
                v_range = 7
            ElseIf (Range = 200.0) Then
                v_range = 6
            ElseIf (Range = 100.0) Then
                v_range = 5
            ElseIf (Range = 50.0) Then
                v_range = 4
            ElseIf (Range = 20.0) Then
                v_range = 3
            ElseIf (Range = 10.0) Then
                v_range = 2
            ElseIf (Range = 5.0) Then
                v_range = 1
            ElseIf (Range) = 0 Then
                v_range = -1
            Else
                Return 0
            End If
            'Check if instrument is in Auto Range for Voltage, if so then don't try to set a range
            If (v_range = -1) Then
                ' In auto range the reply is compared as a string with "AUT" followed by CR LF.
                ' This path returns directly and never reaches the numeric check below.
                TxRs232(Device, cmd_PM6000_VRangeAuto)
                Sleep(200)
                TxRs232(Device, cmd_PM6000_VRangeQuery)
                Sleep(200)
                Response = comm.ReadLine
                If (Response = "AUT" & vbCrLf) Then
                    Return 1
                Else
                    Return 0
                End If
            Else
                TxRs232(Device, cmd_PM6000_VRangeFix & v_range)
                Sleep(200)
                TxRs232(Device, cmd_PM6000_VRangeQuery)
                Sleep(200)
            End If
            ' Reached only for fixed ranges. The reply is compared numerically, so a reply of "6"
            ' matches v_range 6.
            Response = comm.ReadLine
            If (Response = v_range) Then
                Return 1
            Else
                Return 0
            End If
        Else
            'Unknown Device
            Return 0
        End If
    End Function
    '############################################################################################################################
    ''############################################################ Set Arange ###################################################
    '############################################################################################################################
    '# Sets the Arange range of the PM1000+/PM6000.
    '# Must equal either 0.1, 0.4, 1.6 and 6, 0 (for autorange).
    '############################################################################################################################
    Public Function PM_Set_A_Range(ByVal Device As String, ByVal Range As Double, ByVal Group As Integer) As Integer
        ' a_range is 0 for PM1000+ auto range but -1 for PM6000 auto range, and the positive codes
        ' differ between the two models.
        Dim a_range As Integer
        Dim Response As String
        Dim autoRange As Boolean = False
        'PM1000+
        If (Device = "PM1000+") Then
            'Condition to check for correct current input
            If (Device = "PM1000+") Then
                'Look up and configure correct current channel
                If (Range = 100.0) Then
                    ' PM1000+ current codes run from 1 for 0.1 up to 6 for 100. Values such as 1.6
                    ' and 0.4 must match the Double literal exactly; for example, 6.25 sends
                    ' ":RNG:AMP:FIX 4".
                    a_range = 6
                ElseIf (Range = 25.0) Then
                    a_range = 5
                ElseIf (Range = 6.25) Then
                    a_range = 4
                ElseIf (Range = 1.6) Then
                    a_range = 3
                ElseIf (Range = 0.4) Then
                    a_range = 2
                ElseIf (Range = 0.1) Then
                    a_range = 1
                ElseIf (Range) = 0 Then
                    a_range = 0
                Else
                    Return 0
                End If
                'Check if instrument is in Auto Range for Current, if so then don't try to set a range
                If (a_range = 0) Then
                    ' Auto range is confirmed by the auto-range query answering 1, which sets
                    ' autoRange for the final check.
                    TxRs232(Device, cmd_PM1000_ARangeAuto)
                    TxRs232(Device, cmd_PM1000_AutoARangeQuery)
                    Response = comm.ReadLine
                    If (Response = 1) Then
                        autoRange = True
                    End If
                Else
                    TxRs232(Device, cmd_PM1000_ARangeFix & a_range)
                    TxRs232(Device, cmd_PM1000_ARangeQuery)
                End If
                Response = comm.ReadLine
                ' Succeeds when the range query reads back a_range or when auto range was
                ' confirmed. A non-numeric reply throws during the comparison.
                If (Response = a_range Or autoRange) Then
                    Return 1
                Else
                    Return 0
                End If
            End If
        ElseIf (Device = "PM6000") Then
            'Select Group
            TxRs232(Device, cmd_PM6000_SelectGroup & Group)
            ' As with voltage, the group is switched before Range is validated, so a rejected
            ' Range still leaves the new group selected.
            Sleep(200)
            'Look up and configure correct current channel
            If (Range = 250.0) Then
                ' PM6000 current codes run from 1 for 0.5 up to 9 for 250. For example, Range 2.5
                ' sends ":RNG:AMP:FIX 3".
                a_range = 9
            ElseIf (Range = 100.0) Then
                a_range = 8
            ElseIf (Range = 50) Then
                a_range = 7
            ElseIf (Range = 25.0) Then
                a_range = 6
            ElseIf (Range = 10.0) Then
                a_range = 5
            ElseIf (Range = 5.0) Then
                a_range = 4
            ElseIf (Range = 2.5) Then
                a_range = 3
            ElseIf (Range = 1.0) Then
                a_range = 2
            ElseIf (Range = 0.5) Then
                a_range = 1
            ElseIf (Range) = 0 Then
                a_range = -1
            Else
                Return 0
            End If
            'Check if instrument is in Auto Range for Current, if so then don't try to set a range
            If (a_range = -1) Then
                TxRs232(Device, cmd_PM6000_ARangeAuto)
                Sleep(200)
                'Query the range selected
                TxRs232(Device, cmd_PM6000_ARangeQuery)
                Sleep(200)
                Response = comm.ReadLine
                ' Auto range succeeds only on an exact string match with "AUT" plus CR LF, and
                ' returns without reaching the numeric check.
                If (Response = "AUT" & vbCrLf) Then
                    Return 1
                Else
                    Return 0
                End If
            Else
                TxRs232(Device, cmd_PM6000_ARangeFix & a_range)
                Sleep(200)
                'Query the range selected
                TxRs232(Device, cmd_PM6000_ARangeQuery)
                Sleep(200)
            End If
            ' Reached only for fixed ranges; the reply must convert to the same number as a_range.
            Response = comm.ReadLine
            If (Response = a_range) Then
                Return 1
            Else
                Return 0
            End If
        Else
            'Unknown Device
            Return 0
        End If
    End Function
    '############################################################################################################################
    ''############################################################ Reset ########################################################
    '############################################################################################################################
    '# Resets the PM1000+/PM6000 to its default frequency and filter conditions.
    '############################################################################################################################
    Public Function PM_Reset(ByVal Device As String) As Integer
        'PM1000+
        If (Device = "PM1000+") Then
            ' The reset is checked by selecting the Vrng result first, resetting, and then reading
            ' the result format. If the reply no longer mentions Vrng, the reset cleared the
            ' selection and 1 is returned.
            TxRs232(Device, cmd_PM1000_SelVrng)
            ' One-second pauses on both sides of the reset give the meter time to finish before
            ' the next command.
            Sleep(1000)
            TxRs232(Device, cmd_PM1000_Reset)
            Sleep(1000)
            TxRs232(Device, cmd_PM1000_FRF)
            Dim Response As String
            ' InStr returns 0 when the text is absent. The leading space only shifts a position
            ' that is found, so it does not change the zero test.
            Response = " " & comm.ReadLine
            Dim intCheck As Integer
            intCheck = InStr(Response, "Vrng")
            If (intCheck = 0) Then
                Return 1
            End If
        ElseIf (Device = "PM6000") Then
            ' The PM6000 check uses a Vpk selection on channel 1: clear, select channel, select
            ' Vpk, reset, then read the channel 1 format and look for "VPK".
            TxRs232(Device, cmd_PM6000_ClearSelection)
            TxRs232(Device, cmd_PM6000_SelChannel & 1)
            TxRs232(Device, cmd_PM6000_SelVpk)
            TxRs232(Device, cmd_PM6000_Reset)
            Sleep(1000)
            TxRs232(Device, cmd_PM6000_FRFch1)
            Sleep(200)
            Dim Response As String
            Response = " " & comm.ReadLine
            Dim intCheck As Integer
            intCheck = InStr(Response, "VPK")
            If (intCheck = 0) Then
                Return 1
            End If
        End If
        ' Also reached when the selection survived the reset, so 0 means either an unknown device
        ' or a reset that was not confirmed.
        Return 0
    End Function
    '############################################################################################################################
    ''############################################################ Filter #######################################################
    '############################################################################################################################
    '# Sets the filter of the PM1000+.
    '# This is usuaully done so setting the filter to 10 Hz.
    '# Filter must equal one of the following:
    '#             1. 10Mhz = 0.05%
    '#             2. 1Hz = 1%
    '#             3. 44Hz = 0.1%
    '#             4. 250Hz = 0.5%
    '#             5. 1000Hz = 2.0%
    '############################################################################################################################
    Public Function PM_Set_Filter(ByVal Device As String, ByVal FilterSet As Double, ByVal Group As Integer) As Integer
        ' setFilter takes the PM1000+ reply through implicit conversion to Integer. A non-numeric
        ' reply therefore throws before the comparison.
        Dim setFilter As Integer = -1
        Dim fltSetting As Double = -1
        'PM1000+
        If (Device = "PM1000+") Then
            ' FilterSet is a Double appended as text, so 3 sends ":INP:FILT:LPAS 3". Success means
            ' the query reads back the same number.
            TxRs232(Device, cmd_PM1000_SetFilter & FilterSet)
            TxRs232(Device, cmd_PM1000_FilterCheck)
            setFilter = comm.ReadLine
            If (FilterSet = setFilter) Then
                Return 1
            Else
                Return 0
            End If
            'PM6000
        ElseIf (Device = "PM6000") Then
            'Select Group
            TxRs232(Device, cmd_PM6000_SelectGroup & Group)
            Sleep(200)
            'A filter setting of 0 selects 10MHz (filter off)
            If (FilterSet = 0) Then
                ' For example, FilterSet 0 becomes 10000000 and sends ":INP:FILT:LPAS 10000000".
                ' The read-back must then parse to 10000000.
                FilterSet = 10000000
            End If
            TxRs232(Device, cmd_PM6000_SetFilter & FilterSet)
            Sleep(200)
            TxRs232(Device, cmd_PM6000_FilterCheck)
            Sleep(200)
            Dim fltString As String = comm.ReadLine
            ' The reply is cut at its first CR LF before CDbl. If no CR LF is present, InStr gives
            ' 0 and Left is called with -1, which throws ArgumentException.
            Dim fltStringPostion As Integer = InStr(fltString, vbCrLf)
            fltString = Left(fltString, fltStringPostion - 1)
            fltSetting = CDbl(fltString)
            If (FilterSet) = (fltSetting) Then
                Return 1
            Else
                Return 0
            End If
        End If
        ' An unrecognised device returns 0 without sending anything.
        Return 0
    End Function
    '############################################################################################################################
    ''############################################################ Averaging ####################################################
    '############################################################################################################################
    '# Sets the averaging of the PM6000.
    '# Must equal any values between 0 and 65 (as 2^N command is used).
    '############################################################################################################################
    Public Function PM_Set_Averaging(ByVal Device As String, ByVal AvgSet As Integer) As Integer
        ' The PM1000+ value is sent as given and confirmed by reading the averaging query back.
        ' The comparison is numeric after converting the reply to Integer.
        If (Device = "PM1000+") Then
            Dim setAvg As Integer = -1
            TxRs232(Device, cmd_PM1000_SetAveraging & AvgSet)
            TxRs232(Device, cmd_PM1000_AveragingCheck)
            setAvg = comm.ReadLine
            If (AvgSet = setAvg) Then
                Return 1
            Else
                Return 0
            End If
        ElseIf (Device = "PM6000") Then
            'The only numbers accepted are 2^N where N = 0,1,2,3...ect.
            If (AvgSet > 0 And AvgSet < 65) Then
                ' Values from 1 to 64 are sent with no read-back, so 1 only means TxRs232 managed
                ' to send. A value of 0, a negative value or anything above 64 returns 0 without
                ' sending.
                If (TxRs232(Device, cmd_PM6000_SetAveraging & AvgSet)) Then
                    Return 1
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        End If
        Return 0
    End Function
    '############################################################################################################################
    ''############################################################ Shunt ########################################################
    '############################################################################################################################
    '# Sets the shunt of the PM1000+ to internal or external.
    '# Shunt (0 for internal and 1 for external)
    '############################################################################################################################
    Public Function PM_Set_Shunt(ByVal Device As String, ByVal ShuSet As Integer) As Integer
        'PM1000+
        If (Device = "PM1000+") Then
            ' After each selection, the shunt query must read back the same number. Any other
            ' ShuSet falls through to Return 0 without sending anything.
            Dim setShunt As Integer = -1

            If (ShuSet = 0) Then
                TxRs232(Device, cmd_PM1000_InternalShunt)
                TxRs232(Device, cmd_PM1000_CheckShunt)
                setShunt = comm.ReadLine
                If (setShunt = ShuSet) Then
                    Return 1
                Else
                    Return 0
                End If
            ElseIf (ShuSet = 1) Then
                TxRs232(Device, cmd_PM1000_ExternalShunt)
                TxRs232(Device, cmd_PM1000_CheckShunt)
                setShunt = comm.ReadLine
                If (setShunt = ShuSet) Then
                    Return 1
                Else
                    Return 0
                End If
            End If
        Else
            Return 0
        End If
        Return 0
    End Function
    '############################################################################################################################
    ''############################################################ Blanking #####################################################
    '############################################################################################################################
    '# Sets the blanking function of the PM6000.
    '# Enable (1) or disable (0).
    '############################################################################################################################
    Public Function PM_Set_Blanking(ByVal Device As String, ByVal BlkSet As Integer) As Integer
        'PM1000+
        If (Device = "PM1000+") Then
            ' Blanking follows the same pattern as the shunt: send the command, then read the
            ' blanking query back and compare it with BlkSet. Other BlkSet values return 0 without
            ' sending.
            Dim setBlank As Integer = -1
            If (BlkSet = 0) Then
                TxRs232(Device, cmd_PM1000_DisableBlanking)
                TxRs232(Device, cmd_PM1000_QueryBlanking)
                setBlank = comm.ReadLine
                If (setBlank = BlkSet) Then
                    Return 1
                Else
                    Return 0
                End If
            ElseIf (BlkSet = 1) Then
                TxRs232(Device, cmd_PM1000_EnableBlanking)
                TxRs232(Device, cmd_PM1000_QueryBlanking)
                setBlank = comm.ReadLine
                If (setBlank = BlkSet) Then
                    Return 1
                Else
                    Return 0
                End If
            End If
            Return 0
            'PM6000
        ElseIf (Device = "PM6000") Then
            ' PM6000 blanking is set with the :CFG 26 commands and is never read back, so 1 only
            ' means the command was sent.
            If (BlkSet = 0) Then
                If (TxRs232(Device, cmd_PM6000_DisableBlanking)) Then
                    Return 1
                Else
                    Return 0
                End If
            ElseIf (BlkSet = 1) Then
                If (TxRs232(Device, cmd_PM6000_EnableBlanking)) Then
                    Return 1
                Else
                    Return 0
                End If
            End If
            'Blanking selection incorrect
            Return 0
        End If
        'Unknown device
        Return 0
    End Function
    '############################################################################################################################
    ''################################################ Read data from meter #####################################################
    '############################################################################################################################
    '# Reads the standard values Vrms, Arms, Watts, VA, Hz, VR...ect.
    '# Response displayed is: (Voltage measurement), (Current measurement), (Power measurement), (VA), (VAR), (Power Factor), 
    '# (frequency), (Vpk CF), (Apk CF), (V pkpk), (A pkpk), (total Vrms), (total Arms), (Total Watts) 
    '# Must not equal to 0 (error occured whilst reading)
    '############################################################################################################################
    Public Function PM_Read_Standard_Values(ByVal Device As String, ByVal Channel As Integer) As String
        Dim Resp As String = ""
        'PM1000+
        If (Device = "PM1000+") Then
            ' Clearing first means the FRD? reply covers only the nine quantities selected next.
            ' Channel plays no part on this path.
            TxRs232(Device, cmd_PM1000_ClearSelection)
            TxRs232(Device, cmd_PM1000_SelectVrms)
            TxRs232(Device, cmd_PM1000_SelectArms)
            TxRs232(Device, cmd_PM1000_SelectWatt)
            TxRs232(Device, cmd_PM1000_SelectVA)
            TxRs232(Device, cmd_PM1000_SelectVAr)
            TxRs232(Device, cmd_PM1000_SelectPF)
            TxRs232(Device, cmd_PM1000_SelectFrequency)
            TxRs232(Device, cmd_PM1000_SelectVcf)
            TxRs232(Device, cmd_PM1000_SelectAcf)
            TxRs232(Device, cmd_PM1000_FRD)
            ' The reply is returned as read, with no pause before ReadLine, so the wait relies on
            ' the port's ReadTimeout.
            Resp = comm.ReadLine
            Return Resp
        ElseIf (Device = "PM6000") Then
            Dim Resp_Val As String = ""
            ''Make sure all current selections are deselected
            TxRs232(Device, cmd_PM6000_ClearSelection)
            'Query selected channel
            TxRs232(Device, cmd_PM6000_SelChannel & Channel)
            'Send commands for specified channel to display: Vrms, Arms, Watts, VA, VAR, PF
            TxRs232(Device, cmd_PM6000_SelectVrms)
            TxRs232(Device, cmd_PM6000_SelectArms)
            TxRs232(Device, cmd_PM6000_SelectWatt)
            TxRs232(Device, cmd_PM6000_SelectVA)
            TxRs232(Device, cmd_PM6000_SelectVAr)
            TxRs232(Device, cmd_PM6000_SelectPF)
            TxRs232(Device, cmd_PM6000_SelectFrequency)
            TxRs232(Device, cmd_PM6000_SelectVcf)
            TxRs232(Device, cmd_PM6000_SelectAcf)
            'Query response from meter
            TxRs232(Device, cmd_PM6000_FRD)
            ' The 200 ms pause comes before the read, and CR LF is then removed from the reply.
            Sleep(200)
            Resp_Val = comm.ReadLine
            Resp_Val = Replace(Resp_Val, vbCrLf, "")
            Return Resp_Val
        End If
        ' An unknown device returns "0" through String conversion of 0.
        Return 0
    End Function
    '############################################################################################################################
    ''################################################## Harmonics ##############################################################
    '############################################################################################################################
    '# Reads the harmonic values Vrms, Arms for each individual harmonic up to a value of odd value of 15
    '# Response displayed is in the form (V1, A1, V3, A3, ... (V15, A15)
    '# Must NOT equal to 0 (error occured whilst reading)
    '############################################################################################################################
    Public Function PM_Read_Harmonics(ByVal Device As String, ByVal Channel As Integer) As String
        Dim Resp As String = ""
        Dim respString As String = ""
        'PM1000+
        If (Device = "PM1000+") Then
            ' Clears selections and switches to the Z14 display. Voltage and current harmonic
            ' ranges are set to 15, format to 0 and sequence to 1, then both harmonic sets are
            ' selected before the single FRD? read.
            TxRs232(Device, cmd_PM1000_ClearSelection)
            'Set up pm1000 to the correct harmonic protocol
            TxRs232(Device, cmd_PM1000_Show14)
            TxRs232(Device, cmd_PM1000_HmxVRange & "15")
            TxRs232(Device, cmd_PM1000_HmxARange & "15")
            TxRs232(Device, cmd_PM1000_HmxVFormat & "0")
            TxRs232(Device, cmd_PM1000_HmxAFormat & "0")
            TxRs232(Device, cmd_PM1000_HmxVSeq & "1")
            TxRs232(Device, cmd_PM1000_HmxASeq & "1")
            TxRs232(Device, cmd_PM1000_SelectVHmx)
            TxRs232(Device, cmd_PM1000_SelectAHmx)
            TxRs232(Device, cmd_PM1000_FRD)
            Resp = comm.ReadLine
            Return Resp
        ElseIf (Device = "PM6000") Then
            ' Channel serves as both the group number and the channel number. All configuration is
            ' sent before the trigger, and the block read for that channel comes last; for
            ' example, Channel 1 sends ":BRD:CH1?".
            TxRs232(Device, cmd_PM6000_SelectGroup & Channel)
            TxRs232(Device, cmd_PM6000_HmxOddMax & "15")
            TxRs232(Device, cmd_PM6000_ClearSelection)
            TxRs232(Device, cmd_PM6000_MultipleResults)
            TxRs232(Device, cmd_PM6000_SelChannel & Channel)
            TxRs232(Device, cmd_PM6000_HarmonicForAmp)
            TxRs232(Device, cmd_PM6000_SelectVHmx)
            TxRs232(Device, cmd_PM6000_SelectAHmx)
            TxRs232(Device, cmd_PM6000_Trigger)
            TxRs232(Device, cmd_PM6000_BRD & Channel & "?")
            ' Waits one second before reading, longer than for the other queries, then returns the
            ' harmonic block as read.
            Sleep(1000)
            Resp = comm.ReadLine
            Return Resp
        End If
        'Unknown device
        Return 0
    End Function
    '############################################################################################################################
    ''########################################### Writing Data to EEPROM ########################################################
    '############################################################################################################################
    '# Uploads 256 bytes of data to the meter.
    '# If less than 256 bytes then pads the rest with dummy data.
    '# Takes in the byte array and length of array before outputing string reply.
    '############################################################################################################################
    Public Function PM_Send_EEPROM_Block(ByVal Device As String, ByVal byteData As Byte(), ByVal intCount As Integer) As String
        ' strResp stays "No Reply" only if nothing overwrites it. Otherwise it holds the meter's
        ' reply line, or "Wrong Device!!" for other devices.
        Dim strResp As String
        Dim intDummyBytes, intCtr As Integer
        strResp = "No Reply"
        intDummyBytes = 0
        intCtr = 0
        If (Device = "PM1000+") Then
            'If count is less than 256 bytes then pad it by the necessary amount.
            If (intCount < 256) Then
                ' For example, intCount 200 gives 56 padding bytes of &H5E. TxRs232Data sends the
                ' whole byteData array regardless of intCount, so the total is 256 bytes only when
                ' byteData holds exactly intCount bytes.
                intDummyBytes = 256 - intCount
                Dim dummyByte(intDummyBytes - 1) As Byte
                For intCtr = 0 To intDummyBytes - 1
                    dummyByte(intCtr) = &H5EI
                Next

                'Write first part to EEPROM
                TxRs232(Device, cmd_PM1000_EepromData & "1")
                ' The data-mode command with argument 1 goes first. The 50 ms pause separates it
                ' from the binary stream that follows.
                Sleep(50)
                ' Data bytes and then padding bytes are streamed, each through TxRs232Data's
                ' 8-byte chunking. The single reply line is read only after both.
                TxRs232Data(Device, byteData)
                TxRs232Data(strDevice, dummyByte)
                strResp = comm.ReadLine
            Else
                'Write first part to EEPROM
                TxRs232(Device, cmd_PM1000_EepromData & "1")
                ' With 256 or more bytes no padding is added, and the whole array goes out in one
                ' TxRs232Data call.
                Sleep(10)
                TxRs232Data(Device, byteData)
                Sleep(50)
                strResp = comm.ReadLine
            End If
        Else
            ' Any other device gets a message box and the fixed reply text.
            MsgBox("The PM_Send_EEPROM_Block() function is only valid with the PM1000+.")
            strResp = "Wrong Device!!"
        End If
        Return strResp
    End Function
    '************************************ Set Address in PM1000+ metere EEPRO ***************************************************
    Public Function PM_SetEEPROMDestAddress(ByVal Device As String, ByVal intAddr As Integer) As Boolean
        Dim bolResp As Boolean = False
        ' Shows the requested address on the main form and repaints it before the send, so the
        ' label is current while TxRs232 blocks.
        frmMain.lblAddr.Text = intAddr.ToString
        frmMain.Refresh()

        If Device = "PM1000+" Then
            ' The address is sent as decimal text. The result only says whether TxRs232 sent it.
            bolResp = TxRs232(Device, cmd_PM1000_EepromDataAddr & intAddr.ToString)
        Else
            bolResp = False
        End If

        Return bolResp
    End Function

    '************************************ Write double to PM1000+ metere EEPRO **************************************************
    Public Function PM_FloatWritetoEEPROM(ByVal Device As String, ByVal intAddr As Integer, ByVal Data As Double) As Boolean
        Dim bolResp As Boolean = False

        If Device = "PM1000+" Then
            ' The address command goes first, and the value is written only if that send
            ' succeeded. There are 50 ms pauses on both sides of the write.
            bolResp = TxRs232(Device, cmd_PM1000_EepromDataAddr & intAddr.ToString)

            If bolResp Then
                Sleep(50)
                bolResp = TxRs232(Device, cmd_PM1000_EepromFloatWrite & Data.ToString)
                Sleep(50)
            End If
        Else
            bolResp = False
        End If

        Return bolResp
    End Function

    '************************************ Write uint16 to PM1000+ metere EEPRO **************************************************
    Public Function PM_Uint16WritetoEEPROM(ByVal Device As String, ByVal intAddr As Integer, ByVal uint16Data As UInt16) As Boolean
        Dim bolResp As Boolean = False

        If Device = "PM1000+" Then
            ' Same two-step pattern with a 100 ms pause between address and value, and no pause
            ' after the write.
            bolResp = TxRs232(Device, cmd_PM1000_EepromDataAddr & intAddr.ToString)

            If bolResp Then
                Sleep(100)
                bolResp = TxRs232(Device, cmd_PM1000_EepromUint16Write & uint16Data.ToString)
            End If
        Else
            bolResp = False
        End If

        Return bolResp
    End Function
    '************************************ Send command to turn remote mode off on device ****************************************
    Public Function PM_RemoteModeOff(ByVal Device As String) As Integer
        Dim bolResp As Boolean = False

        ' Always sends the PM1000+ remote-off text, but TxRs232 chooses the terminator by Device.
        ' An unrecognised Device makes TxRs232 return False, so this returns 0.
        bolResp = TxRs232(Device, cmd_PM1000_RemoteOff)
        If bolResp Then
            Return 1
        Else
            Return 0
        End If
    End Function

    '************************************ Function query EEPROM type on PM1000+ metere ******************************************
    Public Function PM_QueryEEPROMType(ByVal Device As String) As Integer
        Dim intResp As Integer
        Dim bolResp As Boolean = False

        Try
            ' Reads the value at the address in intLargeEepromFittedAddr. A reply of -1 gives 1
            ' and -21931 gives 2; any other integer gives -1, and a failed send gives 0.
            bolResp = TxRs232(Device, cmd_PM1000_EEPROMType & intLargeEepromFittedAddr)
            If bolResp Then
                ' The reply is converted to Integer implicitly, so a non-numeric reply or a read
                ' timeout throws and lands in the Catch.
                intResp = comm.ReadLine
                If intResp = -1 Then
                    Return 1
                Else
                    If intResp = -21931 Then
                        Return 2
                    Else
                        Return -1
                    End If
                End If
            Else
                MsgBox("Comm failure while verifying EEPROM size." & vbCrLf & "Error: Oscar 3 Juliette", MsgBoxStyle.OkOnly, "PM1000+ Language Loader Error")
                Return 0
            End If
        Catch Ex As Exception
            ' After the message the function falls off the end and returns the Integer default 0,
            ' the same as a failed send.
            MsgBox("Comm exception while verifying EEPROM size." & vbCrLf & "Error: Oscar 3 Kilo", MsgBoxStyle.OkOnly, "PM1000+ Language Loader Error")
        End Try

    End Function
    '************************************ SoftRESET PM100+ (soft reset needed after EEPROM write) *****************************
    Public Function PM_SoftRESET(ByVal Device As String) As Boolean
        Dim bolResp As Boolean

        If (Device = "PM1000+") Then
            Try
                ' bolResp stays False when TxRs232 throws, so the caller sees False after the
                ' message.
                bolResp = TxRs232(Device, cmd_PM1000_SoftRESET)
            Catch ex As Exception
                MsgBox("Comm exception while calling soft reset." & vbCrLf & "Error: Echo 6 Bravo", MsgBoxStyle.OkOnly, "PM1000+ Language Loader Error")
            End Try
            Return bolResp
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sends the Ethernet-disable command with the PM1000+ terminator. Returns TxRs232's result, or
    ''' False after a message if it throws.
    ''' </summary>
    Public Function PM1000_EthernetDisable() As Boolean
        Dim bolResp As Boolean

        Try
            bolResp = TxRs232("PM1000+", cmd_PM1000_EthernetDisable)
        Catch ex As Exception
            MsgBox("Comm exception while disabling ethernet." & vbCrLf & "Error: Echo 6 Victor", MsgBoxStyle.OkOnly, "PM1000+ Language Loader Error")
        End Try
        Return bolResp
    End Function

    ''' <summary>
    ''' Declared without a return type, so it returns an Object holding a UInt16. The result is 0
    ''' when the send fails or an exception occurs, such as a read timeout or a reply outside 0 to
    ''' 65535.
    ''' </summary>
    Public Function PM1000_EEPROM_Uint16_Read(ByVal address As Integer)
        Dim uint16Data As UInt16

        Try
            If TxRs232("PM1000+", cmd_PM1000_EepromUint16Read & address.ToString) Then
                uint16Data = comm.ReadLine
            End If
        Catch ex As Exception
            MsgBox("Comm exception while reading EEPROM." & vbCrLf & "Error: Echo 6 Baker", MsgBoxStyle.OkOnly, "PM1000+ Language Loader Error")
        End Try
        Return uint16Data
    End Function

    '#####################################################################################################################
    '*******************************  Open RS232 - Comms to metere   *****************************************************
    '#####################################################################################################################
    Public Function OpenPortRs232(ByVal strPort As String, ByVal sBaud As String, ByVal blnHandshaking As Boolean) As Boolean

        ' Defaults the result to False, so the early exit on error 8002 returns False.
        OpenPortRs232 = False

        comm.PortName = strPort
        If blnHandshaking Then
            ' Handshaking selects RTS flow control; without it, RTS is also forced off.
            comm.Handshake = IO.Ports.Handshake.RequestToSend
        Else
            comm.Handshake = IO.Ports.Handshake.None
            comm.RtsEnable = False
        End If

        ' sBaud is a String converted implicitly to the Integer BaudRate. Framing is fixed at 8
        ' data bits, no parity and one stop bit.
        comm.BaudRate = sBaud
        comm.DataBits = 8
        comm.Parity = IO.Ports.Parity.None

        comm.ReadBufferSize = 4096
        ' The 5000 ms ReadTimeout bounds every comm.ReadLine in this module, and the 1000 ms
        ' WriteTimeout bounds every write.
        comm.ReadTimeout = 5000
        comm.StopBits = IO.Ports.StopBits.One
        comm.WriteBufferSize = 2048
        comm.WriteTimeout = 1000
        ' DTR is raised on every open, whether or not handshaking was requested.
        comm.DtrEnable = True

        ' Only comm.Open runs under the handler. Error 8002 exits with False; any other error
        ' resumes at the next line, which turns error handling off and takes the result from
        ' comm.IsOpen, False when Open failed.
        On Error GoTo ErrHandler
        comm.Open()
        On Error GoTo 0

        OpenPortRs232 = comm.IsOpen

        Exit Function
ErrHandler:
        If Err.Number = 8002 Then
            Exit Function
        End If
        Resume Next

        Exit Function
    End Function
    '#####################################################################################################################
    '*******************************  close RS232/CLOSE COMMS TO METERE  *************************************************
    '#####################################################################################################################
    Public Sub ClosePortRs232()
        ' Closes only when the port is open, so a second call does nothing.
        If comm.IsOpen Then
            comm.Close()
        End If

    End Sub
    '#####################################################################################################################
    '*******************************     Send over RS232 to tweet h wave        *******************************************
    '#####################################################################################################################
    Public Function TxRs232(ByVal Device As String, ByVal sCmd As String, Optional ByVal fResponse As Boolean = True, Optional ByVal sText As String = "") As Boolean
        Dim CTS_counter As Integer
        Dim Tick1 As Long
        Dim CheckCmd As String
        ' The two device branches differ only in the terminator appended: line feed for PM1000+
        ' and CR LF for PM6000. Any other Device returns the default False without sending.
        If (Device = "PM1000+") Then
            TxRs232 = False
            'Check to see if terminator has been sent otherwise send terminator to the meter
            CheckCmd = Right(sCmd, 2)
            If (CheckCmd = vbCrLf) Then
                'Do nothing
            ElseIf (CheckCmd = "--") Then
                'Handle queries where terminator not required
                sCmd = Mid(sCmd, 1, Len(sCmd) - 2)
            Else
                sCmd = sCmd & vbLf
            End If

            ' fLfRxd is cleared before the port check, so it is False after this call even when
            ' the port is closed.
            fLfRxd = False
            If comm.IsOpen = False Then
                Exit Function
            End If
            CTS_counter = 0
            ' Busy-waits for CTS with a plain counter rather than a clock, so how long 250000
            ' iterations take depends on the machine. If CTS never asserts, nothing is written and
            ' False is returned.
            While Not comm.CtsHolding And CTS_counter < 250000
                CTS_counter = CTS_counter + 1
            End While
            If (CTS_counter >= 250000) Then
                Return False
            End If
            ' Write adds no terminator of its own, so the one appended above is the only one sent.
            comm.Write(sCmd)
            If fResponse Then
                ' sText is queued before the wait. If fLfRxd is still False after the wait, the
                ' newest entry is removed, leaving the collection as it was before this call.
                Tx_Response.Add(sText)
                Tick1 = GetTickCount()
                ' Polls for up to 10000 ms of tick time, pumping window messages through DoEvents
                ' so other handlers can run. The caller does not continue until fLfRxd is True or
                ' the time runs out.
                While Not fLfRxd And (Tick1 + 10000) > GetTickCount   'Wait up to 10 seconds
                    System.Windows.Forms.Application.DoEvents()
                End While
                If fLfRxd = False Then
                    If Tx_Response.Count > 0 Then
                        Tx_Response.Remove(Tx_Response.Count)  'Remove last added entry
                    End If
                End If
            End If
            ' Returns True once the command is written, whether or not fLfRxd became True in time.
            TxRs232 = True
        ElseIf (Device = "PM6000") Then
            TxRs232 = False
            'Check to see if terminator has been sent otherwise send terminator to the meter
            CheckCmd = Right(sCmd, 2)
            If (CheckCmd = vbCrLf) Then
                'Do nothing
            ElseIf (CheckCmd = "--") Then
                'Handle queries where terminator not required
                sCmd = Mid(sCmd, 1, Len(sCmd) - 2)
            Else
                ' PM6000 commands end with CR LF instead of a bare line feed. Otherwise this
                ' branch behaves exactly like the one above.
                sCmd = sCmd & vbCrLf
            End If

            fLfRxd = False
            If comm.IsOpen = False Then
                Exit Function
            End If
            CTS_counter = 0
            While Not comm.CtsHolding And CTS_counter < 250000
                CTS_counter = CTS_counter + 1
            End While
            If (CTS_counter >= 250000) Then
                Return False
            End If
            comm.Write(sCmd)
            If fResponse Then
                Tx_Response.Add(sText)
                Tick1 = GetTickCount()
                While Not fLfRxd And (Tick1 + 10000) > GetTickCount   'Wait up to 10 seconds
                    System.Windows.Forms.Application.DoEvents()
                End While
                If fLfRxd = False Then
                    If Tx_Response.Count > 0 Then
                        Tx_Response.Remove(Tx_Response.Count)  'Remove last added entry
                    End If
                End If
            End If
            TxRs232 = True
        End If
    End Function
    ''' <summary>
    ''' Streams raw bytes to a PM1000+ after the same CTS wait as TxRs232, then waits on fLfRxd in
    ''' the same way. Any other device returns the default False.
    ''' </summary>
    Public Function TxRs232Data(ByVal Device As String, ByVal bData As Byte(), Optional ByVal fResponse As Boolean = True, Optional ByVal sText As String = "") As Boolean
        If (Device = "PM1000+") Then

            Dim sLen, CTS_counter, count, intBlockSize As Integer
            Dim Tick1 As Long

            ' Eight-byte chunks with a 1 ms Sleep between them pace the transfer, so a 256-byte
            ' block goes out as 32 chunks.
            intBlockSize = 8

            TxRs232Data = False
            fLfRxd = False

            If comm.IsOpen = False Then
                Exit Function
            End If

            CTS_counter = 0
            While Not comm.CtsHolding And CTS_counter < 250000
                CTS_counter = CTS_counter + 1
            End While
            If (CTS_counter >= 250000) Then
                Return False
            End If
            sLen = bData.Length

            ' 256 is a multiple of 8, so every chunk is full. Other lengths end with a short final
            ' chunk; for example, 20 bytes go out as 8, 8 and 4.
            If sLen = 256 Then
                For count = 0 To sLen - 1 Step intBlockSize
                    comm.Write(bData, count, intBlockSize)
                    Sleep(1)
                Next count
            Else
                For count = 0 To sLen - 1 Step intBlockSize
                    If (sLen - count) < intBlockSize Then
                        comm.Write(bData, count, (sLen - count))
                    Else
                        comm.Write(bData, count, intBlockSize)
                    End If
                    Sleep(1)
                Next count
            End If

            ' A 10 ms pause after the last chunk, before the reply wait begins.
            Sleep(10)

            If fResponse Then
                Tx_Response.Add(sText)
                Tick1 = GetTickCount()
                While Not fLfRxd And (Tick1 + 10000) > GetTickCount   'Wait up to 10 seconds
                    System.Windows.Forms.Application.DoEvents()
                End While
                If fLfRxd = False Then
                    If Tx_Response.Count > 0 Then
                        Tx_Response.Remove(Tx_Response.Count)  'Remove last added entry
                    End If
                End If
            End If
            ' True means the bytes were written, not that a reply arrived.
            TxRs232Data = True

        End If
    End Function
End Module
