''' <summary>
''' Build EEPROM Help File: the passphrase, the pack Form1 writes as frmMain indexes it, and a
''' missing source.
''' </summary>
Public Class Form1Tests

    <Fact>
    Public Sub PassphraseShowsTheBuildButtonWhichOpensForm1()
        ' A freshly loaded frmMain keeps btnOpenFileBuild hidden, so the visibility change below
        ' can only come from the text typed into txtLangFile.
        Dim frm As frmMain = NewMainForm()
        Assert.False(frm.btnOpenFileBuild.Visible)

        ' Only setting this text is needed before the button shows; no other event or click takes
        ' place before the next assertion.
        frm.txtLangFile.Text = "^^~~MellatoPahokee"
        Assert.True(frm.btnOpenFileBuild.Visible)
        frm.btnOpenFileBuild.PerformClick()

        ' Single fails unless exactly one Form1 is open, so the click must open one Form1, visible
        ' and titled as checked next.
        Assert.True(Application.OpenForms.OfType(Of Form1)().Single().Visible)
        Assert.Equal("Build EEPROM Help File", Application.OpenForms.OfType(Of Form1)().Single().Text)
    End Sub

    <Fact>
    Public Sub BuiltPackIsIndexedByTheLoaderWithEverySection()
        Dim strHelpTopics() As String = {"Voltage range", "Current range", "Averaging"}
        Dim strMenuTitles() As String = {"Setup", "Display"}
        Dim strMenuLines() As String = {"Volts", "Amps", "Watts"}
        ' Seven font bytes, an odd count: Form1 writes only FileLen \ 2 = 3 whole words, so the
        ' last byte, &H99, must not appear in the pack.
        Dim bytFont() As Byte = {&H81, &H2, &HFF, &H7F, &HC3, &H10, &H99}
        Dim strPack As String = BuildPack(strHelpTopics, strMenuTitles, strMenuLines, bytFont)

        'the layout the loader reads: marker, CrLf, count (8 or 4 bytes), data
        Dim bytExpected As New List(Of Byte)
        Dim lngPointers As New List(Of Long)
        ' Each section is the ASCII marker with CrLf, then its count, then its data; the pointer
        ' kept is the offset of the count, just after the CrLf, which frmMain is expected to
        ' store.
        Dim AddSection = Sub(strMarker As String, bytCount() As Byte, bytData As IEnumerable(Of Byte))
                             bytExpected.AddRange(Text.Encoding.ASCII.GetBytes(strMarker & vbCrLf))
                             lngPointers.Add(bytExpected.Count)
                             bytExpected.AddRange(bytCount)
                             bytExpected.AddRange(bytData)
                         End Sub
        Dim bytHelp() As Byte = ZeroEndedBytes(strHelpTopics)
        ' The help count is a Long (8 bytes) of the byte total, 14 + 14 + 10 = 38 here; the index
        ' and menu counts are Integers (4 bytes).
        AddSection("Help Start", BitConverter.GetBytes(CLng(bytHelp.Length)), bytHelp)
        ' Index entries are little-endian UShorts taking HelpBaseAddress as &H4100: 'Voltage
        ' range' (13 characters and a zero) moves the next topic to &H410E, bytes 14 and &H41, and
        ' 'Current range' the third to &H411C, bytes 28 and &H41.
        Dim bytIndex() As Byte = {0, &H41, 14, &H41, 28, &H41}
        ' The index count is the number of topics, 3, not a byte count.
        AddSection("Help Index Start", BitConverter.GetBytes(3), bytIndex)
        AddSection("Menu Title Start", BitConverter.GetBytes(ZeroEndedBytes(strMenuTitles).Length), ZeroEndedBytes(strMenuTitles))
        AddSection("Menu Lines Start", BitConverter.GetBytes(ZeroEndedBytes(strMenuLines).Length), ZeroEndedBytes(strMenuLines))
        ' The font count is the Long byte count of whole words, 3 × 2 = 6, and only those six
        ' bytes follow.
        AddSection("Font Start", BitConverter.GetBytes(6L), bytFont.Take(6))
        Assert.Equal(bytExpected.ToArray(), File.ReadAllBytes(strPack))

        SaveSetting(strSettingsApp, strSettingsSection, "LangFilePath", strPack)
        ' LangFilePath is saved first so that the fresh form indexes this pack; the call must
        ' return 1 and leave the five pointers at the count offsets.
        Assert.Equal(1, NewMainForm().GetIndicesForInputFile())
        Assert.Equal(lngPointers.ToArray(), {longHelpContFilePtr, longHelpIndexFilePtr, longMenuTitlesFilePtr, longMenuLinesFilePtr, longFontFilePtr})
    End Sub

    <Fact>
    Public Sub MissingSourceIsReportedAndNothingIsWritten()
        Dim strFolder As String = NewTempFolder()
        Dim frmBuild As Form1 = PM1k__EEPROM_Loader.My.MyProject.Forms.Form1
        frmBuild.Show()
        For Each txtSource As TextBox In {frmBuild.txtHelpFile, frmBuild.txtMenuTitlesFile, frmBuild.txtMenuLinesFile}
            txtSource.Text = Path.Combine(strFolder, txtSource.Name)
            ' The three text sources exist with one line each, so only the missing font file can
            ' stop the build.
            File.WriteAllText(txtSource.Text, "Line" & vbCrLf)
        Next
        frmBuild.txtFontFile.Text = Path.Combine(strFolder, "no such font.bin")
        frmBuild.txtOutputFile.Text = Path.Combine(strFolder, "pack.txt")

        ' MsgBoxCloser closes the modal box the click raises, which lets PerformClick return;
        ' Titles gives one entry per box.
        Using boxes As New MsgBoxCloser
            frmBuild.btnBuild.PerformClick()
            Assert.Equal({"PM1000+ Language Loader | File Error"}, boxes.Titles())
        End Using
        ' The source check runs before File.Create, so no output file may exist afterwards.
        Assert.False(File.Exists(frmBuild.txtOutputFile.Text))
    End Sub
End Class
