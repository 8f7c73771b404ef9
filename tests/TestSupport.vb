''' <summary>
''' What the tests share: the program's default frmMain made afresh, a timer that closes the
''' program's message boxes and keeps their titles and texts, the meter stand-in, and packs built
''' through Form1.
''' </summary>
Module TestSupport
    Public Const strSettingsApp As String = "Mellato PM1000 EEPROM Load Software"
    Public Const strSettingsSection As String = "User Settings"
    Public ReadOnly strTestFolder As String = Path.GetDirectoryName(GetType(TestSupport).Assembly.Location)

    'Disposes the default frmMain so that the next use makes and loads a new one, as at a start.
    Public Function NewMainForm() As frmMain
        PM1k__EEPROM_Loader.My.MyProject.Forms.frmMain = Nothing
        Dim frm As frmMain = PM1k__EEPROM_Loader.My.MyProject.Forms.frmMain
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    Public Function NewTempFolder() As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(strFolder)
        Return strFolder
    End Function

    'The bytes WriteStringToBinFileStream writes for these lines: each line's characters and a zero.
    Public Function ZeroEndedBytes(ByVal strLines() As String) As Byte()
        Return strLines.SelectMany(Function(strLine) Text.Encoding.ASCII.GetBytes(strLine & Chr(0))).ToArray()
    End Function

    ''' <summary>
    ''' Builds a language pack with Form1 from sources written here; returns its path.
    ''' </summary>
    Public Function BuildPack(ByVal strHelpTopics() As String, ByVal strMenuTitles() As String, ByVal strMenuLines() As String, ByVal bytFont() As Byte) As String
        Dim strFolder As String = NewTempFolder()
        Dim frmBuild As Form1 = PM1k__EEPROM_Loader.My.MyProject.Forms.Form1
        frmBuild.Show()
        frmBuild.txtHelpFile.Text = Path.Combine(strFolder, "help.txt")
        frmBuild.txtMenuTitlesFile.Text = Path.Combine(strFolder, "titles.txt")
        frmBuild.txtMenuLinesFile.Text = Path.Combine(strFolder, "lines.txt")
        frmBuild.txtFontFile.Text = Path.Combine(strFolder, "font.bin")
        frmBuild.txtOutputFile.Text = Path.Combine(strFolder, "pack.txt")
        File.WriteAllLines(frmBuild.txtHelpFile.Text, strHelpTopics)
        File.WriteAllLines(frmBuild.txtMenuTitlesFile.Text, strMenuTitles)
        File.WriteAllLines(frmBuild.txtMenuLinesFile.Text, strMenuLines)
        File.WriteAllBytes(frmBuild.txtFontFile.Text, bytFont)
        Using boxes As New MsgBoxCloser
            frmBuild.btnBuild.PerformClick()
        End Using
        Assert.True(File.Exists(frmBuild.txtOutputFile.Text), "Form1 built no pack")
        Return frmBuild.txtOutputFile.Text
    End Function
End Module

''' <summary>
''' Closes every message box the program opens, keeping "title: text" of each.
''' </summary>
Class MsgBoxCloser
    Implements IDisposable

    Public ReadOnly strBoxes As New List(Of String)
    Private WithEvents tmrClose As New Timer With {.Interval = 100, .Enabled = True}

    Private Sub tmrClose_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrClose.Tick
        For Each frm As Form In Application.OpenForms
            If frm.GetType().Name = "MessageBoxForm" Then
                Dim fiText = frm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                strBoxes.Add(frm.Text & ": " & CStr(fiText.GetValue(frm)))
                frm.Close()
                Exit For
            End If
        Next
    End Sub

    Public Function Titles() As String()
        Return strBoxes.Select(Function(strBox) Split(strBox, ": ", 2)(0)).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        tmrClose.Dispose()
    End Sub
End Class

''' <summary>
''' The PM1000+ stand-in from stubs/, on a pseudo-terminal linked in a new folder, with SelPort
''' saved as that link; ending it closes the program's port.
''' </summary>
Class StandinMeter
    Implements IDisposable

    Public ReadOnly strLink As String
    Public ReadOnly strEEPROMFile As String
    Private ReadOnly prcMeter As Process

    Public Sub New(ByVal bytEEPROM() As Byte, ByVal ParamArray strOptions() As String)
        Dim strFolder As String = NewTempFolder()
        strLink = Path.Combine(strFolder, "ttyPM")
        strEEPROMFile = Path.Combine(strFolder, "eeprom.bin")
        If bytEEPROM IsNot Nothing Then File.WriteAllBytes(strEEPROMFile, bytEEPROM)
        prcMeter = Process.Start(New ProcessStartInfo("mono", String.Join(" ", {Path.Combine(strTestFolder, "MeterStandin.exe"), "--link", strLink, "--eeprom", strEEPROMFile}.Concat(strOptions))) With {.UseShellExecute = False})
        For i As Integer = 1 To 100
            If File.Exists(strLink) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.True(File.Exists(strLink), "the meter stand-in did not start")
        SaveSetting(strSettingsApp, strSettingsSection, "SelPort", strLink)
    End Sub

    Public Function EEPROM() As Byte()
        Return File.ReadAllBytes(strEEPROMFile)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ClosePortRs232()
        prcMeter.Kill()
        prcMeter.WaitForExit()
    End Sub
End Class
