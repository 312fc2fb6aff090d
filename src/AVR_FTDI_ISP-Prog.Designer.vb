<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AVR_FTDI
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.InfoBox = New System.Windows.Forms.RichTextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CLK12_z = New System.Windows.Forms.Label
        Me.CLK6_z = New System.Windows.Forms.Label
        Me.VCC_z = New System.Windows.Forms.Label
        Me.Reset_z = New System.Windows.Forms.Label
        Me.SCK_z = New System.Windows.Forms.Label
        Me.MOSI_z = New System.Windows.Forms.Label
        Me.MISO_z = New System.Windows.Forms.Label
        Me.LabelCLK12 = New System.Windows.Forms.Label
        Me.LableCLK6 = New System.Windows.Forms.Label
        Me.LabelVcc = New System.Windows.Forms.Label
        Me.LabelReset = New System.Windows.Forms.Label
        Me.LabelSCK = New System.Windows.Forms.Label
        Me.LabelMOSI = New System.Windows.Forms.Label
        Me.LabelMISO = New System.Windows.Forms.Label
        Me.Fortschritt = New System.Windows.Forms.ProgressBar
        Me.ProgInfo = New System.Windows.Forms.Label
        Me.StopPanel = New System.Windows.Forms.Panel
        Me.LabelMo = New System.Windows.Forms.Label
        Me.FLASH_open = New System.Windows.Forms.Button
        Me.AVR_open = New System.Windows.Forms.Button
        Me.EEPROM_open = New System.Windows.Forms.Button
        Me.AVR_FLASHread = New System.Windows.Forms.Button
        Me.AVR_EEPROMread = New System.Windows.Forms.Button
        Me.EEPROMBufWrite = New System.Windows.Forms.Button
        Me.FLASHBufWrite = New System.Windows.Forms.Button
        Me.AVR_Fuses = New System.Windows.Forms.Button
        Me.FLASHData = New System.Windows.Forms.Label
        Me.EEPROMData = New System.Windows.Forms.Label
        Me.AVREras = New System.Windows.Forms.Button
        Me.AVR_FLASHwrite = New System.Windows.Forms.Button
        Me.AVR_EEPROMwrite = New System.Windows.Forms.Button
        Me.OpenIntel = New System.Windows.Forms.OpenFileDialog
        Me.SaveIntel = New System.Windows.Forms.SaveFileDialog
        Me.AVRLinesOff = New System.Windows.Forms.Button
        Me.FT_Test = New System.Windows.Forms.Button
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.GroupBox1.SuspendLayout()
        Me.StopPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'InfoBox
        '
        Me.InfoBox.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InfoBox.Location = New System.Drawing.Point(12, 154)
        Me.InfoBox.Name = "InfoBox"
        Me.InfoBox.Size = New System.Drawing.Size(584, 180)
        Me.InfoBox.TabIndex = 0
        Me.InfoBox.Text = ""
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Salmon
        Me.Button1.Font = New System.Drawing.Font("Wingdings", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Button1.Location = New System.Drawing.Point(99, -3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(15, 18)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "o"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.LightGray
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.CLK12_z)
        Me.GroupBox1.Controls.Add(Me.CLK6_z)
        Me.GroupBox1.Controls.Add(Me.VCC_z)
        Me.GroupBox1.Controls.Add(Me.Reset_z)
        Me.GroupBox1.Controls.Add(Me.SCK_z)
        Me.GroupBox1.Controls.Add(Me.MOSI_z)
        Me.GroupBox1.Controls.Add(Me.MISO_z)
        Me.GroupBox1.Controls.Add(Me.LabelCLK12)
        Me.GroupBox1.Controls.Add(Me.LableCLK6)
        Me.GroupBox1.Controls.Add(Me.LabelVcc)
        Me.GroupBox1.Controls.Add(Me.LabelReset)
        Me.GroupBox1.Controls.Add(Me.LabelSCK)
        Me.GroupBox1.Controls.Add(Me.LabelMOSI)
        Me.GroupBox1.Controls.Add(Me.LabelMISO)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(116, 110)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "FT232R <-> ISP"
        '
        'CLK12_z
        '
        Me.CLK12_z.Location = New System.Drawing.Point(6, 93)
        Me.CLK12_z.Name = "CLK12_z"
        Me.CLK12_z.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CLK12_z.Size = New System.Drawing.Size(54, 13)
        Me.CLK12_z.TabIndex = 11
        Me.CLK12_z.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CLK6_z
        '
        Me.CLK6_z.Location = New System.Drawing.Point(6, 80)
        Me.CLK6_z.Name = "CLK6_z"
        Me.CLK6_z.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CLK6_z.Size = New System.Drawing.Size(54, 13)
        Me.CLK6_z.TabIndex = 10
        Me.CLK6_z.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'VCC_z
        '
        Me.VCC_z.Location = New System.Drawing.Point(6, 67)
        Me.VCC_z.Name = "VCC_z"
        Me.VCC_z.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VCC_z.Size = New System.Drawing.Size(54, 13)
        Me.VCC_z.TabIndex = 9
        Me.VCC_z.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Reset_z
        '
        Me.Reset_z.Location = New System.Drawing.Point(6, 54)
        Me.Reset_z.Name = "Reset_z"
        Me.Reset_z.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Reset_z.Size = New System.Drawing.Size(54, 13)
        Me.Reset_z.TabIndex = 8
        Me.Reset_z.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SCK_z
        '
        Me.SCK_z.Location = New System.Drawing.Point(6, 41)
        Me.SCK_z.Name = "SCK_z"
        Me.SCK_z.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SCK_z.Size = New System.Drawing.Size(54, 13)
        Me.SCK_z.TabIndex = 7
        Me.SCK_z.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'MOSI_z
        '
        Me.MOSI_z.Location = New System.Drawing.Point(6, 28)
        Me.MOSI_z.Name = "MOSI_z"
        Me.MOSI_z.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MOSI_z.Size = New System.Drawing.Size(54, 13)
        Me.MOSI_z.TabIndex = 6
        Me.MOSI_z.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'MISO_z
        '
        Me.MISO_z.Location = New System.Drawing.Point(6, 15)
        Me.MISO_z.Name = "MISO_z"
        Me.MISO_z.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MISO_z.Size = New System.Drawing.Size(54, 13)
        Me.MISO_z.TabIndex = 5
        Me.MISO_z.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelCLK12
        '
        Me.LabelCLK12.AutoSize = True
        Me.LabelCLK12.Location = New System.Drawing.Point(56, 93)
        Me.LabelCLK12.Name = "LabelCLK12"
        Me.LabelCLK12.Size = New System.Drawing.Size(54, 13)
        Me.LabelCLK12.TabIndex = 10
        Me.LabelCLK12.Text = "-> CLK 12"
        '
        'LableCLK6
        '
        Me.LableCLK6.AutoSize = True
        Me.LableCLK6.Location = New System.Drawing.Point(56, 80)
        Me.LableCLK6.Name = "LableCLK6"
        Me.LableCLK6.Size = New System.Drawing.Size(48, 13)
        Me.LableCLK6.TabIndex = 9
        Me.LableCLK6.Text = "-> CLK 6"
        '
        'LabelVcc
        '
        Me.LabelVcc.AutoSize = True
        Me.LabelVcc.Location = New System.Drawing.Point(56, 67)
        Me.LabelVcc.Name = "LabelVcc"
        Me.LabelVcc.Size = New System.Drawing.Size(38, 13)
        Me.LabelVcc.TabIndex = 8
        Me.LabelVcc.Text = "--  Vcc"
        '
        'LabelReset
        '
        Me.LabelReset.AutoSize = True
        Me.LabelReset.Location = New System.Drawing.Point(56, 54)
        Me.LabelReset.Name = "LabelReset"
        Me.LabelReset.Size = New System.Drawing.Size(47, 13)
        Me.LabelReset.TabIndex = 7
        Me.LabelReset.Text = "-> Reset"
        '
        'LabelSCK
        '
        Me.LabelSCK.AutoSize = True
        Me.LabelSCK.Location = New System.Drawing.Point(56, 41)
        Me.LabelSCK.Name = "LabelSCK"
        Me.LabelSCK.Size = New System.Drawing.Size(40, 13)
        Me.LabelSCK.TabIndex = 6
        Me.LabelSCK.Text = "-> SCK"
        '
        'LabelMOSI
        '
        Me.LabelMOSI.AutoSize = True
        Me.LabelMOSI.Location = New System.Drawing.Point(56, 28)
        Me.LabelMOSI.Name = "LabelMOSI"
        Me.LabelMOSI.Size = New System.Drawing.Size(46, 13)
        Me.LabelMOSI.TabIndex = 5
        Me.LabelMOSI.Text = "-> MOSI"
        '
        'LabelMISO
        '
        Me.LabelMISO.AutoSize = True
        Me.LabelMISO.Location = New System.Drawing.Point(56, 15)
        Me.LabelMISO.Name = "LabelMISO"
        Me.LabelMISO.Size = New System.Drawing.Size(46, 13)
        Me.LabelMISO.TabIndex = 4
        Me.LabelMISO.Text = "<- MISO"
        '
        'Fortschritt
        '
        Me.Fortschritt.Location = New System.Drawing.Point(12, 340)
        Me.Fortschritt.Name = "Fortschritt"
        Me.Fortschritt.Size = New System.Drawing.Size(584, 11)
        Me.Fortschritt.TabIndex = 4
        '
        'ProgInfo
        '
        Me.ProgInfo.AutoSize = True
        Me.ProgInfo.Location = New System.Drawing.Point(12, 354)
        Me.ProgInfo.Name = "ProgInfo"
        Me.ProgInfo.Size = New System.Drawing.Size(327, 13)
        Me.ProgInfo.TabIndex = 5
        Me.ProgInfo.Text = "Copyrights by Max Mustermann, Mail: AVR-FTDI-ISP@vendor.example, Web: "
        '
        'StopPanel
        '
        Me.StopPanel.BackColor = System.Drawing.Color.Red
        Me.StopPanel.Controls.Add(Me.LabelMo)
        Me.StopPanel.Location = New System.Drawing.Point(536, 9)
        Me.StopPanel.Name = "StopPanel"
        Me.StopPanel.Size = New System.Drawing.Size(60, 52)
        Me.StopPanel.TabIndex = 6
        Me.StopPanel.Visible = False
        '
        'LabelMo
        '
        Me.LabelMo.AutoSize = True
        Me.LabelMo.Location = New System.Drawing.Point(-2, 0)
        Me.LabelMo.Name = "LabelMo"
        Me.LabelMo.Size = New System.Drawing.Size(62, 52)
        Me.LabelMo.TabIndex = 0
        Me.LabelMo.Text = " >>Hier<<" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "MouseOver" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "um nicht zu" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Schl" & _
            "ießen !"
        Me.LabelMo.Visible = False
        '
        'FLASH_open
        '
        Me.FLASH_open.Location = New System.Drawing.Point(134, 12)
        Me.FLASH_open.Margin = New System.Windows.Forms.Padding(0)
        Me.FLASH_open.Name = "FLASH_open"
        Me.FLASH_open.Size = New System.Drawing.Size(138, 21)
        Me.FLASH_open.TabIndex = 7
        Me.FLASH_open.Text = "FLASH-Datei einlesen"
        Me.FLASH_open.UseVisualStyleBackColor = True
        Me.FLASH_open.Visible = False
        '
        'AVR_open
        '
        Me.AVR_open.Location = New System.Drawing.Point(134, 98)
        Me.AVR_open.Margin = New System.Windows.Forms.Padding(0)
        Me.AVR_open.Name = "AVR_open"
        Me.AVR_open.Size = New System.Drawing.Size(138, 21)
        Me.AVR_open.TabIndex = 8
        Me.AVR_open.Text = "AVR öffnen"
        Me.AVR_open.UseVisualStyleBackColor = True
        Me.AVR_open.Visible = False
        '
        'EEPROM_open
        '
        Me.EEPROM_open.Location = New System.Drawing.Point(134, 33)
        Me.EEPROM_open.Margin = New System.Windows.Forms.Padding(0)
        Me.EEPROM_open.Name = "EEPROM_open"
        Me.EEPROM_open.Size = New System.Drawing.Size(138, 21)
        Me.EEPROM_open.TabIndex = 9
        Me.EEPROM_open.Text = "EEPROM-Datei einlesen"
        Me.EEPROM_open.UseVisualStyleBackColor = True
        Me.EEPROM_open.Visible = False
        '
        'AVR_FLASHread
        '
        Me.AVR_FLASHread.Location = New System.Drawing.Point(134, 54)
        Me.AVR_FLASHread.Margin = New System.Windows.Forms.Padding(0)
        Me.AVR_FLASHread.Name = "AVR_FLASHread"
        Me.AVR_FLASHread.Size = New System.Drawing.Size(138, 21)
        Me.AVR_FLASHread.TabIndex = 10
        Me.AVR_FLASHread.Text = "AVR-FLASH lesen"
        Me.AVR_FLASHread.UseVisualStyleBackColor = True
        Me.AVR_FLASHread.Visible = False
        '
        'AVR_EEPROMread
        '
        Me.AVR_EEPROMread.Location = New System.Drawing.Point(134, 76)
        Me.AVR_EEPROMread.Margin = New System.Windows.Forms.Padding(0)
        Me.AVR_EEPROMread.Name = "AVR_EEPROMread"
        Me.AVR_EEPROMread.Size = New System.Drawing.Size(138, 21)
        Me.AVR_EEPROMread.TabIndex = 11
        Me.AVR_EEPROMread.Text = "AVR-EEPROM lesen"
        Me.AVR_EEPROMread.UseVisualStyleBackColor = True
        Me.AVR_EEPROMread.Visible = False
        '
        'EEPROMBufWrite
        '
        Me.EEPROMBufWrite.Location = New System.Drawing.Point(281, 33)
        Me.EEPROMBufWrite.Margin = New System.Windows.Forms.Padding(0)
        Me.EEPROMBufWrite.Name = "EEPROMBufWrite"
        Me.EEPROMBufWrite.Size = New System.Drawing.Size(144, 21)
        Me.EEPROMBufWrite.TabIndex = 12
        Me.EEPROMBufWrite.Text = "EEPROM-Puffer speichern"
        Me.EEPROMBufWrite.UseVisualStyleBackColor = True
        Me.EEPROMBufWrite.Visible = False
        '
        'FLASHBufWrite
        '
        Me.FLASHBufWrite.Location = New System.Drawing.Point(281, 12)
        Me.FLASHBufWrite.Margin = New System.Windows.Forms.Padding(0)
        Me.FLASHBufWrite.Name = "FLASHBufWrite"
        Me.FLASHBufWrite.Size = New System.Drawing.Size(144, 21)
        Me.FLASHBufWrite.TabIndex = 13
        Me.FLASHBufWrite.Text = "FLASH-Puffer speichern"
        Me.FLASHBufWrite.UseVisualStyleBackColor = True
        Me.FLASHBufWrite.Visible = False
        '
        'AVR_Fuses
        '
        Me.AVR_Fuses.Location = New System.Drawing.Point(281, 98)
        Me.AVR_Fuses.Margin = New System.Windows.Forms.Padding(0)
        Me.AVR_Fuses.Name = "AVR_Fuses"
        Me.AVR_Fuses.Size = New System.Drawing.Size(144, 21)
        Me.AVR_Fuses.TabIndex = 14
        Me.AVR_Fuses.Text = "AVR Fusesetup"
        Me.AVR_Fuses.UseVisualStyleBackColor = True
        Me.AVR_Fuses.Visible = False
        '
        'FLASHData
        '
        Me.FLASHData.AutoSize = True
        Me.FLASHData.Location = New System.Drawing.Point(21, 125)
        Me.FLASHData.Name = "FLASHData"
        Me.FLASHData.Size = New System.Drawing.Size(44, 13)
        Me.FLASHData.TabIndex = 15
        Me.FLASHData.Text = "FLASH:"
        Me.FLASHData.Visible = False
        '
        'EEPROMData
        '
        Me.EEPROMData.AutoSize = True
        Me.EEPROMData.Location = New System.Drawing.Point(9, 138)
        Me.EEPROMData.Name = "EEPROMData"
        Me.EEPROMData.Size = New System.Drawing.Size(56, 13)
        Me.EEPROMData.TabIndex = 16
        Me.EEPROMData.Text = "EEPROM:"
        Me.EEPROMData.Visible = False
        '
        'AVREras
        '
        Me.AVREras.Location = New System.Drawing.Point(436, 98)
        Me.AVREras.Margin = New System.Windows.Forms.Padding(0)
        Me.AVREras.Name = "AVREras"
        Me.AVREras.Size = New System.Drawing.Size(144, 21)
        Me.AVREras.TabIndex = 17
        Me.AVREras.Text = "AVR Erase"
        Me.AVREras.UseVisualStyleBackColor = True
        Me.AVREras.Visible = False
        '
        'AVR_FLASHwrite
        '
        Me.AVR_FLASHwrite.Location = New System.Drawing.Point(281, 54)
        Me.AVR_FLASHwrite.Margin = New System.Windows.Forms.Padding(0)
        Me.AVR_FLASHwrite.Name = "AVR_FLASHwrite"
        Me.AVR_FLASHwrite.Size = New System.Drawing.Size(144, 21)
        Me.AVR_FLASHwrite.TabIndex = 18
        Me.AVR_FLASHwrite.Text = "Puffer > AVR-FLASH"
        Me.AVR_FLASHwrite.UseVisualStyleBackColor = True
        Me.AVR_FLASHwrite.Visible = False
        '
        'AVR_EEPROMwrite
        '
        Me.AVR_EEPROMwrite.Location = New System.Drawing.Point(281, 76)
        Me.AVR_EEPROMwrite.Margin = New System.Windows.Forms.Padding(0)
        Me.AVR_EEPROMwrite.Name = "AVR_EEPROMwrite"
        Me.AVR_EEPROMwrite.Size = New System.Drawing.Size(144, 21)
        Me.AVR_EEPROMwrite.TabIndex = 19
        Me.AVR_EEPROMwrite.Text = "Puffer > AVR-EEPROM"
        Me.AVR_EEPROMwrite.UseVisualStyleBackColor = True
        Me.AVR_EEPROMwrite.Visible = False
        '
        'OpenIntel
        '
        Me.OpenIntel.FileName = "OpenFileDialog1"
        '
        'AVRLinesOff
        '
        Me.AVRLinesOff.Location = New System.Drawing.Point(436, 76)
        Me.AVRLinesOff.Name = "AVRLinesOff"
        Me.AVRLinesOff.Size = New System.Drawing.Size(144, 21)
        Me.AVRLinesOff.TabIndex = 20
        Me.AVRLinesOff.Text = "All Lines off"
        Me.AVRLinesOff.UseVisualStyleBackColor = True
        Me.AVRLinesOff.Visible = False
        '
        'FT_Test
        '
        Me.FT_Test.Location = New System.Drawing.Point(436, 12)
        Me.FT_Test.Name = "FT_Test"
        Me.FT_Test.Size = New System.Drawing.Size(75, 23)
        Me.FT_Test.TabIndex = 21
        Me.FT_Test.Text = "FT Test"
        Me.FT_Test.UseVisualStyleBackColor = True
        Me.FT_Test.Visible = False
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(333, 354)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(73, 13)
        Me.LinkLabel1.TabIndex = 22
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "www.vendor.example"
        '
        'LinkLabel2
        '
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Location = New System.Drawing.Point(463, 354)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(133, 13)
        Me.LinkLabel2.TabIndex = 23
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "Download aktuelle Version"
        '
        'AVR_FTDI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(608, 368)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.FT_Test)
        Me.Controls.Add(Me.AVRLinesOff)
        Me.Controls.Add(Me.AVR_EEPROMwrite)
        Me.Controls.Add(Me.AVR_FLASHwrite)
        Me.Controls.Add(Me.AVREras)
        Me.Controls.Add(Me.EEPROMData)
        Me.Controls.Add(Me.FLASHData)
        Me.Controls.Add(Me.AVR_Fuses)
        Me.Controls.Add(Me.FLASHBufWrite)
        Me.Controls.Add(Me.EEPROMBufWrite)
        Me.Controls.Add(Me.AVR_EEPROMread)
        Me.Controls.Add(Me.AVR_FLASHread)
        Me.Controls.Add(Me.EEPROM_open)
        Me.Controls.Add(Me.AVR_open)
        Me.Controls.Add(Me.FLASH_open)
        Me.Controls.Add(Me.StopPanel)
        Me.Controls.Add(Me.ProgInfo)
        Me.Controls.Add(Me.Fortschritt)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.InfoBox)
        Me.Name = "AVR_FTDI"
        Me.Text = "AVR FTDI ISP-Programmer V0.21"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.StopPanel.ResumeLayout(False)
        Me.StopPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents InfoBox As System.Windows.Forms.RichTextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelMISO As System.Windows.Forms.Label
    Friend WithEvents LabelMOSI As System.Windows.Forms.Label
    Friend WithEvents LabelSCK As System.Windows.Forms.Label
    Friend WithEvents LabelReset As System.Windows.Forms.Label
    Friend WithEvents LabelVcc As System.Windows.Forms.Label
    Friend WithEvents CLK12_z As System.Windows.Forms.Label
    Friend WithEvents CLK6_z As System.Windows.Forms.Label
    Friend WithEvents VCC_z As System.Windows.Forms.Label
    Friend WithEvents Reset_z As System.Windows.Forms.Label
    Friend WithEvents SCK_z As System.Windows.Forms.Label
    Friend WithEvents MOSI_z As System.Windows.Forms.Label
    Friend WithEvents MISO_z As System.Windows.Forms.Label
    Friend WithEvents LabelCLK12 As System.Windows.Forms.Label
    Friend WithEvents LableCLK6 As System.Windows.Forms.Label
    Friend WithEvents Fortschritt As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgInfo As System.Windows.Forms.Label
    Friend WithEvents StopPanel As System.Windows.Forms.Panel
    Friend WithEvents LabelMo As System.Windows.Forms.Label
    Friend WithEvents FLASH_open As System.Windows.Forms.Button
    Friend WithEvents AVR_open As System.Windows.Forms.Button
    Friend WithEvents EEPROM_open As System.Windows.Forms.Button
    Friend WithEvents AVR_FLASHread As System.Windows.Forms.Button
    Friend WithEvents AVR_EEPROMread As System.Windows.Forms.Button
    Friend WithEvents EEPROMBufWrite As System.Windows.Forms.Button
    Friend WithEvents FLASHBufWrite As System.Windows.Forms.Button
    Friend WithEvents AVR_Fuses As System.Windows.Forms.Button
    Friend WithEvents FLASHData As System.Windows.Forms.Label
    Friend WithEvents EEPROMData As System.Windows.Forms.Label
    Friend WithEvents AVREras As System.Windows.Forms.Button
    Friend WithEvents AVR_FLASHwrite As System.Windows.Forms.Button
    Friend WithEvents AVR_EEPROMwrite As System.Windows.Forms.Button
    Friend WithEvents OpenIntel As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveIntel As System.Windows.Forms.SaveFileDialog
    Friend WithEvents AVRLinesOff As System.Windows.Forms.Button
    Friend WithEvents FT_Test As System.Windows.Forms.Button
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel

End Class
