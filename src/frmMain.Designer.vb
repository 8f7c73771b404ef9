<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnBrowse3 = New System.Windows.Forms.Button()
        Me.txtLangFile = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnSendEEPROM = New System.Windows.Forms.Button()
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog()
        Me.btnOpenFileBuild = New System.Windows.Forms.Button()
        Me.radbtn9600 = New System.Windows.Forms.RadioButton()
        Me.radbtn19200 = New System.Windows.Forms.RadioButton()
        Me.radbtn38400 = New System.Windows.Forms.RadioButton()
        Me.grpboxBaudRate = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmboboxPortSelect = New System.Windows.Forms.ComboBox()
        Me.grpboxCommSetup = New System.Windows.Forms.GroupBox()
        Me.btnCommTest = New System.Windows.Forms.Button()
        Me.grpboxSendEEPROMFile = New System.Windows.Forms.GroupBox()
        Me.lblAddr = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblOverallProgress = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.lblLoading = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblPageProgress = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtboxHWVer = New System.Windows.Forms.TextBox()
        Me.txtboxFWVer = New System.Windows.Forms.TextBox()
        Me.txtboxSerNum = New System.Windows.Forms.TextBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnLoadDef = New System.Windows.Forms.Button()
        Me.grpboxBaudRate.SuspendLayout()
        Me.grpboxCommSetup.SuspendLayout()
        Me.grpboxSendEEPROMFile.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnBrowse3
        '
        Me.btnBrowse3.Location = New System.Drawing.Point(460, 66)
        Me.btnBrowse3.Name = "btnBrowse3"
        Me.btnBrowse3.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowse3.TabIndex = 20
        Me.btnBrowse3.Text = "Browse"
        Me.btnBrowse3.UseVisualStyleBackColor = True
        '
        'txtLangFile
        '
        Me.txtLangFile.Location = New System.Drawing.Point(6, 40)
        Me.txtLangFile.Name = "txtLangFile"
        Me.txtLangFile.Size = New System.Drawing.Size(529, 20)
        Me.txtLangFile.TabIndex = 19
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(184, 13)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Select PM1000+ Language Pack File"
        '
        'btnSendEEPROM
        '
        Me.btnSendEEPROM.BackColor = System.Drawing.Color.LimeGreen
        Me.btnSendEEPROM.FlatAppearance.BorderColor = System.Drawing.Color.Green
        Me.btnSendEEPROM.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSendEEPROM.Location = New System.Drawing.Point(6, 209)
        Me.btnSendEEPROM.Name = "btnSendEEPROM"
        Me.btnSendEEPROM.Size = New System.Drawing.Size(529, 46)
        Me.btnSendEEPROM.TabIndex = 17
        Me.btnSendEEPROM.Text = "Press to Send Language Pack"
        Me.btnSendEEPROM.UseVisualStyleBackColor = False
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.FileName = "*.txt"
        Me.OpenFileDialog2.Filter = "Text Files|*.txt|All Files|*.*"
        '
        'btnOpenFileBuild
        '
        Me.btnOpenFileBuild.Location = New System.Drawing.Point(412, 171)
        Me.btnOpenFileBuild.Name = "btnOpenFileBuild"
        Me.btnOpenFileBuild.Size = New System.Drawing.Size(135, 23)
        Me.btnOpenFileBuild.TabIndex = 21
        Me.btnOpenFileBuild.Text = "Build EEPROM Help File"
        Me.btnOpenFileBuild.UseVisualStyleBackColor = True
        Me.btnOpenFileBuild.Visible = False
        '
        'radbtn9600
        '
        Me.radbtn9600.AutoSize = True
        Me.radbtn9600.Location = New System.Drawing.Point(21, 20)
        Me.radbtn9600.Name = "radbtn9600"
        Me.radbtn9600.Size = New System.Drawing.Size(49, 17)
        Me.radbtn9600.TabIndex = 22
        Me.radbtn9600.TabStop = True
        Me.radbtn9600.Text = "9600"
        Me.radbtn9600.UseVisualStyleBackColor = True
        '
        'radbtn19200
        '
        Me.radbtn19200.AutoSize = True
        Me.radbtn19200.Checked = True
        Me.radbtn19200.Location = New System.Drawing.Point(21, 44)
        Me.radbtn19200.Name = "radbtn19200"
        Me.radbtn19200.Size = New System.Drawing.Size(55, 17)
        Me.radbtn19200.TabIndex = 23
        Me.radbtn19200.TabStop = True
        Me.radbtn19200.Text = "19200"
        Me.radbtn19200.UseVisualStyleBackColor = True
        '
        'radbtn38400
        '
        Me.radbtn38400.AutoSize = True
        Me.radbtn38400.Location = New System.Drawing.Point(21, 68)
        Me.radbtn38400.Name = "radbtn38400"
        Me.radbtn38400.Size = New System.Drawing.Size(55, 17)
        Me.radbtn38400.TabIndex = 24
        Me.radbtn38400.TabStop = True
        Me.radbtn38400.Text = "38400"
        Me.radbtn38400.UseVisualStyleBackColor = True
        '
        'grpboxBaudRate
        '
        Me.grpboxBaudRate.Controls.Add(Me.radbtn38400)
        Me.grpboxBaudRate.Controls.Add(Me.radbtn19200)
        Me.grpboxBaudRate.Controls.Add(Me.radbtn9600)
        Me.grpboxBaudRate.Location = New System.Drawing.Point(179, 19)
        Me.grpboxBaudRate.Name = "grpboxBaudRate"
        Me.grpboxBaudRate.Size = New System.Drawing.Size(117, 96)
        Me.grpboxBaudRate.TabIndex = 25
        Me.grpboxBaudRate.TabStop = False
        Me.grpboxBaudRate.Text = "RS232 BaudRate"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Comm Port"
        '
        'cmboboxPortSelect
        '
        Me.cmboboxPortSelect.FormattingEnabled = True
        Me.cmboboxPortSelect.Location = New System.Drawing.Point(6, 43)
        Me.cmboboxPortSelect.Name = "cmboboxPortSelect"
        Me.cmboboxPortSelect.Size = New System.Drawing.Size(135, 21)
        Me.cmboboxPortSelect.TabIndex = 28
        '
        'grpboxCommSetup
        '
        Me.grpboxCommSetup.Controls.Add(Me.btnCommTest)
        Me.grpboxCommSetup.Controls.Add(Me.cmboboxPortSelect)
        Me.grpboxCommSetup.Controls.Add(Me.Label1)
        Me.grpboxCommSetup.Controls.Add(Me.grpboxBaudRate)
        Me.grpboxCommSetup.Location = New System.Drawing.Point(12, 37)
        Me.grpboxCommSetup.Name = "grpboxCommSetup"
        Me.grpboxCommSetup.Size = New System.Drawing.Size(302, 128)
        Me.grpboxCommSetup.TabIndex = 29
        Me.grpboxCommSetup.TabStop = False
        Me.grpboxCommSetup.Text = "Set Up RS232 Communications"
        '
        'btnCommTest
        '
        Me.btnCommTest.Location = New System.Drawing.Point(6, 84)
        Me.btnCommTest.Name = "btnCommTest"
        Me.btnCommTest.Size = New System.Drawing.Size(135, 23)
        Me.btnCommTest.TabIndex = 29
        Me.btnCommTest.Text = "RS232 Comms Test"
        Me.btnCommTest.UseVisualStyleBackColor = True
        '
        'grpboxSendEEPROMFile
        '
        Me.grpboxSendEEPROMFile.Controls.Add(Me.lblAddr)
        Me.grpboxSendEEPROMFile.Controls.Add(Me.Label9)
        Me.grpboxSendEEPROMFile.Controls.Add(Me.lblOverallProgress)
        Me.grpboxSendEEPROMFile.Controls.Add(Me.Label4)
        Me.grpboxSendEEPROMFile.Controls.Add(Me.ProgressBar2)
        Me.grpboxSendEEPROMFile.Controls.Add(Me.lblLoading)
        Me.grpboxSendEEPROMFile.Controls.Add(Me.Label3)
        Me.grpboxSendEEPROMFile.Controls.Add(Me.Label2)
        Me.grpboxSendEEPROMFile.Controls.Add(Me.lblPageProgress)
        Me.grpboxSendEEPROMFile.Controls.Add(Me.ProgressBar1)
        Me.grpboxSendEEPROMFile.Controls.Add(Me.btnBrowse3)
        Me.grpboxSendEEPROMFile.Controls.Add(Me.txtLangFile)
        Me.grpboxSendEEPROMFile.Controls.Add(Me.Label6)
        Me.grpboxSendEEPROMFile.Controls.Add(Me.btnSendEEPROM)
        Me.grpboxSendEEPROMFile.Location = New System.Drawing.Point(12, 201)
        Me.grpboxSendEEPROMFile.Name = "grpboxSendEEPROMFile"
        Me.grpboxSendEEPROMFile.Size = New System.Drawing.Size(541, 261)
        Me.grpboxSendEEPROMFile.TabIndex = 30
        Me.grpboxSendEEPROMFile.TabStop = False
        Me.grpboxSendEEPROMFile.Text = "Upload PM1000+ Language Pack"
        '
        'lblAddr
        '
        Me.lblAddr.AutoSize = True
        Me.lblAddr.Location = New System.Drawing.Point(233, 90)
        Me.lblAddr.Name = "lblAddr"
        Me.lblAddr.Size = New System.Drawing.Size(13, 13)
        Me.lblAddr.TabIndex = 40
        Me.lblAddr.Text = "0"
        Me.lblAddr.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(179, 90)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(48, 13)
        Me.Label9.TabIndex = 39
        Me.Label9.Text = "Address:"
        Me.Label9.Visible = False
        '
        'lblOverallProgress
        '
        Me.lblOverallProgress.AutoSize = True
        Me.lblOverallProgress.Location = New System.Drawing.Point(490, 163)
        Me.lblOverallProgress.Name = "lblOverallProgress"
        Me.lblOverallProgress.Size = New System.Drawing.Size(21, 13)
        Me.lblOverallProgress.TabIndex = 38
        Me.lblOverallProgress.Text = "0%"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 163)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 37
        Me.Label4.Text = "Progress"
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(6, 179)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(529, 23)
        Me.ProgressBar2.Step = 11
        Me.ProgressBar2.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar2.TabIndex = 36
        '
        'lblLoading
        '
        Me.lblLoading.AutoSize = True
        Me.lblLoading.Location = New System.Drawing.Point(63, 111)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = New System.Drawing.Size(75, 13)
        Me.lblLoading.TabIndex = 35
        Me.lblLoading.Text = "Ready to Start"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 111)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 13)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "Loading:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(448, 111)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "Page:"
        '
        'lblPageProgress
        '
        Me.lblPageProgress.AutoSize = True
        Me.lblPageProgress.Location = New System.Drawing.Point(489, 111)
        Me.lblPageProgress.Name = "lblPageProgress"
        Me.lblPageProgress.Size = New System.Drawing.Size(13, 13)
        Me.lblPageProgress.TabIndex = 32
        Me.lblPageProgress.Text = "0"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(6, 127)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(529, 23)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 21
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 28)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 13)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Serial Number:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 63)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(90, 13)
        Me.Label7.TabIndex = 32
        Me.Label7.Text = "Firmware Version:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 98)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(94, 13)
        Me.Label8.TabIndex = 33
        Me.Label8.Text = "Hardware Version:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtboxHWVer)
        Me.GroupBox1.Controls.Add(Me.txtboxFWVer)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.txtboxSerNum)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Location = New System.Drawing.Point(330, 37)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(223, 128)
        Me.GroupBox1.TabIndex = 37
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Comm Test Results"
        '
        'txtboxHWVer
        '
        Me.txtboxHWVer.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtboxHWVer.Location = New System.Drawing.Point(110, 95)
        Me.txtboxHWVer.Name = "txtboxHWVer"
        Me.txtboxHWVer.ReadOnly = True
        Me.txtboxHWVer.Size = New System.Drawing.Size(107, 20)
        Me.txtboxHWVer.TabIndex = 40
        '
        'txtboxFWVer
        '
        Me.txtboxFWVer.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtboxFWVer.Location = New System.Drawing.Point(110, 60)
        Me.txtboxFWVer.Name = "txtboxFWVer"
        Me.txtboxFWVer.ReadOnly = True
        Me.txtboxFWVer.Size = New System.Drawing.Size(107, 20)
        Me.txtboxFWVer.TabIndex = 39
        '
        'txtboxSerNum
        '
        Me.txtboxSerNum.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtboxSerNum.Location = New System.Drawing.Point(110, 24)
        Me.txtboxSerNum.MaxLength = 0
        Me.txtboxSerNum.Name = "txtboxSerNum"
        Me.txtboxSerNum.ReadOnly = True
        Me.txtboxSerNum.Size = New System.Drawing.Size(107, 20)
        Me.txtboxSerNum.TabIndex = 38
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MenuStrip1.Size = New System.Drawing.Size(566, 24)
        Me.MenuStrip1.TabIndex = 38
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'btnLoadDef
        '
        Me.btnLoadDef.Location = New System.Drawing.Point(191, 171)
        Me.btnLoadDef.Name = "btnLoadDef"
        Me.btnLoadDef.Size = New System.Drawing.Size(116, 22)
        Me.btnLoadDef.TabIndex = 39
        Me.btnLoadDef.Text = "Load Last Baud Rate"
        Me.btnLoadDef.UseVisualStyleBackColor = True
        Me.btnLoadDef.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(566, 474)
        Me.Controls.Add(Me.btnLoadDef)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpboxSendEEPROMFile)
        Me.Controls.Add(Me.btnOpenFileBuild)
        Me.Controls.Add(Me.grpboxCommSetup)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.Text = "PM1000+ Language Loader VPN: 28-322 v0.01"
        Me.grpboxBaudRate.ResumeLayout(False)
        Me.grpboxBaudRate.PerformLayout()
        Me.grpboxCommSetup.ResumeLayout(False)
        Me.grpboxCommSetup.PerformLayout()
        Me.grpboxSendEEPROMFile.ResumeLayout(False)
        Me.grpboxSendEEPROMFile.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnBrowse3 As System.Windows.Forms.Button
    Friend WithEvents txtLangFile As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnSendEEPROM As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog2 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnOpenFileBuild As System.Windows.Forms.Button
    Friend WithEvents radbtn9600 As System.Windows.Forms.RadioButton
    Friend WithEvents radbtn19200 As System.Windows.Forms.RadioButton
    Friend WithEvents radbtn38400 As System.Windows.Forms.RadioButton
    Friend WithEvents grpboxBaudRate As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmboboxPortSelect As System.Windows.Forms.ComboBox
    Friend WithEvents grpboxCommSetup As System.Windows.Forms.GroupBox
    Friend WithEvents grpboxSendEEPROMFile As System.Windows.Forms.GroupBox
    Friend WithEvents lblPageProgress As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblLoading As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtboxHWVer As System.Windows.Forms.TextBox
    Friend WithEvents txtboxFWVer As System.Windows.Forms.TextBox
    Friend WithEvents txtboxSerNum As System.Windows.Forms.TextBox
    Friend WithEvents btnCommTest As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblOverallProgress As System.Windows.Forms.Label
    Friend WithEvents btnLoadDef As System.Windows.Forms.Button
    Friend WithEvents lblAddr As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label

End Class
