Module mdlPublic
    'Version/program details constants
    Public Const HelpBaseAddress As Integer = &H4100  'Address within devices EEPROM from which all Help details can be found (MUST match Device firmware setting).

    'Holds various addresses
    Public intEngIndexStartAddress As Integer
    Public intForHelpContentStart As Integer
    Public intForIndexStartAddress As Integer
    Public intMenuTitleStartAddress As Integer
    Public intMenuContentStartAddress As Integer
    Public intMenuTitleIndexStartAddr As Integer
    Public intMenuContentIndexStartAddress As Integer
    Public intFontStartAddress As Integer
    Public intForFontCharIndexStartAddress As Integer
    Public intForFontCharPtrArrayAddress As Integer
    Public intForFontRecAddress As Integer

    'Error checking constants
    Public Const EEPROM_Prog_Flag As Integer = &HAA55  'If the word stored at address &H00 = this code, then the module is programmed.
    Public Const EEPROM_Not_Prog_Flag As Integer = &HFFFF  'If the word stored at address &H00 = this code, then the module is not programmed.
    Public Const intEndOfFile As Integer = &HF1 'If we come across data with this byte value at the end of the file, then we know we have reached the end of the data file.
    Public Const intEndOfMenuTitles As Integer = &H24 'If we come across data with this byte value at the end of the file, then we know we have reached the end of the data file.
    Public Const intEndOfMenuLines As Integer = &H23 'If we come across data with this byte value at the end of the file, then we know we have reached the end of the data file.

    'File Address Pointers
    Public longHelpContFilePtr As Long
    Public longHelpIndexFilePtr As Long
    Public longForHelpContFilePtr As Long
    Public longForHelpIndexFilePtr As Long
    Public longMenuTitlesFilePtr As Long
    Public longMenuLinesFilePtr As Long
    Public longFontFilePtr As Long
    Public longForFontCharIndexFilePtr As Long
    Public longForFontCharPtrArrayFilePtr As Long
    Public longForFontRecordFilePtr As Long

    Public strSoftwareVersion As String = "v1.00"   'Modify this string to change the versioning that appears in the settings dialog.
    Public strDevice As String = "PM1000+"  'This is the wording used when notifying the user of engineering mode details and when reporting errors.
    Public strErrorCode As String = "Lima 4 Mike"   'Appears in the title bar of any error dialogs. Used to help technicians.

    'Header addresses within the EEPROM
    Public intLargeEepromFittedAddr As Integer = &H4000
    Public intHelpLengthAddr As Integer = &H4004
    Public intHelpStartPtrAddr As Integer = &H4008
    Public intForHelpLengthAddr As Integer = &H400C
    Public intForHelpStartPtrAddr As Integer = &H4010
    ''' <summary>
    ''' The language title spans &amp;H4014 up to &amp;H403C, which is 40 bytes. Every other header
    ''' entry is 4 bytes apart.
    ''' </summary>
    Public intLanguageTitleAddr As Integer = &H4014
    Public intMenuTitleLengthAddr As Integer = &H403C
    Public intMenuTitlePtrAddr As Integer = &H4040
    Public intMenuContentLengthAddr As Integer = &H4044
    Public intMenuContentPtrAddr As Integer = &H4048
    Public intHelpIndexLengthAddr As Integer = &H404C
    Public intHelpIndexStartPtrAddr As Integer = &H4050
    Public intForIndexLengthAddr As Integer = &H4054
    Public intForIndexStartPtrAddr As Integer = &H4058
    Public intForMenuNamesIndexLengthAddr As Integer = &H405C
    Public intForMenuNamesIndexPtrAddr As Integer = &H4060
    Public intForMenuContIndexLengthAddr As Integer = &H4064
    Public intForMenuContIndexPtrAddr As Integer = &H4068
    Public intFontLengthAddr As Integer = &H406C
    Public intFontStartAddr As Integer = &H4070
    Public intForFontCharIndexLengthAddr As Integer = &H4074
    Public intForFontCharIndexStartAddr As Integer = &H4078
    Public intForFontCharPtrLengthAddr As Integer = &H407C
    Public intForFontCharPtrStartAddr As Integer = &H4080
    Public intForFontRecLengthAddr As Integer = &H4084
    Public intForFontRecStartAddr As Integer = &H4088

    ''' <summary>
    ''' UInt16 limits the count to 65535 bytes.
    ''' </summary>
    Public Uint_HelpByteCount As UInt16 = 0   'Stores the number of bytes in the help file encoded into the EEPROM, minus this language name.
    Public Uint_ForeignHelpByteCount As UInt16 = 0   'Stores the number of bytes in the foreign language help file encoded into the EEPROM, minus this language name.

    ''' <summary>
    ''' Programming starts at HelpBaseAddress, just past the header table that ends at &amp;H408B.
    ''' </summary>
    Public intCurrentEEPROMAddress As Integer = HelpBaseAddress   'Keeps track of current programming address as programming takes place. This is the address within the EEPROM which we will next attempt to store a byte to.
    Public intPageCount As Integer = 0  'Keeps track of EEPROM pages written to.
    Public boolASCII As Boolean = True   'Setting for ascii or utf-8 conversion.

    'Function used to replace a string's individual characters from the string "From" (i.e. remove all occurances of any characters in the string "What")
    Public Function StripOut(ByVal From As String, ByVal What As String) As String
        Dim i As Integer 'Loop counter
        Dim DoWhat As String

        DoWhat = From

        ' Each character of What is removed wherever it occurs. An empty What returns From as
        ' given.
        For i = 1 To Len(What)
            DoWhat = Replace(DoWhat, Mid(What, i, 1), "")
        Next i

        StripOut = DoWhat

    End Function

    'Takes a specified amount of characters from a specified position in a string, and places them in a byte array.
    Public Function StringToNumbers(ByVal strA As String, ByVal intCount As Integer, ByVal intStart As Integer) As Byte()

        ' Upper bound intCount gives intCount+1 bytes, so the last byte is always zero.
        Dim bytTemp(intCount) As Byte
        Dim i As Integer

        ' i is the absolute position in the string, so bytes before intStart-1 are left at zero.
        ' Mid is 1-based, hence i+1. For "AB" with count 2 and start 1, the result is {65, 66, 0}.
        For i = (intStart - 1) To (intCount - 1)
            bytTemp(i) = CByte(Asc(Mid(strA, (i + 1), 1)))
        Next i

        Return bytTemp
    End Function

    'Takes a string and inserts it into a memory stream.
    Public Sub WriteStringToBinFileStream(ByVal strToWrite As String, ByVal binWrStream As System.IO.BinaryWriter)
        Dim bytPaddedBuffer(strToWrite.Length + 1) As Byte
        'Copies escape-sequence stripped, full length string.

        bytPaddedBuffer = StringToNumbers(strToWrite, strToWrite.Length, 1)

        ' One more byte than the string length is written, ending in zero. "Help" writes 5 bytes.
        binWrStream.Write(bytPaddedBuffer)
    End Sub

    'Updates a progress bar to a specified value proportional to the percentage passed through the function.
    'Returns the same percentage but as a value usable by a progress bar (i.e from 0-Length of progress bar).
    Public Function ProgressBarValue(ByVal dblA As Double) As Double
        If dblA > 100 Then
            dblA = 100
        End If

        ' NaN fails both comparisons and is returned unchanged.
        If dblA < 0 Then
            dblA = 0
        End If

        Return dblA
    End Function

    Public Function ReadFileContentsToUShortArray(ByVal FilePath As String) As System.Array
        Dim intLoopCount As Integer = 0
        Dim lngFileSize As Long = GetFileSize(FilePath)
        ' VB array bounds are inclusive, so this holds about size/2+2 words. A 10-byte file gives
        ' upper bound 6 (seven words), of which only 0 to 4 get filled. The words past the data
        ' stay zero.
        Dim ushortFileContents(CInt(lngFileSize / 2 + 1)) As UInt16
        Dim BinaryFileReader As System.IO.BinaryReader
        Try
            ' FileMode.Open raises FileNotFoundException when the file is missing, which is caught
            ' below.
            BinaryFileReader = New System.IO.BinaryReader(System.IO.File.Open(FilePath, System.IO.FileMode.Open, IO.FileAccess.Read))
            'Read
            For intLoopCount = 0 To CInt(lngFileSize \ 2) - 1
                ' BinaryReader reads little-endian, so the first byte of each pair becomes the low
                ' byte of the word.
                ushortFileContents(intLoopCount) = BinaryFileReader.ReadUInt16
            Next
        Catch fnf As System.IO.FileNotFoundException
            MsgBox("Source file not found or does not exist." & vbNewLine & "Source file: " & FilePath, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "PM1000+ Language Loader | File Access Error")
        Catch exc As Exception
            MsgBox("Unknown exception during file read attempt." & vbNewLine & exc.ToString, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "PM1000+ Language Loader | File Access Error")
        Finally
            If BinaryFileReader IsNot Nothing Then BinaryFileReader.Close()
        End Try
        ' If the read fails, the words already read are returned and the rest stay zero. The
        ' caller gets no other sign of the failure.
        Return ushortFileContents
    End Function

    'Returns size of any file found on the file system...Size returned in bytes.
    Private Function GetFileSize(ByVal MyFilePath As String) As Long

        Dim fleSpecifiedFile As System.IO.FileInfo
        fleSpecifiedFile = New System.IO.FileInfo(MyFilePath)
        ' A missing file counts as empty, so that the reader's open reports it.
        If fleSpecifiedFile.Exists = False Then Return 0

        Return fleSpecifiedFile.Length

    End Function

End Module
