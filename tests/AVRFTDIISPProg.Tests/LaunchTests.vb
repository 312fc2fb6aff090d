Imports AVR_FTDI_ISP_Prog.Project

''' <summary>
''' The launch modes: the built program started with its arguments, as AVR Studio or the file
''' association start it, on files the test writes; read back are the files it leaves, the
''' registry and the target's memories kept by the stand-in.
''' </summary>
Public Class LaunchTests
    Private Const MessageBox As String = "AVR FTDI ISP-Prog"
    Private ReadOnly StdTemplate As String = Session.StdTemplate

    ' A start without arguments shows the main window and the adapter dialog with
    ' the stand-in's FT232R; choosing the template with another serial number and keeping the
    ' adapter's (Abbrechen) saves the adapter's identification.
    <Fact>
    Public Sub ManualStartListsAdapterAndConnects()
        Using Run As New Launch()
            Put(Run.Folder, "Data.tpl", StdTemplate.Replace("A6000001", "X1"))
            Run.Start()
            Assert.True(Run.Window("AVR FTDI ISP-Programmer V0.21") <> "", Run.Errors.ToString())
            Run.ActivateFirstTemplate()
            Run.Key(MessageBox, "Escape")
            Run.Click("Aktiviren")
            Assert.Contains("FT232RSeriennummer = A6000001", File.ReadAllText(Run.Folder & "/Data.tpl"))
            Assert.False(Run.Program.HasExited, Run.Errors.ToString())
        End Using
    End Sub

    ' As administrator the first start registers the .fuses association (its key there
    ' already, without UserChoice) and two tools in each AVR Studio; a second start adds none.
    <Fact>
    Public Sub FirstStartRegistersOnce()
        Using Run As New Launch()
            Dim Studio50 As String = Run.HomeDir & "/.mono/registry/CurrentUser/software/atmel/avrstudio/5.0/external tools"
            Dim Studio51 As String = Run.HomeDir & "/.mono/registry/CurrentUser/software/atmel/avrstudio51/5.1/external tools"
            Directory.CreateDirectory(Studio50)
            Directory.CreateDirectory(Studio51)
            Dim Association As String = Run.HomeDir & "/.mono/registry/CurrentUser/software/microsoft/windows/currentversion/explorer/fileexts/.fuses"
            Directory.CreateDirectory(Association)
            For Round As Integer = 1 To 2
                Run.Start()
                If Round = 1 Then
                    Run.Key(MessageBox, "Return")
                    Run.Key(MessageBox, "Return")
                End If
                Assert.NotEqual("", Run.Window("FT 232 R Setup"))
                ' Mono writes changed registry keys out a few seconds later.
                Threading.Thread.Sleep(5000)
                Run.Program.Kill()
                Run.Program.WaitForExit()
            Next
            For Each Tools As String In {Studio50, Studio51}
                Dim Values As String = File.ReadAllText(Tools & "/values.xml").Replace(vbLf, " ")
                Assert.Contains("name=""ToolNumKeys"" type=""int"">2<", Values)
                Assert.Contains("$(ProjectDir) $(ProjectFileName) Clean", Values)
                Assert.Contains(Run.Folder & "\AVR FTDI ISP-Prog.exe", Values)
            Next
            Assert.Contains("AVR FTDI ISP-Prog.exe", File.ReadAllText(Association & "/values.xml"))
            Assert.Contains("Applications\AVR FTDI ISP-Prog.exe", File.ReadAllText(Association & "/userchoice/values.xml"))
            Assert.Contains("&quot;" & Run.Folder & "\AVR FTDI ISP-Prog.exe&quot; &quot;%1&quot;",
                            File.ReadAllText("/etc/mono/registry/ClassesRoot/applications/avr ftdi isp-prog.exe/shell/open/command/values.xml"))
        End Using
    End Sub

    ' A .fuses file is replayed without dialogs: the flash fuses are set (here EESAVE,
    ' so the erase keeps the EEPROM), the chip erased, EEPROM and flash written; closing restores
    ' the fuses.
    <Fact>
    Public Sub FusesFileIsReplayed()
        Using Run As New Launch()
            Dim Target(8707) As Byte
            For i As Integer = 0 To 8703 : Target(i) = &HFF : Next
            Target(8192 + 100) = &H5A
            Target(8704) = &HFF : Target(8705) = &HE1 : Target(8706) = &HD9 : Target(8707) = &HFF
            File.WriteAllBytes(Run.TargetFile, Target)
            Put(Run.Folder, "p/blink.aps", Aps("ATmega8"))
            Put(Run.Folder, "p/blink.hex", FlashHex(&H1234))
            Put(Run.Folder, "p/blink.eep", EEPROMHex)
            Dim Settings As String = Put(Run.Folder, "p/blink.fuses", Fuses("Std", "E1").Replace("FF_HighFuseBits = D9", "FF_HighFuseBits = D1"))
            Run.Start(Settings)
            Assert.True(Run.Ended(), Run.Errors.ToString())
            Assert.Equal(&H1234, Run.Flash(3))
            Assert.Equal(&H11, CInt(Run.EEPROM(0)))
            Assert.Equal(&H5A, CInt(Run.EEPROM(100)))
            Assert.Equal(&HD9, CInt(Run.Fuse(2)))
        End Using
    End Sub

    ' An AVR Studio 4 project asks the adapter and fuse dialogs, writes blink.fuses and
    ' flashes.
    <Fact>
    Public Sub StudioFourProjectAsksAndFlashes()
        Using Run As New Launch()
            Put(Run.Folder, "Data.tpl", StdTemplate)
            Dim Project As String = Put(Run.Folder, "p/blink.aps", Aps("ATmega8"))
            Put(Run.Folder, "p/blink.hex", FlashHex(&H5678))
            Run.Start(Project)
            Run.ActivateFirstTemplate()
            Run.Click("Set and Close")
            Run.Key(MessageBox, "Return")
            Assert.True(Run.Ended(), Run.Errors.ToString())
            Assert.Contains("TplName = Std", File.ReadAllText(Run.Folder & "/p/blink.fuses"))
            Assert.Equal(&H5678, Run.Flash(3))
        End Using
    End Sub

    ' An AVR Studio 5 project: the first Compile Include names the files, <avrdevice> the
    ' part, the configuration folder with the newest hex is taken; the saved .fuses is replayed.
    <Fact>
    Public Sub StudioFiveProjectTakesNewestConfiguration()
        Using Run As New Launch()
            Dim Folder As String = Path.GetDirectoryName(Put(Run.Folder, "p/blink.asmproj", Asmproj)) & "/"
            File.SetLastWriteTime(Put(Folder, "Debug/blink.hex", FlashHex(&H1111)), Now.AddHours(-1))
            Put(Folder, "Release/blink.hex", FlashHex(&H2222))
            Put(Folder, "Release/blink.eep", EEPROMHex)
            Put(Folder, "blink.fuses", Fuses("Std", "E4"))
            Run.Start(Folder, "blink.asmproj")
            Assert.True(Run.Ended(), Run.Errors.ToString())
            Assert.Equal(&H2222, Run.Flash(3))
            Assert.Equal(&H44, CInt(Run.EEPROM(3)))
        End Using
    End Sub

    ' "Clean" drops the saved .fuses and asks the settings again.
    <Fact>
    Public Sub CleanAsksSettingsAgain()
        Using Run As New Launch()
            Put(Run.Folder, "Data.tpl", StdTemplate)
            Dim Folder As String = Path.GetDirectoryName(Put(Run.Folder, "p/blink.asmproj", Asmproj)) & "/"
            Put(Folder, "Release/blink.hex", FlashHex(&H3333))
            Put(Folder, "blink.fuses", Fuses("Alt", "E4"))
            Run.Start(Folder, "blink.asmproj", "Clean")
            Run.ActivateFirstTemplate()
            Run.Click("Set and Close")
            Run.Key(MessageBox, "Return")
            Assert.True(Run.Ended(), Run.Errors.ToString())
            Assert.Contains("TplName = Std", File.ReadAllText(Folder & "blink.fuses"))
            Assert.Equal(&H3333, Run.Flash(3))
        End Using
    End Sub

    ' Wrong launches end in a message, not in a crash; a file that is no .fuses or .aps
    ' closes the program.
    <Fact>
    Public Sub WrongLaunchesShowAMessage()
        Using Run As New Launch()
            Dim Folder As String = Path.GetDirectoryName(Put(Run.Folder, "p/blink.aps", Aps("ATmega16"))) & "/"
            Put(Folder, "blink.hex", FlashHex(&H1))
            Put(Folder, "blink.fuses", Fuses("Std", "E1"))
            Put(Folder, "nohex.aps", Aps("ATmega8"))
            For Each Args As String() In {New String() {Put(Folder, "notes.txt", "")},
                                          New String() {Folder, "blink.asmproj", "Sauber"},
                                          New String() {Folder, "missing.asmproj"},
                                          New String() {Folder & "nohex.aps"},
                                          New String() {Folder & "blink.fuses"}}
                Run.Start(Args)
                Run.Key(MessageBox, "Return")
                Threading.Thread.Sleep(1000)
                If Args(0).EndsWith(".txt") Then Assert.True(Run.Ended())
                Assert.DoesNotContain("Exception", Run.Errors.ToString())
                If Not Run.Program.HasExited Then Run.Program.Kill()
            Next
            Assert.False(File.Exists(Run.TargetFile))
        End Using
    End Sub

    ' "Abbrechen" in the adapter dialog without a previous adapter ends the program.
    <Fact>
    Public Sub CancelWithoutAdapterEndsProgram()
        Using Run As New Launch()
            Run.Start()
            Run.Click("Abbrechen")
            Assert.True(Run.Ended(), Run.Errors.ToString())
            Assert.False(File.Exists(Run.TargetFile))
        End Using
    End Sub

    ' The project's adapter is there twice; "Komplet Abbrechen" in the adapter choice ends
    ' the program before anything reaches the target.
    <Fact>
    Public Sub CompleteCancelEndsProgram()
        Using Run As New Launch()
            Put(Run.Folder, "p/blink.aps", Aps("ATmega8"))
            Put(Run.Folder, "p/blink.hex", FlashHex(&H1234))
            Run.StartWith("FT232R USB UART;FT232R USB UART", Put(Run.Folder, "p/blink.fuses", Fuses("Std", "E1")))
            Run.Click("Komplet Abbrechen")
            Assert.True(Run.Ended(), Run.Errors.ToString())
            Assert.False(File.Exists(Run.TargetFile))
        End Using
    End Sub

    ' Without an FT232R the program says so and closes.
    <Fact>
    Public Sub NoAdapterClosesProgram()
        Using Run As New Launch()
            Run.StartWith("")
            Run.Key(MessageBox, "Return")
            Assert.True(Run.Ended(), Run.Errors.ToString())
        End Using
    End Sub
End Class
