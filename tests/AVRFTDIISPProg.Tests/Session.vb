Imports AVR_FTDI_ISP_Prog.Gui

''' <summary>
''' The program in this process: its main window, the stand-in with two adapters, and the steps a
''' user takes to reach a state (adapter activated, target opened, fuse setup passed).
''' </summary>
Friend Module Session
    Public Const Adapter1 As String = "FT232R USB UART"
    Public Const Adapter2 As String = "Zweiter FT232R"
    Public ReadOnly StdTemplate As String = Template("Std", "RXD (D1)", "TXD (D0)", Adapter1, "A6000001", False)
    Public ReadOnly Files As String = Path.Combine(Path.GetTempPath(), "avr-isp-files-" & Guid.NewGuid().ToString("N"))
    Private Shown As AVR_FTDI

    Public Function Template(ByVal Name As String, ByVal MISO As String, ByVal MOSI As String, ByVal Description As String,
                             ByVal Serial As String, ByVal Reconfig As Boolean) As String
        Return "TplName = " & Name & vbCrLf & "FT232RBeschreibung = " & Description & vbCrLf & "FT232RSeriennummer = " & Serial & vbCrLf &
            "MISO = " & MISO & vbCrLf & "MOSI = " & MOSI & vbCrLf & "SCK = RTS (D2)" & vbCrLf & "Reset = DTR (D4)" & vbCrLf &
            "VCC = Optional" & vbCrLf & "CLK6 = Optional" & vbCrLf & "CLK12 = CBUS1" & vbCrLf & "Reconfig = " & Reconfig.ToString & vbCrLf
    End Function

    Public ReadOnly Property Main As AVR_FTDI
        Get
            Return Forms.AVR_FTDI
        End Get
    End Property

    Public ReadOnly Property Started As Boolean
        Get
            Return Shown IsNot Nothing AndAlso Not Shown.IsDisposed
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
    ''' Shows the main window, as a new start of the program where it was closed, with Data.tpl
    ''' holding the templates Std, Vertauscht (MISO and MOSI swapped), Fremd (another serial number)
    ''' and Reconf (another description, Reconfig). Its command line is the test runner's, so
    ''' AVR_FTDI_Shown ends with "Illegale Aufrufparameter !" and the window is left in manual use.
    ''' </summary>
    Public Sub Start()
        If Started Then Exit Sub
        If Shown IsNot Nothing Then Run(Sub()
                                            Forms.FT232R.Dispose()
                                            Forms.FuseMap.Dispose()
                                            Forms.FT232Select.Dispose()
                                        End Sub)
        Directory.CreateDirectory(Files)
        Environment.SetEnvironmentVariable("FTD2XX_STUB_DEVICES", Adapter1 & ";" & Adapter2)
        File.WriteAllText(Home & "Data.tpl", StdTemplate & Template("Vertauscht", "TXD (D0)", "RXD (D1)", Adapter1, "A6000001", False) &
                          Template("Fremd", "RXD (D1)", "TXD (D0)", Adapter1, "X9", False) &
                          Template("Reconf", "RXD (D1)", "TXD (D0)", "Mein Programmer", "A6000001", True))
        Dim Before As Integer = Messages.Count
        Run(Sub()
                Shown = Main
                Main.Show()
            End Sub)
        Assert.True(WaitFor(Function() Messages.Skip(Before).Contains("Illegale Aufrufparameter !")))
    End Sub

    ''' <summary>
    ''' "All Lines off" where a target is open, then the adapter dialog ("o") with the first
    ''' adapter and template Name.
    ''' </summary>
    Public Sub Connect(Optional ByVal Name As String = "Std")
        Forget()
        Start()
        Run(Sub() Main.Show())
        Run(Sub() If Main.AVRLinesOff.Visible Then Main.AVRLinesOff.PerformClick())
        Fill(Sub(F)
                 Forms.FT232R.CB_Devices.SelectedIndex = 0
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
        Assert.True(Read(Function() Main.AVR_Fuses.Visible), Right(InfoText(), 300))
    End Sub

    ''' <summary>
    ''' Opens the target and passes the fuse setup with "Set and Close" at 16 kHz, confirming the
    ''' low speed.
    ''' </summary>
    Public Sub Unlock()
        OpenTarget()
        Fill(Sub(F)
                 Forms.FuseMap.ComboBox1.Text = "16"
                 Forms.FuseMap.FuseOK.PerformClick()
             End Sub)
        Reply("OK")
        Run(Sub() Main.AVR_Fuses.PerformClick())
        Assert.True(Read(Function() Main.AVR_FLASHread.Visible))
    End Sub

    ''' <summary>
    ''' Loads a file through the button's file dialog. My.Forms keeps default instances per thread,
    ''' so the button is taken on the UI thread.
    ''' </summary>
    Public Sub Load(ByVal Button As Func(Of AVR_FTDI, Button), ByVal FileName As String)
        PickFile(FileName)
        Run(Sub() Button(Main).PerformClick())
    End Sub

    ''' <summary>
    ''' Runs Action with the ATmega8 description file changed from Text to Changed, the target
    ''' opened anew with it; the file is put back afterwards.
    ''' </summary>
    Public Sub WithDescription(ByVal Text As String, ByVal Changed As String, ByVal Action As Action)
        Dim Original As String = File.ReadAllText(Home & "1E9307.dev")
        Try
            File.WriteAllText(Home & "1E9307.dev", Original.Replace(Text, Changed))
            Unlock()
            Action()
        Finally
            File.WriteAllText(Home & "1E9307.dev", Original)
        End Try
    End Sub

    Public Function InfoText() As String
        Return Read(Function() Main.InfoBox.Text)
    End Function
End Module
