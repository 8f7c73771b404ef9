''' <summary>
''' The start, the saved settings, File > Exit and Help > About.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub ExeStartsWithItsWindowAndFileExitEndsIt()
        'no window of this test run may carry the title
        PM1k__EEPROM_Loader.My.MyProject.Forms.frmMain = Nothing
        ' This is a regular expression for xdotool's --name: the + and | are escaped and the
        ' anchors make it match the whole title.
        Dim strTitle As String = "^PM1000\+ Language Loader \| VPN: 28-322 v1\.00$"
        ' The exe runs under mono as its own process, so only the real window and menu can end it.
        Using prcLoader As Process = Process.Start(New ProcessStartInfo("mono", Path.Combine(strTestFolder, "PM1kEEPROMLoader.exe")) With {.UseShellExecute = False})
            ' With --sync xdotool waits until a visible window matches and prints its id; an empty
            ' answer means no window came up.
            Dim strWindow As String = RunXdotool("search --sync --onlyvisible --name """ & strTitle & """").Trim()
            Assert.NotEqual("", strWindow)
            ' The pause lets the window finish drawing before the clicks, which use coordinates
            ' within it.
            Threading.Thread.Sleep(1000)
            'File, then Exit just below it
            RunXdotool("mousemove --window " & strWindow & " 18 12 click 1")
            Threading.Thread.Sleep(1000)
            ' A second pause comes first so that the opened File menu is drawn before Exit is
            ' clicked.
            RunXdotool("mousemove --window " & strWindow & " 30 36 click 1")
            ' Ten seconds are allowed for the process to end; the assertion fails otherwise.
            Assert.True(prcLoader.WaitForExit(10000), "File > Exit did not end the program")
        End Using
    End Sub

    Private Function RunXdotool(ByVal strArguments As String) As String
        ' timeout bounds each xdotool run to 30 s so a --sync search cannot hang the test, and its
        ' output is read to the end before waiting.
        Using prcXdotool As Process = Process.Start(New ProcessStartInfo("timeout", "30 xdotool " & strArguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim strOutput As String = prcXdotool.StandardOutput.ReadToEnd()
            prcXdotool.WaitForExit()
            Return strOutput
        End Using
    End Function

    <Fact>
    Public Sub StartShowsTheSavedPortBaudRateAndFile()
        ' The settings are saved before NewMainForm so that its load reads them.
        SaveSetting(strSettingsApp, strSettingsSection, "SelPort", "/dev/ttyS3")
        SaveSetting(strSettingsApp, strSettingsSection, "BaudRate", "9600")
        SaveSetting(strSettingsApp, strSettingsSection, "LangFilePath", "/tmp/french.txt")

        Dim frm As frmMain = NewMainForm()

        Assert.Equal("/dev/ttyS3", frm.cmboboxPortSelect.Text)
        Assert.True(frm.radbtn9600.Checked)
        Assert.False(frm.radbtn19200.Checked)
        Assert.Equal("/tmp/french.txt", frm.txtLangFile.Text)
        ' Loading the form must not overwrite the saved baud rate.
        Assert.Equal("9600", GetSetting(strSettingsApp, strSettingsSection, "BaudRate", ""))
    End Sub

    <Fact>
    Public Sub ChoosingBaudRatePortAndFileSavesThem()
        Dim frm As frmMain = NewMainForm()

        frm.radbtn38400.Checked = True
        ' The port is added first, since the list filled at load may not hold it.
        frm.cmboboxPortSelect.Items.Add("/dev/ttyUSB7")
        frm.cmboboxPortSelect.SelectedItem = "/dev/ttyUSB7"
        frm.txtLangFile.Text = "/tmp/german.txt"

        ' Each choice is saved as it is made, with no further step needed.
        Assert.Equal("38400", GetSetting(strSettingsApp, strSettingsSection, "BaudRate", ""))
        Assert.Equal("/dev/ttyUSB7", GetSetting(strSettingsApp, strSettingsSection, "SelPort", ""))
        Assert.Equal("/tmp/german.txt", GetSetting(strSettingsApp, strSettingsSection, "LangFilePath", ""))
    End Sub

    <Fact>
    Public Sub HelpAboutShowsTheVersion()
        Dim frm As frmMain = NewMainForm()

        frm.AboutToolStripMenuItem.PerformClick()

        Dim frmAbout As formAbout = Application.OpenForms.OfType(Of formAbout)().Single()
        Assert.True(frmAbout.Visible)
        Assert.Contains("v1.00", frmAbout.lblVersion.Text)
        ' OK closes formAbout, so it is no longer visible.
        frmAbout.btnOK.PerformClick()
        Assert.False(frmAbout.Visible)
    End Sub
End Class
