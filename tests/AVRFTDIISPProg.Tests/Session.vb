Imports AVR_FTDI_ISP_Prog.Gui

''' <summary>
''' The program in this process: its main window started once, the stand-in with two adapters, and
''' the steps a user takes to reach a state (adapter activated, target opened, fuse setup passed).
''' </summary>
Friend Module Session
    Public Const Adapter1 As String = "FT232R USB UART"
    Public Const Adapter2 As String = "Zweiter FT232R"
    Public Const StdTemplate As String = "TplName = Std" & vbCrLf & "FT232RBeschreibung = FT232R USB UART" & vbCrLf &
        "FT232RSeriennummer = A6000001" & vbCrLf & "MISO = RXD (D1)" & vbCrLf & "MOSI = TXD (D0)" & vbCrLf &
        "SCK = RTS (D2)" & vbCrLf & "Reset = DTR (D4)" & vbCrLf & "VCC = Optional" & vbCrLf & "CLK6 = Optional" & vbCrLf &
        "CLK12 = Optional" & vbCrLf & "Reconfig = False" & vbCrLf
    Public Started As Boolean

    Public ReadOnly Property Main As AVR_FTDI
        Get
            Return Forms.AVR_FTDI
        End Get
    End Property

    ''' <summary>
    ''' The folder the program takes as its own (Application.StartupPath).
    ''' </summary>
    Public ReadOnly Property Home As String
        Get
            Return Read(Function() Application.StartupPath) & "/"
        End Get
    End Property

    ''' <summary>
    ''' Shows the main window once, with Data.tpl holding the template Std. Its command line is the
    ''' test host's, so AVR_FTDI_Shown ends with "Illegale Aufrufparameter !" and the window is left
    ''' in manual use.
    ''' </summary>
    Public Sub Start()
        If Started Then Exit Sub
        Started = True
        Environment.SetEnvironmentVariable("FTD2XX_STUB_DEVICES", Adapter1 & ";" & Adapter2)
        File.WriteAllText(Home & "Data.tpl", StdTemplate)
        Run(Sub() Main.Show())
        Assert.True(WaitFor(Function() Messages.Contains("Illegale Aufrufparameter !")))
    End Sub

    ''' <summary>
    ''' "All Lines off" where a target is open, then the adapter dialog ("o") with template Name.
    ''' </summary>
    Public Sub Connect(Optional ByVal Name As String = "Std")
        Start()
        Run(Sub() Main.Show())
        Run(Sub() If Main.AVRLinesOff.Visible Then Main.AVRLinesOff.PerformClick())
        Fill(Sub(F)
                 Forms.FT232R.CB_Template.Text = Name
                 Forms.FT232R.B_Aktiviren.PerformClick()
             End Sub)
        Run(Sub() Main.Button1.PerformClick())
        Assert.True(Read(Function() Main.AVR_open.Visible))
    End Sub

    ''' <summary>
    ''' Connects and opens the target ("AVR öffnen").
    ''' </summary>
    Public Sub OpenTarget()
        Connect()
        Run(Sub() Main.AVR_open.PerformClick())
        Assert.True(Read(Function() Main.AVR_Fuses.Visible), InfoText() & String.Join("|", Messages))
    End Sub

    ''' <summary>
    ''' Opens the target and passes the fuse setup with "Set and Close", confirming the low speed.
    ''' </summary>
    Public Sub Unlock()
        OpenTarget()
        Fill(Sub(F) Forms.FuseMap.FuseOK.PerformClick())
        Reply("OK")
        Run(Sub() Main.AVR_Fuses.PerformClick())
        Assert.True(Read(Function() Main.AVR_FLASHread.Visible))
    End Sub

    Public Function InfoText() As String
        Return Read(Function() Main.InfoBox.Text)
    End Function
End Module
