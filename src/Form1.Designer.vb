<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtHelpFile = New System.Windows.Forms.TextBox()
        Me.btnBrowseHelp = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtMenuTitlesFile = New System.Windows.Forms.TextBox()
        Me.btnBrowseMenuTitles = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtMenuLinesFile = New System.Windows.Forms.TextBox()
        Me.btnBrowseMenuLines = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtFontFile = New System.Windows.Forms.TextBox()
        Me.btnBrowseFont = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtOutputFile = New System.Windows.Forms.TextBox()
        Me.btnBrowseOutput = New System.Windows.Forms.Button()
        Me.btnBuild = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Help Text File (one help topic per line)"
        '
        'txtHelpFile
        '
        Me.txtHelpFile.Location = New System.Drawing.Point(12, 28)
        Me.txtHelpFile.Name = "txtHelpFile"
        Me.txtHelpFile.Size = New System.Drawing.Size(430, 20)
        Me.txtHelpFile.TabIndex = 1
        '
        'btnBrowseHelp
        '
        Me.btnBrowseHelp.Location = New System.Drawing.Point(448, 26)
        Me.btnBrowseHelp.Name = "btnBrowseHelp"
        Me.btnBrowseHelp.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseHelp.TabIndex = 2
        Me.btnBrowseHelp.Text = "Browse"
        Me.btnBrowseHelp.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Menu Titles Text File (one title per line)"
        '
        'txtMenuTitlesFile
        '
        Me.txtMenuTitlesFile.Location = New System.Drawing.Point(12, 73)
        Me.txtMenuTitlesFile.Name = "txtMenuTitlesFile"
        Me.txtMenuTitlesFile.Size = New System.Drawing.Size(430, 20)
        Me.txtMenuTitlesFile.TabIndex = 4
        '
        'btnBrowseMenuTitles
        '
        Me.btnBrowseMenuTitles.Location = New System.Drawing.Point(448, 71)
        Me.btnBrowseMenuTitles.Name = "btnBrowseMenuTitles"
        Me.btnBrowseMenuTitles.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseMenuTitles.TabIndex = 5
        Me.btnBrowseMenuTitles.Text = "Browse"
        Me.btnBrowseMenuTitles.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 102)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(200, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Menu Lines Text File (one menu line per line)"
        '
        'txtMenuLinesFile
        '
        Me.txtMenuLinesFile.Location = New System.Drawing.Point(12, 118)
        Me.txtMenuLinesFile.Name = "txtMenuLinesFile"
        Me.txtMenuLinesFile.Size = New System.Drawing.Size(430, 20)
        Me.txtMenuLinesFile.TabIndex = 7
        '
        'btnBrowseMenuLines
        '
        Me.btnBrowseMenuLines.Location = New System.Drawing.Point(448, 116)
        Me.btnBrowseMenuLines.Name = "btnBrowseMenuLines"
        Me.btnBrowseMenuLines.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseMenuLines.TabIndex = 8
        Me.btnBrowseMenuLines.Text = "Browse"
        Me.btnBrowseMenuLines.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 147)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(200, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Font File (binary)"
        '
        'txtFontFile
        '
        Me.txtFontFile.Location = New System.Drawing.Point(12, 163)
        Me.txtFontFile.Name = "txtFontFile"
        Me.txtFontFile.Size = New System.Drawing.Size(430, 20)
        Me.txtFontFile.TabIndex = 10
        '
        'btnBrowseFont
        '
        Me.btnBrowseFont.Location = New System.Drawing.Point(448, 161)
        Me.btnBrowseFont.Name = "btnBrowseFont"
        Me.btnBrowseFont.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseFont.TabIndex = 11
        Me.btnBrowseFont.Text = "Browse"
        Me.btnBrowseFont.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 192)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(200, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Language Pack File to Build"
        '
        'txtOutputFile
        '
        Me.txtOutputFile.Location = New System.Drawing.Point(12, 208)
        Me.txtOutputFile.Name = "txtOutputFile"
        Me.txtOutputFile.Size = New System.Drawing.Size(430, 20)
        Me.txtOutputFile.TabIndex = 13
        '
        'btnBrowseOutput
        '
        Me.btnBrowseOutput.Location = New System.Drawing.Point(448, 206)
        Me.btnBrowseOutput.Name = "btnBrowseOutput"
        Me.btnBrowseOutput.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseOutput.TabIndex = 14
        Me.btnBrowseOutput.Text = "Browse"
        Me.btnBrowseOutput.UseVisualStyleBackColor = True
        '
        'btnBuild
        '
        Me.btnBuild.Location = New System.Drawing.Point(12, 240)
        Me.btnBuild.Name = "btnBuild"
        Me.btnBuild.Size = New System.Drawing.Size(511, 30)
        Me.btnBuild.TabIndex = 15
        Me.btnBuild.Text = "Build"
        Me.btnBuild.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "Text Files|*.txt|All Files|*.*"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.Filter = "Text Files|*.txt|All Files|*.*"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(535, 282)
        Me.Controls.Add(Me.btnBuild)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtOutputFile)
        Me.Controls.Add(Me.btnBrowseOutput)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtFontFile)
        Me.Controls.Add(Me.btnBrowseFont)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtMenuLinesFile)
        Me.Controls.Add(Me.btnBrowseMenuLines)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtMenuTitlesFile)
        Me.Controls.Add(Me.btnBrowseMenuTitles)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtHelpFile)
        Me.Controls.Add(Me.btnBrowseHelp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "Build EEPROM Help File"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtHelpFile As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseHelp As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtMenuTitlesFile As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseMenuTitles As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtMenuLinesFile As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseMenuLines As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtFontFile As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseFont As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtOutputFile As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseOutput As System.Windows.Forms.Button
    Friend WithEvents btnBuild As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog

End Class
