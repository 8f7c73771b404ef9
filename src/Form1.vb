Imports System.IO

''' <summary>
''' Builds a language pack file from a help text file (one topic per line), menu titles and menu
''' lines text files (one entry per line) and a font file. The five sections are written in the
''' order and layout that frmMain.GetIndicesForInputFile and the send functions read: marker,
''' CrLf, count, data.
''' </summary>
Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub btnBrowseSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseHelp.Click, btnBrowseMenuTitles.Click, btnBrowseMenuLines.Click, btnBrowseFont.Click
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If sender Is btnBrowseHelp Then txtHelpFile.Text = OpenFileDialog1.FileName
            If sender Is btnBrowseMenuTitles Then txtMenuTitlesFile.Text = OpenFileDialog1.FileName
            If sender Is btnBrowseMenuLines Then txtMenuLinesFile.Text = OpenFileDialog1.FileName
            If sender Is btnBrowseFont Then txtFontFile.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub btnBrowseOutput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseOutput.Click
        If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            txtOutputFile.Text = SaveFileDialog1.FileName
        End If
    End Sub

    Private Sub btnBuild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuild.Click
        Dim strSources() As String = {txtHelpFile.Text, txtMenuTitlesFile.Text, txtMenuLinesFile.Text, txtFontFile.Text}
        Dim strSource As String
        Dim strHelpTopics() As String
        Dim strMenuTitles() As String
        Dim strMenuLines() As String
        Dim ushortFont() As UInt16
        Dim intFontWords As Integer
        Dim intHelpOffset As Integer = 0
        Dim i As Integer

        'every source must be an existing file and the output must name a file
        For Each strSource In strSources
            If File.Exists(strSource) = False Then
                MsgBox("Source file not found or does not exist." & vbNewLine & "Source file: " & strSource, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "PM1000+ Language Loader | File Error")
                Exit Sub
            End If
        Next
        If txtOutputFile.Text = "" Or Directory.Exists(txtOutputFile.Text) Then
            MsgBox("No language pack file named to build." & vbNewLine & "Output file: " & txtOutputFile.Text, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "PM1000+ Language Loader | File Error")
            Exit Sub
        End If

        Try
            strHelpTopics = File.ReadAllLines(txtHelpFile.Text)
            strMenuTitles = File.ReadAllLines(txtMenuTitlesFile.Text)
            strMenuLines = File.ReadAllLines(txtMenuLinesFile.Text)
            ushortFont = ReadFileContentsToUShortArray(txtFontFile.Text)
            intFontWords = FileLen(txtFontFile.Text) \ 2

            Using binWrStream As New BinaryWriter(File.Create(txtOutputFile.Text))
                'help contents: each topic as its characters and a zero byte
                binWrStream.Write(("Help Start" & vbCrLf).ToCharArray())
                binWrStream.Write(CLng(CountStringBytes(strHelpTopics)))
                WriteStringsToBinFileStream(strHelpTopics, binWrStream)

                'help index: the EEPROM address of each topic, the help being loaded from HelpBaseAddress
                binWrStream.Write(("Help Index Start" & vbCrLf).ToCharArray())
                binWrStream.Write(strHelpTopics.Length)
                For Each strSource In strHelpTopics
                    binWrStream.Write(CUShort(HelpBaseAddress + intHelpOffset))
                    intHelpOffset += strSource.Length + 1
                Next

                binWrStream.Write(("Menu Title Start" & vbCrLf).ToCharArray())
                binWrStream.Write(CountStringBytes(strMenuTitles))
                WriteStringsToBinFileStream(strMenuTitles, binWrStream)

                binWrStream.Write(("Menu Lines Start" & vbCrLf).ToCharArray())
                binWrStream.Write(CountStringBytes(strMenuLines))
                WriteStringsToBinFileStream(strMenuLines, binWrStream)

                'font: the whole words of the font file
                binWrStream.Write(("Font Start" & vbCrLf).ToCharArray())
                binWrStream.Write(CLng(intFontWords * 2))
                For i = 0 To intFontWords - 1
                    binWrStream.Write(ushortFont(i))
                Next
            End Using

            MsgBox("Language pack file built." & vbNewLine & "Output file: " & txtOutputFile.Text, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "PM1000+ Language Loader | Build EEPROM Help File")
        Catch ex As Exception
            MsgBox("Exception while building the language pack file." & vbCrLf & ex.ToString(), vbCritical, "PM1000+ Language Loader Error")
        End Try
    End Sub

    'Number of bytes WriteStringToBinFileStream writes for these strings (each string's characters and a zero byte).
    Private Function CountStringBytes(ByVal strLines() As String) As Integer
        Dim strLine As String
        Dim intCount As Integer = 0

        For Each strLine In strLines
            intCount += strLine.Length + 1
        Next
        Return intCount
    End Function

    Private Sub WriteStringsToBinFileStream(ByVal strLines() As String, ByVal binWrStream As BinaryWriter)
        Dim strLine As String

        For Each strLine In strLines
            WriteStringToBinFileStream(strLine, binWrStream)
        Next
    End Sub
End Class
