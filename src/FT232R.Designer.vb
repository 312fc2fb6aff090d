<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FT232R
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CB_MISO = New System.Windows.Forms.ComboBox()
        Me.CB_MOSI = New System.Windows.Forms.ComboBox()
        Me.CB_SCK = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CB_Reset = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CB_VCC = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CB_CLK_6 = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.B_Abbrechen = New System.Windows.Forms.Button()
        Me.CB_Template = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CB_Devices = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.CB_Reconfig = New System.Windows.Forms.CheckBox()
        Me.Beschreibung = New System.Windows.Forms.TextBox()
        Me.Seriennummer = New System.Windows.Forms.TextBox()
        Me.B_Aktiviren = New System.Windows.Forms.Button()
        Me.Warn = New System.Windows.Forms.Label()
        Me.CB_CLK_12 = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 81)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "MISO vebinden mit:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 108)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "MOSI vebinden mit:"
        '
        'CB_MISO
        '
        Me.CB_MISO.FormattingEnabled = True
        Me.CB_MISO.Location = New System.Drawing.Point(118, 78)
        Me.CB_MISO.Name = "CB_MISO"
        Me.CB_MISO.Size = New System.Drawing.Size(78, 21)
        Me.CB_MISO.TabIndex = 2
        '
        'CB_MOSI
        '
        Me.CB_MOSI.FormattingEnabled = True
        Me.CB_MOSI.Location = New System.Drawing.Point(118, 105)
        Me.CB_MOSI.Name = "CB_MOSI"
        Me.CB_MOSI.Size = New System.Drawing.Size(78, 21)
        Me.CB_MOSI.TabIndex = 3
        '
        'CB_SCK
        '
        Me.CB_SCK.FormattingEnabled = True
        Me.CB_SCK.Location = New System.Drawing.Point(118, 132)
        Me.CB_SCK.Name = "CB_SCK"
        Me.CB_SCK.Size = New System.Drawing.Size(78, 21)
        Me.CB_SCK.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 135)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(94, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "SCK vebinden mit:"
        '
        'CB_Reset
        '
        Me.CB_Reset.FormattingEnabled = True
        Me.CB_Reset.Location = New System.Drawing.Point(118, 159)
        Me.CB_Reset.Name = "CB_Reset"
        Me.CB_Reset.Size = New System.Drawing.Size(78, 21)
        Me.CB_Reset.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 162)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(101, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Reset vebinden mit:"
        '
        'CB_VCC
        '
        Me.CB_VCC.FormattingEnabled = True
        Me.CB_VCC.Location = New System.Drawing.Point(118, 186)
        Me.CB_VCC.Name = "CB_VCC"
        Me.CB_VCC.Size = New System.Drawing.Size(78, 21)
        Me.CB_VCC.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 189)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(94, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "VCC vebinden mit:"
        '
        'CB_CLK_6
        '
        Me.CB_CLK_6.FormattingEnabled = True
        Me.CB_CLK_6.Location = New System.Drawing.Point(118, 213)
        Me.CB_CLK_6.Name = "CB_CLK_6"
        Me.CB_CLK_6.Size = New System.Drawing.Size(78, 21)
        Me.CB_CLK_6.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 216)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "CLK  6 MHz mit:"
        '
        'B_Abbrechen
        '
        Me.B_Abbrechen.Location = New System.Drawing.Point(11, 291)
        Me.B_Abbrechen.Name = "B_Abbrechen"
        Me.B_Abbrechen.Size = New System.Drawing.Size(75, 23)
        Me.B_Abbrechen.TabIndex = 12
        Me.B_Abbrechen.Text = "Abbrechen"
        Me.B_Abbrechen.UseVisualStyleBackColor = True
        '
        'CB_Template
        '
        Me.CB_Template.FormattingEnabled = True
        Me.CB_Template.Location = New System.Drawing.Point(118, 39)
        Me.CB_Template.Name = "CB_Template"
        Me.CB_Template.Size = New System.Drawing.Size(221, 21)
        Me.CB_Template.TabIndex = 14
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 42)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(54, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Template:"
        '
        'CB_Devices
        '
        Me.CB_Devices.FormattingEnabled = True
        Me.CB_Devices.Location = New System.Drawing.Point(118, 12)
        Me.CB_Devices.Name = "CB_Devices"
        Me.CB_Devices.Size = New System.Drawing.Size(221, 21)
        Me.CB_Devices.TabIndex = 16
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 15)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(91, 13)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "FT232R Devices:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(213, 81)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(177, 13)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Optional änderbare Bezeichnungen:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(213, 108)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(117, 13)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "FT232R Beschreibung:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(213, 162)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(119, 13)
        Me.Label11.TabIndex = 19
        Me.Label11.Text = "FT232R Seriennummer:"
        '
        'CB_Reconfig
        '
        Me.CB_Reconfig.AutoSize = True
        Me.CB_Reconfig.Location = New System.Drawing.Point(14, 268)
        Me.CB_Reconfig.Name = "CB_Reconfig"
        Me.CB_Reconfig.Size = New System.Drawing.Size(363, 17)
        Me.CB_Reconfig.TabIndex = 20
        Me.CB_Reconfig.Text = "Nach Programmierung alte Konfiguration des FT232R wieder herstellen."
        Me.CB_Reconfig.UseVisualStyleBackColor = True
        '
        'Beschreibung
        '
        Me.Beschreibung.Location = New System.Drawing.Point(216, 128)
        Me.Beschreibung.Name = "Beschreibung"
        Me.Beschreibung.Size = New System.Drawing.Size(174, 20)
        Me.Beschreibung.TabIndex = 21
        '
        'Seriennummer
        '
        Me.Seriennummer.Location = New System.Drawing.Point(216, 182)
        Me.Seriennummer.Name = "Seriennummer"
        Me.Seriennummer.Size = New System.Drawing.Size(174, 20)
        Me.Seriennummer.TabIndex = 22
        '
        'B_Aktiviren
        '
        Me.B_Aktiviren.Enabled = False
        Me.B_Aktiviren.Location = New System.Drawing.Point(102, 291)
        Me.B_Aktiviren.Name = "B_Aktiviren"
        Me.B_Aktiviren.Size = New System.Drawing.Size(75, 23)
        Me.B_Aktiviren.TabIndex = 23
        Me.B_Aktiviren.Text = "Aktiviren"
        Me.B_Aktiviren.UseVisualStyleBackColor = True
        '
        'Warn
        '
        Me.Warn.AutoSize = True
        Me.Warn.ForeColor = System.Drawing.Color.Red
        Me.Warn.Location = New System.Drawing.Point(345, 9)
        Me.Warn.Name = "Warn"
        Me.Warn.Size = New System.Drawing.Size(45, 13)
        Me.Warn.TabIndex = 24
        Me.Warn.Text = "Label12"
        '
        'CB_CLK_12
        '
        Me.CB_CLK_12.FormattingEnabled = True
        Me.CB_CLK_12.Location = New System.Drawing.Point(118, 240)
        Me.CB_CLK_12.Name = "CB_CLK_12"
        Me.CB_CLK_12.Size = New System.Drawing.Size(78, 21)
        Me.CB_CLK_12.TabIndex = 26
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 243)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(89, 13)
        Me.Label12.TabIndex = 25
        Me.Label12.Text = "CLK  12 MHz mit:"
        '
        'FT232R
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(466, 326)
        Me.ControlBox = False
        Me.Controls.Add(Me.CB_CLK_12)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Warn)
        Me.Controls.Add(Me.B_Aktiviren)
        Me.Controls.Add(Me.Seriennummer)
        Me.Controls.Add(Me.Beschreibung)
        Me.Controls.Add(Me.CB_Reconfig)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.CB_Devices)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.CB_Template)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.B_Abbrechen)
        Me.Controls.Add(Me.CB_CLK_6)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.CB_VCC)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.CB_Reset)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.CB_SCK)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CB_MOSI)
        Me.Controls.Add(Me.CB_MISO)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "FT232R"
        Me.Text = "FT 232 R Setup"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CB_MISO As System.Windows.Forms.ComboBox
    Friend WithEvents CB_MOSI As System.Windows.Forms.ComboBox
    Friend WithEvents CB_SCK As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CB_Reset As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CB_VCC As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CB_CLK_6 As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents B_Abbrechen As System.Windows.Forms.Button
    Friend WithEvents CB_Template As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CB_Devices As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents CB_Reconfig As System.Windows.Forms.CheckBox
    Friend WithEvents Beschreibung As System.Windows.Forms.TextBox
    Friend WithEvents Seriennummer As System.Windows.Forms.TextBox
    Friend WithEvents B_Aktiviren As System.Windows.Forms.Button
    Friend WithEvents Warn As System.Windows.Forms.Label
    Friend WithEvents CB_CLK_12 As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
End Class
