''' <summary>
''' The mdlPublic rules the jobs rest on.
''' </summary>
Public Class MdlPublicTests

    <Fact>
    Public Sub StringToNumbersGivesOneByteACharacterFromStartAndAZeroAfter()
        ' With "AB", 2, 1 the characters fill indices 0 and 1 and a zero ends it; with "ABC", 3, 2
        ' index 0 stays zero, B and C fill 1 and 2, and a zero is index 3.
        Assert.Equal(New Byte() {65, 66, 0}, StringToNumbers("AB", 2, 1))
        Assert.Equal(New Byte() {0, 66, 67, 0}, StringToNumbers("ABC", 3, 2))
    End Sub

    <Fact>
    Public Sub WriteStringToBinFileStreamWritesTheCharactersAndAZero()
        Using msStream As New MemoryStream, binWrStream As New BinaryWriter(msStream)
            WriteStringToBinFileStream("Help", binWrStream)
            binWrStream.Flush()
            ' 'Help' gives its four ASCII codes and one zero byte, the layout CountStringBytes
            ' counts as Length + 1.
            Assert.Equal(New Byte() {72, 101, 108, 112, 0}, msStream.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ProgressBarValueKeepsToZeroTo100()
        ' Values above 100 become 100, below zero become 0, and values in range pass through
        ' unchanged.
        Assert.Equal({100.0, 0.0, 42.5}, {ProgressBarValue(150), ProgressBarValue(-5), ProgressBarValue(42.5)})
    End Sub

    <Fact>
    Public Sub ReadFileContentsToUShortArrayReadsLittleEndianWordsAndTwoZeroWordsAfter()
        Dim strFile As String = Path.Combine(NewTempFolder(), "font.bin")
        File.WriteAllBytes(strFile, {1, 2, 3, 4, 5, 6, 7, 8, 9, 10})
        ' Ten bytes give five little-endian words, &H0201 first, and the array is two zero words
        ' longer; Form1 writes only FileLen \ 2 words, so those zeros never reach a pack.
        Assert.Equal(New UInt16() {&H201, &H403, &H605, &H807, &HA09, 0, 0}, ReadFileContentsToUShortArray(strFile))
        'the file is let go once read
        File.Open(strFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
    End Sub

    <Fact>
    Public Sub ReadFileContentsToUShortArrayTellsOfAMissingFile()
        Using boxes As New MsgBoxCloser
            ReadFileContentsToUShortArray(Path.Combine(NewTempFolder(), "font.bin"))
            ' A missing file raises one box with this title instead of an exception leaving the
            ' call.
            Assert.Equal({"PM1000+ Language Loader | File Access Error"}, boxes.Titles())
        End Using
    End Sub
End Class
