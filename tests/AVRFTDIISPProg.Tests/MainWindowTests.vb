Imports AVR_FTDI_ISP_Prog.Gui
Imports AVR_FTDI_ISP_Prog.Project
Imports AVR_FTDI_ISP_Prog.Session

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The main window, clicked through in this process with the stand-in's ATmega8.
''' </summary>
Public Class MainWindowTests

    ' Aktivate_Template: "o" reselects the adapter; the template's pins show in the
    ' main window, its CBUS clock is programmed into the adapter and the target answers.
    <Fact>
    Public Sub ReselectAdapterShowsPinsAndConnects()
        Connect()
        Assert.Contains("Connect OK !", InfoText())
        Assert.Equal(Adapter1, ATMEL_ISP.FT_Description)
        Assert.Equal("RXD (D1)", Read(Function() Main.MISO_z.Text))
        Assert.Equal("DTR (D4)", Read(Function() Main.Reset_z.Text))
        Dim Adapter As New FTD2XX_NET.FTDI.FT232R_EEPROM_STRUCTURE
        ATMEL_ISP.FT_Device.ReadFT232REEPROM(Adapter)
        Assert.Equal(FTD2XX_NET.FTDI.FT_CBUS_OPTIONS.FT_CBUS_CLK12, Adapter.Cbus1)
        Assert.Equal(&H15, CInt(ATMEL_ISP.FT_IOMask))
        OpenTarget()
    End Sub

    ' The target opens as ATmega8 with its fuse, lock and calibration bytes.
    <Fact>
    Public Sub OpenTargetReadsSignatureAndFuses()
        OpenTarget()
        Assert.Contains("ATmega8 ist geöffnet !!!", InfoText())
        Assert.Equal(&HE1, CInt(ATMEL_ISP.AT_FLowBit_Last))
        Assert.Equal(&HD9, CInt(ATMEL_ISP.AT_FHighBit_Last))
        Assert.Equal(&HFF, CInt(ATMEL_ISP.AT_LBit_Last))
        Assert.Equal(&HA7, CInt(ATMEL_ISP.AVR.VolCalib0))
    End Sub

    ' Opening fails: a target that does not answer (MISO and MOSI swapped) and an unknown
    ' signature end in a message, the target stays closed.
    <Fact>
    Public Sub OpenTargetFailures()
        Connect("Vertauscht")
        Dim Before As Integer = Messages.Count
        Run(Sub() Main.AVR_open.PerformClick())
        Assert.StartsWith("Fehler Beim Öffnen ! Antwort: ", Messages.Skip(Before).Single())
        Assert.False(Read(Function() Main.AVR_Fuses.Visible))

        Dim Description As String = Home & "1E9307.dev"
        File.Move(Description, Description & ".weg")
        Try
            Connect()
            Run(Sub() Main.AVR_open.PerformClick())
        Finally
            File.Move(Description & ".weg", Description)
        End Try
        Assert.Equal("Das Device mit der Signatur 1E9307 ist unbekannt !", Messages.Last())
        Assert.False(Read(Function() Main.AVR_Fuses.Visible))
    End Sub

    ' The fuse dialog with the ATmega8 description file: named boxes, SPIEN and RSTDISBL locked,
    ' the calibration bytes, and in each preset list the entry that matches the fuses read.
    <Fact>
    Public Sub FuseDialogShowsNamedBitsCalibrationAndPresets()
        OpenTarget()
        Dim Seen As New Dictionary(Of String, String)
        Fill(Sub(F)
                 Dim M As FuseMap = Forms.FuseMap
                 Seen("SPIEN") = M.FHighBit5.Text & M.FHighBit5.Enabled
                 Seen("RSTDISBL") = M.FHighBit7.Text & M.FHighBit7.Enabled
                 Seen("BODEN") = M.FLowBit6.Text & M.FLowBit6.Enabled & M.FLowBit6.Checked
                 Seen("LBit6") = M.LBit6.Visible.ToString
                 Seen("FExtBit0") = M.FExtBit0.Visible.ToString
                 Seen("Calib") = M.Calib0.Text & "|" & M.Calib3.Text
                 Seen("UFF") = M.UFF1.Text & "|" & M.UFF2.Text & "|" & M.UFF3.Text & "|" & M.UFF4.Text & "|" & M.UFF5.Visible
                 F.Close()
             End Sub)
        Run(Sub() Main.AVR_Fuses.PerformClick())
        Assert.Equal("SPIENFalse", Seen("SPIEN"))
        Assert.Equal("RSTDISBLFalse", Seen("RSTDISBL"))
        Assert.Equal("BODENTrueFalse", Seen("BODEN"))
        Assert.Equal("False", Seen("LBit6"))
        Assert.Equal("False", Seen("FExtBit0"))
        Assert.Equal("1 MHz CalibrierByte: A7|8 MHz CalibrierByte: AD", Seen("Calib"))
        Assert.Equal("Interner RC 1 MHz|Brown-out aus|Bootbereich 1024 Worte|Kein Speicherschutz|False", Seen("UFF"))
    End Sub

    ' The presets both ways: a chosen preset sets exactly its bits' boxes; a changed box
    ' shows the preset that now matches, "Unbekannt" where none does.
    <Fact>
    Public Sub PresetsFollowCheckboxesBothWays()
        OpenTarget()
        Dim Before, After As Boolean() : Dim Shown As New List(Of String)
        Fill(Sub(F)
                 Dim M As FuseMap = Forms.FuseMap
                 Dim Boxes As CheckBox() = {M.FLowBit0, M.FLowBit1, M.FLowBit2, M.FLowBit3, M.FLowBit4, M.FLowBit5, M.FLowBit6, M.FLowBit7,
                                            M.FHighBit0, M.FHighBit3, M.LBit0, M.LBit1}
                 M.FLowBit0.Checked = False : M.FLowBit1.Checked = True : M.FLowBit2.Checked = True : M.FLowBit3.Checked = True
                 Before = Boxes.Select(Function(B) B.Checked).ToArray()
                 M.UFF1.SelectedIndex = 4
                 After = Boxes.Select(Function(B) B.Checked).ToArray()
                 Shown.Add(M.UFF1.Text)
                 M.FLowBit6.Checked = True
                 Shown.Add(M.UFF2.Text)
                 M.FLowBit0.Checked = False
                 Shown.Add(M.UFF1.Text)
                 F.Close()
             End Sub)
        Run(Sub() Main.AVR_Fuses.PerformClick())
        ' CKSEL 0100: boxes 0, 1 and 3 checked (bit 0), box 2 not; the other boxes as they were.
        Assert.Equal({True, True, False, True}, After.Take(4).ToArray())
        Assert.Equal(Before.Skip(4).ToArray(), After.Skip(4).ToArray())
        Assert.Equal({"Interner RC 8 MHz", "Brown-out 2,7 V", "Unbekannt"}, Shown.ToArray())
    End Sub

    ' "Fuses After Dialog >>" takes the boxes, Set and Close writes them and they
    ' read back; "All Lines off" restores the final set once and offers "AVR öffnen" again. A
    ' lock bit the chip lacks does not read back: message, the dialog stays open, the speed kept.
    <Fact>
    Public Sub FlashFusesAreWrittenAndRestoredByAllLinesOff()
        OpenTarget()
        Fill(Sub(F)
                 Dim M As FuseMap = Forms.FuseMap
                 M.FuseFinal.PerformClick()
                 M.FLowBit6.Checked = True
                 M.FuseFlash.PerformClick()
                 M.ComboBox1.Text = "1000"
                 M.FuseOK.PerformClick()
             End Sub)
        Run(Sub() Main.AVR_Fuses.PerformClick())
        Assert.Equal(&HA1, CInt(ATMEL_ISP.AT_FLowBit_Last))
        Assert.Equal(1000, ATMEL_ISP.AT_Speed)
        Assert.True(ATMEL_ISP.FT_FuseReprog)
        Run(Sub() Main.AVRLinesOff.PerformClick())
        Assert.Equal(&HE1, CInt(ATMEL_ISP.AT_FLowBit_Last))
        Assert.False(ATMEL_ISP.FT_FuseReprog)
        Assert.Equal(ATMEL_ISP.AT_SecSpeed, ATMEL_ISP.AT_Speed)
        Assert.True(Read(Function() Main.AVR_open.Visible And Main.Button1.Enabled))

        WithDescription("LBit5 = BLB12", "LBit5 = BLB12" & vbLf & "LBit6 = LB6",
            Sub()
                Dim StillOpen As Boolean
                Fill(Sub(F)
                         Forms.FuseMap.LBit6.Checked = True
                         Forms.FuseMap.FuseFlash.PerformClick()
                         Forms.FuseMap.ComboBox1.Text = "1000"
                         Forms.FuseMap.FuseOK.PerformClick()
                         StillOpen = F.Visible
                         F.Close()
                     End Sub)
                Run(Sub() Main.AVR_Fuses.PerformClick())
                Assert.True(StillOpen)
                Assert.Equal("! Fehler - Lock-Bits nicht programmierbar !", Messages.Last())
                Assert.Equal(16, ATMEL_ISP.AT_Speed)
            End Sub)
    End Sub

    ' The speed check: below 500 kHz it asks, and Cancel keeps the dialog open.
    <Fact>
    Public Sub LowSpeedAsks()
        OpenTarget()
        Dim StillOpen As Boolean
        Fill(Sub(F)
                 Forms.FuseMap.ComboBox1.Text = "128"
                 Forms.FuseMap.FuseOK.PerformClick()
                 StillOpen = F.Visible
                 F.Close()
             End Sub)
        Reply("Cancel")
        Run(Sub() Main.AVR_Fuses.PerformClick())
        Assert.True(StillOpen)
        Assert.StartsWith("Es ist eine sehr niedrige Programmiergeschwindigkeit gewählt", Messages.Last())
    End Sub

    ' "AVR Erase" blanks the flash.
    <Fact>
    Public Sub EraseBlanksFlash()
        Unlock()
        EraseAndWrite("erase.hex", &H1234)
        Run(Sub() Main.AVREras.PerformClick())
        Run(Sub() Main.AVR_FLASHread.PerformClick())
        Assert.Contains("ATmega8 ist gelöscht !!!", InfoText())
        Assert.Equal(&HFFFF, CInt(ATMEL_ISP.AVR.FLASHBuffer(3)))
    End Sub

    ' "AVR-FLASH lesen" fills the buffer from the target and dumps it.
    <Fact>
    Public Sub ReadFlashFillsBufferAndDump()
        Unlock()
        EraseAndWrite("read.hex", &H4711)
        Load(Function(M) M.FLASH_open, Put(Files, "other.hex", FlashHex(&H1)))
        Run(Sub() Main.AVR_FLASHread.PerformClick())
        Assert.Equal(&H4711, CInt(ATMEL_ISP.AVR.FLASHBuffer(3)))
        Assert.Contains("00000: 940C 0034 940C 4711 FFFF", InfoText())
    End Sub

    ' "AVR-EEPROM lesen" fills the buffer from the target and dumps it.
    <Fact>
    Public Sub ReadEEPROMFillsBufferAndDump()
        Unlock()
        Load(Function(M) M.EEPROM_open, Put(Files, "read.eep", EEPROMHex))
        Run(Sub() Main.AVR_EEPROMwrite.PerformClick())
        Load(Function(M) M.EEPROM_open, Put(Files, "other.eep", IntelHex(1, 2, 3, 4)))
        Run(Sub() Main.AVR_EEPROMread.PerformClick())
        Assert.Equal(&H11, CInt(ATMEL_ISP.AVR.EEPROMBuffer(0)))
        Assert.Contains("00000: 11 22 33 44 FF", InfoText())
    End Sub

    ' A .hex is loaded and the settings are saved beside it; a bad file is refused.
    <Fact>
    Public Sub LoadFlashFileSavesSettingsBeside()
        Unlock()
        Load(Function(M) M.FLASH_open, Put(Files, "load.hex", FlashHex(&H2468)))
        Assert.Equal(&H2468, CInt(ATMEL_ISP.AVR.FLASHBuffer(3)))
        Assert.Equal("FLASH-Puffer: " & Files & "/load.hex", Read(Function() Main.FLASHData.Text))
        Assert.Contains("TplName = Std", File.ReadAllText(Files & "/load.fuses"))
        Load(Function(M) M.FLASH_open, Put(Files, "bad.hex", FlashHex(&H2468).Replace("3400", "3500")))
        Assert.Equal("Fehlerhaftes FLASH-File !", Messages.Last())
        Assert.False(Read(Function() Main.FLASHData.Visible Or Main.AVR_FLASHwrite.Visible))
    End Sub

    ' An .eep is loaded; a bad file is refused.
    <Fact>
    Public Sub LoadEEPROMFile()
        Unlock()
        Load(Function(M) M.EEPROM_open, Put(Files, "load.eep", EEPROMHex))
        Assert.Equal(&H44, CInt(ATMEL_ISP.AVR.EEPROMBuffer(3)))
        Assert.Equal("EEPROM-Puffer: " & Files & "/load.eep", Read(Function() Main.EEPROMData.Text))
        Load(Function(M) M.EEPROM_open, Put(Files, "bad.eep", EEPROMHex.Replace(":00000001FF", "")))
        Assert.Equal("Fehlerhaftes EEPROM-File !", Messages.Last())
    End Sub

    ' "Puffer > AVR-FLASH" writes page by page and verifies.
    <Fact>
    Public Sub WriteFlashVerifies()
        Unlock()
        EraseAndWrite("write.hex", &H1357)
        Assert.Contains("64Byte in ", InfoText())
        Assert.DoesNotContain("Fehler", InfoText())
        Run(Sub() Main.AVR_FLASHread.PerformClick())
        Assert.Equal(&H1357, CInt(ATMEL_ISP.AVR.FLASHBuffer(3)))
    End Sub

    ' The verify failure: flash written over without an erase, and word-wise writing
    ' (FLASHblock = 0) into the paged ATmega8, stop with "Fehler beim Schreiben".
    <Fact>
    Public Sub WriteFlashMismatchStops()
        Unlock()
        EraseAndWrite("first.hex", &H4711)
        Load(Function(M) M.FLASH_open, Put(Files, "second.hex", FlashHex(&H4712)))
        Run(Sub() Main.AVR_FLASHwrite.PerformClick())
        Assert.Contains("!!! Fehler beim Schreiben auf !!!3", InfoText())

        WithDescription("FLASHblock = 32", "FLASHblock = 0",
            Sub()
                EraseAndWrite("words.hex", &H4711)
                Assert.EndsWith("!!! Fehler beim Schreiben !!!", InfoText().TrimEnd())
            End Sub)
    End Sub

    ' "Puffer > AVR-EEPROM" writes byte by byte, and page by page where the description
    ' names EEPROMblock, and verifies.
    <Fact>
    Public Sub WriteEEPROMVerifies()
        Unlock()
        Load(Function(M) M.EEPROM_open, Put(Files, "bytes.eep", EEPROMHex))
        Run(Sub() Main.AVR_EEPROMwrite.PerformClick())
        Assert.EndsWith("geschrieben und geprüft", InfoText().TrimEnd())
        WithDescription("EEPROMblock = 0", "EEPROMblock = 4",
            Sub()
                Load(Function(M) M.EEPROM_open, Put(Files, "page.eep", IntelHex(&H55, &H66, &H77, &H88, &H99)))
                Run(Sub() Main.AVR_EEPROMwrite.PerformClick())
                Assert.EndsWith("8Byte in", InfoText().TrimEnd().Split(CChar(vbLf)).Last().Substring(0, 8))
                Run(Sub() Main.AVR_EEPROMread.PerformClick())
                Assert.Equal({&H55, &H66, &H77, &H88, &H99, &HFF}, ATMEL_ISP.AVR.EEPROMBuffer.Take(6).Select(Function(B) CInt(B)).ToArray())
            End Sub)
    End Sub

    ' The flash buffer saved as Intel HEX reads back the same.
    <Fact>
    Public Sub SaveFlashBuffer()
        Unlock()
        Load(Function(M) M.FLASH_open, Put(Files, "save.hex", FlashHex(&HBEEF)))
        Dim Saved As String = Files & "/saved-" & Guid.NewGuid().ToString("N") & ".hex"
        Load(Function(M) M.FLASHBufWrite, Saved)
        Dim Again(4095) As UShort
        Assert.True(Read(Function() ATMEL_ISP.Intel_ReadWord(Saved, Again)))
        Assert.Equal(ATMEL_ISP.AVR.FLASHBuffer, Again)
    End Sub

    ' The EEPROM buffer saved as Intel HEX reads back the same.
    <Fact>
    Public Sub SaveEEPROMBuffer()
        Unlock()
        Load(Function(M) M.EEPROM_open, Put(Files, "save.eep", EEPROMHex))
        Dim Saved As String = Files & "/saved-" & Guid.NewGuid().ToString("N") & ".eep"
        Load(Function(M) M.EEPROMBufWrite, Saved)
        Dim Again(511) As Byte
        Assert.True(Read(Function() ATMEL_ISP.Intel_ReadByte(Saved, Again)))
        Assert.Equal(ATMEL_ISP.AVR.EEPROMBuffer, Again)
    End Sub

    ' The speed calibration starts from the defaults and leaves the adapter usable.
    <Fact>
    Public Sub SpeedCalibrationResetsFactors()
        Connect()
        ATMEL_ISP.FT_BaudFakt = 99
        ATMEL_ISP.FT_BaudMax = 1
        Run(Sub() ATMEL_ISP.FT_Test())
        Assert.Equal(31, ATMEL_ISP.FT_BaudFakt)
        Assert.Equal(312500, ATMEL_ISP.FT_BaudMax)
        Run(Sub() Main.AVR_open.PerformClick())
        Assert.True(Read(Function() Main.AVR_Fuses.Visible))
    End Sub

    ' The links hand their URL to the system (Process.Start). Mono first looks for the
    ' URL as a program path from the current folder; a script planted there records the call.
    <Fact>
    Public Sub LinksHandTheirUrlToTheSystem()
        Start()
        Dim Folder As String = Environment.CurrentDirectory
        Dim Urls As String() = {"http://www.vendor.example", "http://www.vendor.example/download/AVR_FTDI_ISP-Prog.zip"}
        Try
            For Each Link As Integer In {1, 2}
                Dim Here As String = Path.Combine(Files, "link" & Link)
                Dim Target As String = Path.GetFullPath(Path.Combine(Here, Urls(Link - 1).Replace("//", "/")))
                Directory.CreateDirectory(Path.GetDirectoryName(Target))
                File.WriteAllText(Target, "#!/bin/sh" & vbLf & "echo ""$0"" > '" & Here & "/opened'" & vbLf)
                Diagnostics.Process.Start("chmod", "+x '" & Target & "'").WaitForExit()
                Environment.CurrentDirectory = Here
                Run(Sub()
                        Dim Label As LinkLabel = If(Link = 1, Main.LinkLabel1, Main.LinkLabel2)
                        Label.GetType().GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                            Invoke(Label, {New LinkLabelLinkClickedEventArgs(Label.Links(0))})
                    End Sub)
                Assert.True(WaitFor(Function() File.Exists(Here & "/opened"), 10))
                Assert.Equal(Here & "/" & Urls(Link - 1), File.ReadAllText(Here & "/opened").Trim())
            Next
        Finally
            Environment.CurrentDirectory = Folder
        End Try
    End Sub

    ' Aktivate_Template with Reconfig: a template whose description differs
    ' reprograms the adapter; closing the main window restores the fuses and the adapter's EEPROM,
    ' and closes the port.
    <Fact>
    Public Sub ClosingRestoresFusesAndAdapter()
        Connect("Reconf")
        Assert.Equal("Mein Programmer", ATMEL_ISP.FT_Description)
        Assert.Equal("Mein Programmer", Devices()(0))
        Run(Sub() Main.AVR_open.PerformClick())
        Fill(Sub(F)
                 Forms.FuseMap.FLowBit6.Checked = True
                 Forms.FuseMap.FuseFlash.PerformClick()
                 Forms.FuseMap.ComboBox1.Text = "1000"
                 Forms.FuseMap.FuseOK.PerformClick()
             End Sub)
        Run(Sub() Main.AVR_Fuses.PerformClick())
        Assert.Equal(&HA1, CInt(ATMEL_ISP.AT_FLowBit_Last))
        Run(Sub() Main.Close())
        Assert.Equal(&HE1, CInt(ATMEL_ISP.AT_FLowBit_Last))
        Assert.False(ATMEL_ISP.FT_Device.IsOpen)
        Assert.Equal(Adapter1, Devices()(0))
    End Sub

    ' The adapter that a Reconfig template reprogrammed, chosen and activated
    ' again, still gets its first EEPROM back on closing.
    <Fact>
    Public Sub ReselectedAdapterIsRestoredToItsFirstEEPROM()
        Connect("Reconf")
        Connect("Reconf")
        Run(Sub() Main.Close())
        Assert.Equal(Adapter1, Devices()(0))
    End Sub

    ''' <summary>
    ''' Loads a .hex with the fourth word First, erases the chip and writes the flash buffer.
    ''' </summary>
    Private Shared Sub EraseAndWrite(ByVal Name As String, ByVal First As Integer)
        Load(Function(M) M.FLASH_open, Put(Files, Name, FlashHex(First)))
        Run(Sub() Main.AVREras.PerformClick())
        Run(Sub() Main.AVR_FLASHwrite.PerformClick())
    End Sub

    ''' <summary>
    ''' The descriptions the attached adapters enumerate with.
    ''' </summary>
    Friend Shared Function Devices() As String()
        Dim Count As UInteger
        ATMEL_ISP.FT_Device.GetNumberOfDevices(Count)
        Dim List(CInt(Count) - 1) As FTD2XX_NET.FTDI.FT_DEVICE_INFO_NODE
        ATMEL_ISP.FT_Device.GetDeviceList(List)
        Return List.Select(Function(D) D.Description).ToArray()
    End Function
End Class
