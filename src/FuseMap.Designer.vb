<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FuseMap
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
        Me.LBit0 = New System.Windows.Forms.CheckBox()
        Me.LBit1 = New System.Windows.Forms.CheckBox()
        Me.LBit2 = New System.Windows.Forms.CheckBox()
        Me.LBit3 = New System.Windows.Forms.CheckBox()
        Me.LBit4 = New System.Windows.Forms.CheckBox()
        Me.LBit5 = New System.Windows.Forms.CheckBox()
        Me.LBit6 = New System.Windows.Forms.CheckBox()
        Me.LBit7 = New System.Windows.Forms.CheckBox()
        Me.FLowBit7 = New System.Windows.Forms.CheckBox()
        Me.FLowBit6 = New System.Windows.Forms.CheckBox()
        Me.FLowBit5 = New System.Windows.Forms.CheckBox()
        Me.FLowBit4 = New System.Windows.Forms.CheckBox()
        Me.FLowBit3 = New System.Windows.Forms.CheckBox()
        Me.FLowBit2 = New System.Windows.Forms.CheckBox()
        Me.FLowBit1 = New System.Windows.Forms.CheckBox()
        Me.FLowBit0 = New System.Windows.Forms.CheckBox()
        Me.FHighBit7 = New System.Windows.Forms.CheckBox()
        Me.FHighBit6 = New System.Windows.Forms.CheckBox()
        Me.FHighBit5 = New System.Windows.Forms.CheckBox()
        Me.FHighBit4 = New System.Windows.Forms.CheckBox()
        Me.FHighBit3 = New System.Windows.Forms.CheckBox()
        Me.FHighBit2 = New System.Windows.Forms.CheckBox()
        Me.FHighBit1 = New System.Windows.Forms.CheckBox()
        Me.FHighBit0 = New System.Windows.Forms.CheckBox()
        Me.FExtBit7 = New System.Windows.Forms.CheckBox()
        Me.FExtBit6 = New System.Windows.Forms.CheckBox()
        Me.FExtBit5 = New System.Windows.Forms.CheckBox()
        Me.FExtBit4 = New System.Windows.Forms.CheckBox()
        Me.FExtBit3 = New System.Windows.Forms.CheckBox()
        Me.FExtBit2 = New System.Windows.Forms.CheckBox()
        Me.FExtBit1 = New System.Windows.Forms.CheckBox()
        Me.FExtBit0 = New System.Windows.Forms.CheckBox()
        Me.UFF1 = New System.Windows.Forms.ComboBox()
        Me.UFF2 = New System.Windows.Forms.ComboBox()
        Me.UFF3 = New System.Windows.Forms.ComboBox()
        Me.UFF4 = New System.Windows.Forms.ComboBox()
        Me.UFF5 = New System.Windows.Forms.ComboBox()
        Me.UFF6 = New System.Windows.Forms.ComboBox()
        Me.Calib0 = New System.Windows.Forms.Label()
        Me.Calib1 = New System.Windows.Forms.Label()
        Me.Calib2 = New System.Windows.Forms.Label()
        Me.Calib3 = New System.Windows.Forms.Label()
        Me.FuseOK = New System.Windows.Forms.Button()
        Me.FuseReset = New System.Windows.Forms.Button()
        Me.FuseFlash = New System.Windows.Forms.Button()
        Me.LabelFlashing = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FAD = New System.Windows.Forms.GroupBox()
        Me.AFP = New System.Windows.Forms.GroupBox()
        Me.FuseFinal = New System.Windows.Forms.Button()
        Me.LabelFinal = New System.Windows.Forms.Label()
        Me.FAD.SuspendLayout()
        Me.AFP.SuspendLayout()
        Me.SuspendLayout()
        '
        'LBit0
        '
        Me.LBit0.AutoSize = True
        Me.LBit0.Location = New System.Drawing.Point(13, 13)
        Me.LBit0.Name = "LBit0"
        Me.LBit0.Size = New System.Drawing.Size(81, 17)
        Me.LBit0.TabIndex = 0
        Me.LBit0.Text = "CheckBox1"
        Me.LBit0.UseVisualStyleBackColor = True
        '
        'LBit1
        '
        Me.LBit1.AutoSize = True
        Me.LBit1.Location = New System.Drawing.Point(13, 36)
        Me.LBit1.Name = "LBit1"
        Me.LBit1.Size = New System.Drawing.Size(81, 17)
        Me.LBit1.TabIndex = 1
        Me.LBit1.Text = "CheckBox1"
        Me.LBit1.UseVisualStyleBackColor = True
        '
        'LBit2
        '
        Me.LBit2.AutoSize = True
        Me.LBit2.Location = New System.Drawing.Point(13, 59)
        Me.LBit2.Name = "LBit2"
        Me.LBit2.Size = New System.Drawing.Size(81, 17)
        Me.LBit2.TabIndex = 2
        Me.LBit2.Text = "CheckBox1"
        Me.LBit2.UseVisualStyleBackColor = True
        '
        'LBit3
        '
        Me.LBit3.AutoSize = True
        Me.LBit3.Location = New System.Drawing.Point(13, 82)
        Me.LBit3.Name = "LBit3"
        Me.LBit3.Size = New System.Drawing.Size(81, 17)
        Me.LBit3.TabIndex = 3
        Me.LBit3.Text = "CheckBox1"
        Me.LBit3.UseVisualStyleBackColor = True
        '
        'LBit4
        '
        Me.LBit4.AutoSize = True
        Me.LBit4.Location = New System.Drawing.Point(13, 105)
        Me.LBit4.Name = "LBit4"
        Me.LBit4.Size = New System.Drawing.Size(81, 17)
        Me.LBit4.TabIndex = 4
        Me.LBit4.Text = "CheckBox1"
        Me.LBit4.UseVisualStyleBackColor = True
        '
        'LBit5
        '
        Me.LBit5.AutoSize = True
        Me.LBit5.Location = New System.Drawing.Point(13, 129)
        Me.LBit5.Name = "LBit5"
        Me.LBit5.Size = New System.Drawing.Size(81, 17)
        Me.LBit5.TabIndex = 5
        Me.LBit5.Text = "CheckBox1"
        Me.LBit5.UseVisualStyleBackColor = True
        '
        'LBit6
        '
        Me.LBit6.AutoSize = True
        Me.LBit6.Location = New System.Drawing.Point(13, 152)
        Me.LBit6.Name = "LBit6"
        Me.LBit6.Size = New System.Drawing.Size(81, 17)
        Me.LBit6.TabIndex = 6
        Me.LBit6.Text = "CheckBox1"
        Me.LBit6.UseVisualStyleBackColor = True
        '
        'LBit7
        '
        Me.LBit7.AutoSize = True
        Me.LBit7.Location = New System.Drawing.Point(13, 175)
        Me.LBit7.Name = "LBit7"
        Me.LBit7.Size = New System.Drawing.Size(81, 17)
        Me.LBit7.TabIndex = 7
        Me.LBit7.Text = "CheckBox1"
        Me.LBit7.UseVisualStyleBackColor = True
        '
        'FLowBit7
        '
        Me.FLowBit7.AutoSize = True
        Me.FLowBit7.Location = New System.Drawing.Point(132, 175)
        Me.FLowBit7.Name = "FLowBit7"
        Me.FLowBit7.Size = New System.Drawing.Size(81, 17)
        Me.FLowBit7.TabIndex = 15
        Me.FLowBit7.Text = "CheckBox1"
        Me.FLowBit7.UseVisualStyleBackColor = True
        '
        'FLowBit6
        '
        Me.FLowBit6.AutoSize = True
        Me.FLowBit6.Location = New System.Drawing.Point(132, 152)
        Me.FLowBit6.Name = "FLowBit6"
        Me.FLowBit6.Size = New System.Drawing.Size(81, 17)
        Me.FLowBit6.TabIndex = 14
        Me.FLowBit6.Text = "CheckBox1"
        Me.FLowBit6.UseVisualStyleBackColor = True
        '
        'FLowBit5
        '
        Me.FLowBit5.AutoSize = True
        Me.FLowBit5.Location = New System.Drawing.Point(132, 129)
        Me.FLowBit5.Name = "FLowBit5"
        Me.FLowBit5.Size = New System.Drawing.Size(81, 17)
        Me.FLowBit5.TabIndex = 13
        Me.FLowBit5.Text = "CheckBox1"
        Me.FLowBit5.UseVisualStyleBackColor = True
        '
        'FLowBit4
        '
        Me.FLowBit4.AutoSize = True
        Me.FLowBit4.Location = New System.Drawing.Point(132, 105)
        Me.FLowBit4.Name = "FLowBit4"
        Me.FLowBit4.Size = New System.Drawing.Size(81, 17)
        Me.FLowBit4.TabIndex = 12
        Me.FLowBit4.Text = "CheckBox1"
        Me.FLowBit4.UseVisualStyleBackColor = True
        '
        'FLowBit3
        '
        Me.FLowBit3.AutoSize = True
        Me.FLowBit3.Location = New System.Drawing.Point(132, 82)
        Me.FLowBit3.Name = "FLowBit3"
        Me.FLowBit3.Size = New System.Drawing.Size(81, 17)
        Me.FLowBit3.TabIndex = 11
        Me.FLowBit3.Text = "CheckBox1"
        Me.FLowBit3.UseVisualStyleBackColor = True
        '
        'FLowBit2
        '
        Me.FLowBit2.AutoSize = True
        Me.FLowBit2.Location = New System.Drawing.Point(132, 59)
        Me.FLowBit2.Name = "FLowBit2"
        Me.FLowBit2.Size = New System.Drawing.Size(81, 17)
        Me.FLowBit2.TabIndex = 10
        Me.FLowBit2.Text = "CheckBox1"
        Me.FLowBit2.UseVisualStyleBackColor = True
        '
        'FLowBit1
        '
        Me.FLowBit1.AutoSize = True
        Me.FLowBit1.Location = New System.Drawing.Point(132, 36)
        Me.FLowBit1.Name = "FLowBit1"
        Me.FLowBit1.Size = New System.Drawing.Size(81, 17)
        Me.FLowBit1.TabIndex = 9
        Me.FLowBit1.Text = "CheckBox1"
        Me.FLowBit1.UseVisualStyleBackColor = True
        '
        'FLowBit0
        '
        Me.FLowBit0.AutoSize = True
        Me.FLowBit0.Location = New System.Drawing.Point(132, 13)
        Me.FLowBit0.Name = "FLowBit0"
        Me.FLowBit0.Size = New System.Drawing.Size(81, 17)
        Me.FLowBit0.TabIndex = 8
        Me.FLowBit0.Text = "CheckBox1"
        Me.FLowBit0.UseVisualStyleBackColor = True
        '
        'FHighBit7
        '
        Me.FHighBit7.AutoSize = True
        Me.FHighBit7.Location = New System.Drawing.Point(249, 175)
        Me.FHighBit7.Name = "FHighBit7"
        Me.FHighBit7.Size = New System.Drawing.Size(81, 17)
        Me.FHighBit7.TabIndex = 23
        Me.FHighBit7.Text = "CheckBox1"
        Me.FHighBit7.UseVisualStyleBackColor = True
        '
        'FHighBit6
        '
        Me.FHighBit6.AutoSize = True
        Me.FHighBit6.Location = New System.Drawing.Point(249, 152)
        Me.FHighBit6.Name = "FHighBit6"
        Me.FHighBit6.Size = New System.Drawing.Size(81, 17)
        Me.FHighBit6.TabIndex = 22
        Me.FHighBit6.Text = "CheckBox1"
        Me.FHighBit6.UseVisualStyleBackColor = True
        '
        'FHighBit5
        '
        Me.FHighBit5.AutoSize = True
        Me.FHighBit5.Location = New System.Drawing.Point(249, 129)
        Me.FHighBit5.Name = "FHighBit5"
        Me.FHighBit5.Size = New System.Drawing.Size(81, 17)
        Me.FHighBit5.TabIndex = 21
        Me.FHighBit5.Text = "CheckBox1"
        Me.FHighBit5.UseVisualStyleBackColor = True
        '
        'FHighBit4
        '
        Me.FHighBit4.AutoSize = True
        Me.FHighBit4.Location = New System.Drawing.Point(249, 105)
        Me.FHighBit4.Name = "FHighBit4"
        Me.FHighBit4.Size = New System.Drawing.Size(81, 17)
        Me.FHighBit4.TabIndex = 20
        Me.FHighBit4.Text = "CheckBox1"
        Me.FHighBit4.UseVisualStyleBackColor = True
        '
        'FHighBit3
        '
        Me.FHighBit3.AutoSize = True
        Me.FHighBit3.Location = New System.Drawing.Point(249, 82)
        Me.FHighBit3.Name = "FHighBit3"
        Me.FHighBit3.Size = New System.Drawing.Size(81, 17)
        Me.FHighBit3.TabIndex = 19
        Me.FHighBit3.Text = "CheckBox1"
        Me.FHighBit3.UseVisualStyleBackColor = True
        '
        'FHighBit2
        '
        Me.FHighBit2.AutoSize = True
        Me.FHighBit2.Location = New System.Drawing.Point(249, 59)
        Me.FHighBit2.Name = "FHighBit2"
        Me.FHighBit2.Size = New System.Drawing.Size(81, 17)
        Me.FHighBit2.TabIndex = 18
        Me.FHighBit2.Text = "CheckBox1"
        Me.FHighBit2.UseVisualStyleBackColor = True
        '
        'FHighBit1
        '
        Me.FHighBit1.AutoSize = True
        Me.FHighBit1.Location = New System.Drawing.Point(249, 36)
        Me.FHighBit1.Name = "FHighBit1"
        Me.FHighBit1.Size = New System.Drawing.Size(81, 17)
        Me.FHighBit1.TabIndex = 17
        Me.FHighBit1.Text = "CheckBox1"
        Me.FHighBit1.UseVisualStyleBackColor = True
        '
        'FHighBit0
        '
        Me.FHighBit0.AutoSize = True
        Me.FHighBit0.Location = New System.Drawing.Point(249, 13)
        Me.FHighBit0.Name = "FHighBit0"
        Me.FHighBit0.Size = New System.Drawing.Size(81, 17)
        Me.FHighBit0.TabIndex = 16
        Me.FHighBit0.Text = "CheckBox1"
        Me.FHighBit0.UseVisualStyleBackColor = True
        '
        'FExtBit7
        '
        Me.FExtBit7.AutoSize = True
        Me.FExtBit7.Location = New System.Drawing.Point(383, 175)
        Me.FExtBit7.Name = "FExtBit7"
        Me.FExtBit7.Size = New System.Drawing.Size(81, 17)
        Me.FExtBit7.TabIndex = 31
        Me.FExtBit7.Text = "CheckBox1"
        Me.FExtBit7.UseVisualStyleBackColor = True
        '
        'FExtBit6
        '
        Me.FExtBit6.AutoSize = True
        Me.FExtBit6.Location = New System.Drawing.Point(383, 152)
        Me.FExtBit6.Name = "FExtBit6"
        Me.FExtBit6.Size = New System.Drawing.Size(81, 17)
        Me.FExtBit6.TabIndex = 30
        Me.FExtBit6.Text = "CheckBox1"
        Me.FExtBit6.UseVisualStyleBackColor = True
        '
        'FExtBit5
        '
        Me.FExtBit5.AutoSize = True
        Me.FExtBit5.Location = New System.Drawing.Point(383, 129)
        Me.FExtBit5.Name = "FExtBit5"
        Me.FExtBit5.Size = New System.Drawing.Size(81, 17)
        Me.FExtBit5.TabIndex = 29
        Me.FExtBit5.Text = "CheckBox1"
        Me.FExtBit5.UseVisualStyleBackColor = True
        '
        'FExtBit4
        '
        Me.FExtBit4.AutoSize = True
        Me.FExtBit4.Location = New System.Drawing.Point(383, 105)
        Me.FExtBit4.Name = "FExtBit4"
        Me.FExtBit4.Size = New System.Drawing.Size(81, 17)
        Me.FExtBit4.TabIndex = 28
        Me.FExtBit4.Text = "CheckBox1"
        Me.FExtBit4.UseVisualStyleBackColor = True
        '
        'FExtBit3
        '
        Me.FExtBit3.AutoSize = True
        Me.FExtBit3.Location = New System.Drawing.Point(383, 82)
        Me.FExtBit3.Name = "FExtBit3"
        Me.FExtBit3.Size = New System.Drawing.Size(81, 17)
        Me.FExtBit3.TabIndex = 27
        Me.FExtBit3.Text = "CheckBox1"
        Me.FExtBit3.UseVisualStyleBackColor = True
        '
        'FExtBit2
        '
        Me.FExtBit2.AutoSize = True
        Me.FExtBit2.Location = New System.Drawing.Point(383, 59)
        Me.FExtBit2.Name = "FExtBit2"
        Me.FExtBit2.Size = New System.Drawing.Size(81, 17)
        Me.FExtBit2.TabIndex = 26
        Me.FExtBit2.Text = "CheckBox1"
        Me.FExtBit2.UseVisualStyleBackColor = True
        '
        'FExtBit1
        '
        Me.FExtBit1.AutoSize = True
        Me.FExtBit1.Location = New System.Drawing.Point(383, 36)
        Me.FExtBit1.Name = "FExtBit1"
        Me.FExtBit1.Size = New System.Drawing.Size(81, 17)
        Me.FExtBit1.TabIndex = 25
        Me.FExtBit1.Text = "CheckBox1"
        Me.FExtBit1.UseVisualStyleBackColor = True
        '
        'FExtBit0
        '
        Me.FExtBit0.AutoSize = True
        Me.FExtBit0.Location = New System.Drawing.Point(383, 13)
        Me.FExtBit0.Name = "FExtBit0"
        Me.FExtBit0.Size = New System.Drawing.Size(81, 17)
        Me.FExtBit0.TabIndex = 24
        Me.FExtBit0.Text = "CheckBox1"
        Me.FExtBit0.UseVisualStyleBackColor = True
        '
        'UFF1
        '
        Me.UFF1.FormattingEnabled = True
        Me.UFF1.Location = New System.Drawing.Point(13, 212)
        Me.UFF1.Name = "UFF1"
        Me.UFF1.Size = New System.Drawing.Size(241, 21)
        Me.UFF1.TabIndex = 32
        '
        'UFF2
        '
        Me.UFF2.FormattingEnabled = True
        Me.UFF2.Location = New System.Drawing.Point(13, 239)
        Me.UFF2.Name = "UFF2"
        Me.UFF2.Size = New System.Drawing.Size(241, 21)
        Me.UFF2.TabIndex = 33
        '
        'UFF3
        '
        Me.UFF3.FormattingEnabled = True
        Me.UFF3.Location = New System.Drawing.Point(13, 266)
        Me.UFF3.Name = "UFF3"
        Me.UFF3.Size = New System.Drawing.Size(241, 21)
        Me.UFF3.TabIndex = 34
        '
        'UFF4
        '
        Me.UFF4.FormattingEnabled = True
        Me.UFF4.Location = New System.Drawing.Point(260, 212)
        Me.UFF4.Name = "UFF4"
        Me.UFF4.Size = New System.Drawing.Size(241, 21)
        Me.UFF4.TabIndex = 35
        '
        'UFF5
        '
        Me.UFF5.FormattingEnabled = True
        Me.UFF5.Location = New System.Drawing.Point(260, 239)
        Me.UFF5.Name = "UFF5"
        Me.UFF5.Size = New System.Drawing.Size(241, 21)
        Me.UFF5.TabIndex = 36
        '
        'UFF6
        '
        Me.UFF6.FormattingEnabled = True
        Me.UFF6.Location = New System.Drawing.Point(260, 266)
        Me.UFF6.Name = "UFF6"
        Me.UFF6.Size = New System.Drawing.Size(241, 21)
        Me.UFF6.TabIndex = 37
        '
        'Calib0
        '
        Me.Calib0.AutoSize = True
        Me.Calib0.Location = New System.Drawing.Point(507, 212)
        Me.Calib0.Name = "Calib0"
        Me.Calib0.Size = New System.Drawing.Size(76, 13)
        Me.Calib0.TabIndex = 38
        Me.Calib0.Text = "Kalibrierwert 1:"
        '
        'Calib1
        '
        Me.Calib1.AutoSize = True
        Me.Calib1.Location = New System.Drawing.Point(507, 225)
        Me.Calib1.Name = "Calib1"
        Me.Calib1.Size = New System.Drawing.Size(76, 13)
        Me.Calib1.TabIndex = 39
        Me.Calib1.Text = "Kalibrierwert 2:"
        '
        'Calib2
        '
        Me.Calib2.AutoSize = True
        Me.Calib2.Location = New System.Drawing.Point(507, 239)
        Me.Calib2.Name = "Calib2"
        Me.Calib2.Size = New System.Drawing.Size(76, 13)
        Me.Calib2.TabIndex = 40
        Me.Calib2.Text = "Kalibrierwert 3:"
        '
        'Calib3
        '
        Me.Calib3.AutoSize = True
        Me.Calib3.Location = New System.Drawing.Point(507, 252)
        Me.Calib3.Name = "Calib3"
        Me.Calib3.Size = New System.Drawing.Size(76, 13)
        Me.Calib3.TabIndex = 41
        Me.Calib3.Text = "Kalibrierwert 4:"
        '
        'FuseOK
        '
        Me.FuseOK.Location = New System.Drawing.Point(510, 13)
        Me.FuseOK.Name = "FuseOK"
        Me.FuseOK.Size = New System.Drawing.Size(114, 23)
        Me.FuseOK.TabIndex = 42
        Me.FuseOK.Text = "Set and Close"
        Me.FuseOK.UseVisualStyleBackColor = True
        '
        'FuseReset
        '
        Me.FuseReset.Location = New System.Drawing.Point(510, 123)
        Me.FuseReset.Name = "FuseReset"
        Me.FuseReset.Size = New System.Drawing.Size(114, 23)
        Me.FuseReset.TabIndex = 43
        Me.FuseReset.Text = "Reset"
        Me.FuseReset.UseVisualStyleBackColor = True
        '
        'FuseFlash
        '
        Me.FuseFlash.Location = New System.Drawing.Point(0, 13)
        Me.FuseFlash.Name = "FuseFlash"
        Me.FuseFlash.Size = New System.Drawing.Size(27, 23)
        Me.FuseFlash.TabIndex = 44
        Me.FuseFlash.Text = ">>"
        Me.FuseFlash.UseVisualStyleBackColor = True
        '
        'LabelFlashing
        '
        Me.LabelFlashing.AutoSize = True
        Me.LabelFlashing.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.LabelFlashing.Location = New System.Drawing.Point(29, 18)
        Me.LabelFlashing.Name = "LabelFlashing"
        Me.LabelFlashing.Size = New System.Drawing.Size(72, 13)
        Me.LabelFlashing.TabIndex = 45
        Me.LabelFlashing.Text = "Spc not Used"
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(510, 173)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(114, 21)
        Me.ComboBox1.TabIndex = 46
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(514, 157)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(137, 13)
        Me.Label1.TabIndex = 47
        Me.Label1.Text = "ISP-Speed for CPU-Clock >"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(625, 176)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(26, 13)
        Me.Label2.TabIndex = 48
        Me.Label2.Text = "kHz"
        '
        'FAD
        '
        Me.FAD.Controls.Add(Me.FuseFlash)
        Me.FAD.Controls.Add(Me.LabelFlashing)
        Me.FAD.Location = New System.Drawing.Point(512, 42)
        Me.FAD.Name = "FAD"
        Me.FAD.Size = New System.Drawing.Size(112, 38)
        Me.FAD.TabIndex = 49
        Me.FAD.TabStop = False
        Me.FAD.Text = "Fuses After Dialog"
        '
        'AFP
        '
        Me.AFP.Controls.Add(Me.FuseFinal)
        Me.AFP.Controls.Add(Me.LabelFinal)
        Me.AFP.Location = New System.Drawing.Point(512, 82)
        Me.AFP.Name = "AFP"
        Me.AFP.Size = New System.Drawing.Size(112, 38)
        Me.AFP.TabIndex = 50
        Me.AFP.TabStop = False
        Me.AFP.Text = "Final Fuses"
        '
        'FuseFinal
        '
        Me.FuseFinal.Location = New System.Drawing.Point(0, 13)
        Me.FuseFinal.Name = "FuseFinal"
        Me.FuseFinal.Size = New System.Drawing.Size(27, 23)
        Me.FuseFinal.TabIndex = 44
        Me.FuseFinal.Text = ">>"
        Me.FuseFinal.UseVisualStyleBackColor = True
        '
        'LabelFinal
        '
        Me.LabelFinal.AutoSize = True
        Me.LabelFinal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelFinal.Location = New System.Drawing.Point(29, 18)
        Me.LabelFinal.Name = "LabelFinal"
        Me.LabelFinal.Size = New System.Drawing.Size(72, 13)
        Me.LabelFinal.TabIndex = 45
        Me.LabelFinal.Text = "Spc not Used"
        '
        'FuseMap
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(663, 303)
        Me.ControlBox = False
        Me.Controls.Add(Me.AFP)
        Me.Controls.Add(Me.FAD)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.FuseReset)
        Me.Controls.Add(Me.FuseOK)
        Me.Controls.Add(Me.Calib3)
        Me.Controls.Add(Me.Calib2)
        Me.Controls.Add(Me.Calib1)
        Me.Controls.Add(Me.Calib0)
        Me.Controls.Add(Me.UFF6)
        Me.Controls.Add(Me.UFF5)
        Me.Controls.Add(Me.UFF4)
        Me.Controls.Add(Me.UFF3)
        Me.Controls.Add(Me.UFF2)
        Me.Controls.Add(Me.UFF1)
        Me.Controls.Add(Me.FExtBit7)
        Me.Controls.Add(Me.FExtBit6)
        Me.Controls.Add(Me.FExtBit5)
        Me.Controls.Add(Me.FExtBit4)
        Me.Controls.Add(Me.FExtBit3)
        Me.Controls.Add(Me.FExtBit2)
        Me.Controls.Add(Me.FExtBit1)
        Me.Controls.Add(Me.FExtBit0)
        Me.Controls.Add(Me.FHighBit7)
        Me.Controls.Add(Me.FHighBit6)
        Me.Controls.Add(Me.FHighBit5)
        Me.Controls.Add(Me.FHighBit4)
        Me.Controls.Add(Me.FHighBit3)
        Me.Controls.Add(Me.FHighBit2)
        Me.Controls.Add(Me.FHighBit1)
        Me.Controls.Add(Me.FHighBit0)
        Me.Controls.Add(Me.FLowBit7)
        Me.Controls.Add(Me.FLowBit6)
        Me.Controls.Add(Me.FLowBit5)
        Me.Controls.Add(Me.FLowBit4)
        Me.Controls.Add(Me.FLowBit3)
        Me.Controls.Add(Me.FLowBit2)
        Me.Controls.Add(Me.FLowBit1)
        Me.Controls.Add(Me.FLowBit0)
        Me.Controls.Add(Me.LBit7)
        Me.Controls.Add(Me.LBit6)
        Me.Controls.Add(Me.LBit5)
        Me.Controls.Add(Me.LBit4)
        Me.Controls.Add(Me.LBit3)
        Me.Controls.Add(Me.LBit2)
        Me.Controls.Add(Me.LBit1)
        Me.Controls.Add(Me.LBit0)
        Me.Name = "FuseMap"
        Me.Text = "Fuse Map"
        Me.FAD.ResumeLayout(False)
        Me.FAD.PerformLayout()
        Me.AFP.ResumeLayout(False)
        Me.AFP.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LBit0 As System.Windows.Forms.CheckBox
    Friend WithEvents LBit1 As System.Windows.Forms.CheckBox
    Friend WithEvents LBit2 As System.Windows.Forms.CheckBox
    Friend WithEvents LBit3 As System.Windows.Forms.CheckBox
    Friend WithEvents LBit4 As System.Windows.Forms.CheckBox
    Friend WithEvents LBit5 As System.Windows.Forms.CheckBox
    Friend WithEvents LBit6 As System.Windows.Forms.CheckBox
    Friend WithEvents LBit7 As System.Windows.Forms.CheckBox
    Friend WithEvents FLowBit7 As System.Windows.Forms.CheckBox
    Friend WithEvents FLowBit6 As System.Windows.Forms.CheckBox
    Friend WithEvents FLowBit5 As System.Windows.Forms.CheckBox
    Friend WithEvents FLowBit4 As System.Windows.Forms.CheckBox
    Friend WithEvents FLowBit3 As System.Windows.Forms.CheckBox
    Friend WithEvents FLowBit2 As System.Windows.Forms.CheckBox
    Friend WithEvents FLowBit1 As System.Windows.Forms.CheckBox
    Friend WithEvents FLowBit0 As System.Windows.Forms.CheckBox
    Friend WithEvents FHighBit7 As System.Windows.Forms.CheckBox
    Friend WithEvents FHighBit6 As System.Windows.Forms.CheckBox
    Friend WithEvents FHighBit5 As System.Windows.Forms.CheckBox
    Friend WithEvents FHighBit4 As System.Windows.Forms.CheckBox
    Friend WithEvents FHighBit3 As System.Windows.Forms.CheckBox
    Friend WithEvents FHighBit2 As System.Windows.Forms.CheckBox
    Friend WithEvents FHighBit1 As System.Windows.Forms.CheckBox
    Friend WithEvents FHighBit0 As System.Windows.Forms.CheckBox
    Friend WithEvents FExtBit7 As System.Windows.Forms.CheckBox
    Friend WithEvents FExtBit6 As System.Windows.Forms.CheckBox
    Friend WithEvents FExtBit5 As System.Windows.Forms.CheckBox
    Friend WithEvents FExtBit4 As System.Windows.Forms.CheckBox
    Friend WithEvents FExtBit3 As System.Windows.Forms.CheckBox
    Friend WithEvents FExtBit2 As System.Windows.Forms.CheckBox
    Friend WithEvents FExtBit1 As System.Windows.Forms.CheckBox
    Friend WithEvents FExtBit0 As System.Windows.Forms.CheckBox
    Friend WithEvents UFF1 As System.Windows.Forms.ComboBox
    Friend WithEvents UFF2 As System.Windows.Forms.ComboBox
    Friend WithEvents UFF3 As System.Windows.Forms.ComboBox
    Friend WithEvents UFF4 As System.Windows.Forms.ComboBox
    Friend WithEvents UFF5 As System.Windows.Forms.ComboBox
    Friend WithEvents UFF6 As System.Windows.Forms.ComboBox
    Friend WithEvents Calib0 As System.Windows.Forms.Label
    Friend WithEvents Calib1 As System.Windows.Forms.Label
    Friend WithEvents Calib2 As System.Windows.Forms.Label
    Friend WithEvents Calib3 As System.Windows.Forms.Label
    Friend WithEvents FuseOK As System.Windows.Forms.Button
    Friend WithEvents FuseReset As System.Windows.Forms.Button
    Friend WithEvents FuseFlash As System.Windows.Forms.Button
    Friend WithEvents LabelFlashing As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FAD As System.Windows.Forms.GroupBox
    Friend WithEvents AFP As System.Windows.Forms.GroupBox
    Friend WithEvents FuseFinal As System.Windows.Forms.Button
    Friend WithEvents LabelFinal As System.Windows.Forms.Label
End Class
