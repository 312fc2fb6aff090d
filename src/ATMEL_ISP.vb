''' <summary>
''' Drives an AVR microcontroller's serial programming interface through an FTDI chip in synchronous
''' bit-bang mode, and moves flash and EEPROM contents between the chip, Intel HEX files and the
''' InfoBox and FuseMap displays. AT_Add_Command expands every 32-bit ISP command into 64 pin-state
''' bytes in FT_OutBuffer. A batch of them goes out in one AT_CommandEx call, and the AT_Get_*
''' readers decode the echoed samples in FT_InBuffer at the same offsets. AT_OpenDevice must run
''' first: it powers the target, checks the programming-enable echo, loads the signature's .dev file
''' into FT_FlagSetup, and fills the shared AVR structure, SPIEN masks and UFF lists that the read,
''' write, erase and fuse-display routines depend on. The write routines put writes, idle clock
''' pauses and read-backs into the same buffer and compare every read-back with the source array.
''' FT_Test and FT_SetBaudRate turn a requested AVR clock in kHz into an FTDI baud rate through the
''' measured FT_BaudFakt, FT_BaudMax and FT_BaudTop.
''' </summary>
Module ATMEL_ISP

    'Global Konstanten
    Public Const FT_USBBuffer As Integer = 65535

    ''' <summary>
    ''' Only the milliseconds component (0 to 999) of the time the last AT_CommandEx Write took.
    ''' FT_Test divides it and compares it to judge how fast the chip really clocks out bytes.
    ''' </summary>
    Public FT_Mess_ms As Integer
    ''' <summary>
    ''' Byte count reported by the last AT_CommandEx Write, copied from trasmited.
    ''' </summary>
    Public FT_Mess_Transfered As Integer

    ''' <summary>
    ''' ISP commands are 32-bit words that AT_Add_Command sends from bit 31 down. Callers add an
    ''' address times 256 into the middle two bytes and a data byte into the lowest byte, and
    ''' AT_Get_Next_Answer returns the lowest byte of the reply.
    ''' </summary>
    Public Const AT_Programming_Enable As Long = &HAC530000
    Public Const AT_Chip_Erase As Long = &HAC800000
    Public Const AT_Poll_RDYxBSY As Long = &HF0000000

    ''' <summary>
    ''' Callers add the 64K-word segment number times 256, which places it in the third byte, before
    ''' addressing flash beyond the first 65536 words.
    ''' </summary>
    Public Const AT_Load_Ext_Adr_Byte As Long = &H4D000000

    ''' <summary>
    ''' The load and write opcodes share values. AT_WriteFlash uses the Write constants both for
    ''' page-buffer loads, where only the word offset inside the page times 256 is added, and for
    ''' word-by-word writes with a full word address.
    ''' </summary>
    Public Const AT_Load_Program_MemoryPage_Low As Long = &H40000000
    Public Const AT_Load_Program_MemoryPage_High As Long = &H48000000
    Public Const AT_Write_Program_Memory_Low As Long = &H40000000
    Public Const AT_Write_Program_Memory_High As Long = &H48000000
    ''' <summary>
    ''' The lowest byte carries the data byte and the third byte the offset inside the EEPROM page.
    ''' </summary>
    Public Const AT_Load_EEPROM_MemoryPage As Long = &HC1000000

    ''' <summary>
    ''' Each read returns the addressed byte as the last byte of the 32-bit reply. AT_ReadFlash
    ''' queues the high-byte read before the low-byte read, while the write verifiers queue low
    ''' before high.
    ''' </summary>
    Public Const AT_Read_Program_Memory_Low As Long = &H20000000
    Public Const AT_Read_Program_Memory_High As Long = &H28000000
    ''' <summary>
    ''' The byte address times 256 goes into the middle two bytes; the EEPROM byte comes back in the
    ''' last reply byte.
    ''' </summary>
    Public Const AT_Read_EEPROM As Long = &HA0000000

    ''' <summary>
    ''' The signature index 0 to 2 sits in the third byte. AT_OpenDevice joins the three answers
    ''' into the six-digit hex name of the .dev file.
    ''' </summary>
    Public Const AT_Signatur_0 As Long = &H30000000
    Public Const AT_Signatur_1 As Long = &H30000100
    Public Const AT_Signatur_2 As Long = &H30000200

    ''' <summary>
    ''' Fuse and lock reads return one byte each. The AT_Get_Next_As* helpers store these bytes in
    ''' the *_Last fields and clear the SPIEN bits of the fuse bytes.
    ''' </summary>
    Public Const AT_Read_Fuse_bits As Long = &H50000000
    Public Const AT_Read_Fuse_High_bits As Long = &H58080000
    Public Const AT_Read_Extended_Fuse_Bits As Long = &H50080000
    Public Const AT_Read_Lock_bits As Long = &H58000000

    ''' <summary>
    ''' The calibration byte index sits in the third byte. Only bytes whose CalibN name is set in
    ''' the .dev file are read.
    ''' </summary>
    Public Const AT_Read_Calibration_Byte_0 As Long = &H38000000
    Public Const AT_Read_Calibration_Byte_1 As Long = &H38000100
    Public Const AT_Read_Calibration_Byte_2 As Long = &H38000200
    Public Const AT_Read_Calibration_Byte_3 As Long = &H38000300

    ''' <summary>
    ''' Page write. After all words of the page are loaded, the page's start word address times 256
    ''' is added.
    ''' </summary>
    Public Const AT_Write_Program_MemoryPage As Long = &H4C000000

    ''' <summary>
    ''' EEPROM page write, issued after the page bytes have been loaded with
    ''' AT_Load_EEPROM_MemoryPage.
    ''' </summary>
    Public Const AT_Write_EEPROM_MemoryPage As Long = &HC2000000
    Public Const AT_Write_EEPROM As Long = &HC0000000

    Public Const AT_Write_Fuse_bits As Long = &HACA00000
    Public Const AT_Write_Fuse_High_bits As Long = &HACA80000
    Public Const AT_Write_Extended_Fuse_Bits As Long = &HACA40000
    Public Const AT_Write_Lock_bits As Long = &HACE00000

    ''' <summary>
    ''' Base value for FTPause, the rate used while write batches run. AT_WriteFlash scales it by
    ''' 1.5 times the page size and AT_WriteEEPROM by the page size, and both cap it at AT_Speed.
    ''' </summary>
    Public Const AT_4500microSecSpeed As Integer = 57

    'Konstanten für die Pins
    Public FT_BaudFakt As Integer = 31                  'Aus Messung 1.5MHz FT232 = 47 kHz AVR
    ''' <summary>
    ''' Highest baud rate FT_SetBaudRate sets exactly as requested. FT_Test rescales it when the
    ''' chip turns out slower than assumed.
    ''' </summary>
    Public FT_BaudMax As Integer = 312500
    ''' <summary>
    ''' FT_SetBaudRate uses FT_BaudMax + 1 instead of FT_BaudMax for requests at or above this
    ''' value. FT_Test derives it from a 60000-byte timing run.
    ''' </summary>
    Public FT_BaudTop As Integer = 3000000
    'Im Parameter MO DIO DI CLK RST SCK DO CLK RST
    '                   -------------------------
    'Nur noch für manuellen Befehlsaufruf wichtig.
    Public AT_PowerOn As Byte                                                               '00100101				Kein Reset Spannung an
    ''' <summary>
    ''' Pin mask of the reset line. AT_Reset_exit makes it the only output and drives it to 1, and
    ''' the answer decoders accept only samples in which this bit is clear and SCK is set.
    ''' </summary>
    Public AT_Reset_Leaf As Byte                                                             '	   00010000		Kein Resest	 /  Reset Pin 17
    ''' <summary>
    ''' AT_Add_Command adds this to the bit's MOSI value for the second sample of each bit, so the
    ''' device sees a rising clock with stable data.
    ''' </summary>
    Public AT_SCK_High As Byte                                                                    '          1        Kein Takt    /  Takt		(28)
    ''' <summary>
    ''' Also written as filler by AT_SCKPause and as the trailing byte in AT_CommandEx, so the clock
    ''' always rests low between batches.
    ''' </summary>
    Public AT_SCK_Low As Byte                                                                      '          0       Kein Takt    /  Takt		(28)
    ''' <summary>
    ''' Must be a single bit, because the decoders compute (sample And AT_MISO) / AT_MISO to get 0
    ''' or 1.
    ''' </summary>
    Public AT_MISO As Byte                                                                          '           001    Kein MISO    / MISO °  3 DI  (27)
    ''' <summary>
    ''' AT_Add_Command multiplies it by each command bit (0 or 1), so the MOSI bit is set only in
    ''' samples for 1 bits.
    ''' </summary>
    Public AT_MOSI As Byte                                                                          '            0100  Kein MOSI    / MOSI °  6 DO  (26)

    'Definition der Bits im globalen PORT Register
    Public AT_LBit_New As Byte
    ''' <summary>
    ''' Last lock byte read from the chip. AT_OpenDevice presets it to 255, so it stays 255 when the
    ''' device has no lock bits to read.
    ''' </summary>
    Public AT_LBit_Last As Byte
    Public AT_LBit_Flash As Byte
    ''' <summary>
    ''' Indexes into AVR.Flag: lock bits 0 to 7, fuse low 8 to 15, fuse high 16 to 23 and extended
    ''' fuse 24 to 31. The bit number inside each byte is the index minus the group's base.
    ''' </summary>
    Public Const AT_LBit0 As Byte = 0
    Public Const AT_LBit1 As Byte = 1
    Public Const AT_LBit2 As Byte = 2
    Public Const AT_LBit3 As Byte = 3
    Public Const AT_LBit4 As Byte = 4
    Public Const AT_LBit5 As Byte = 5
    Public Const AT_LBit6 As Byte = 6
    Public Const AT_LBit7 As Byte = 7

    Public AT_FLowBit_New As Byte
    ''' <summary>
    ''' Last fuse low byte read, with the SPIEN bits cleared by FLSPIENMask.
    ''' </summary>
    Public AT_FLowBit_Last As Byte
    Public AT_FLowBit_Flash As Byte
    ''' <summary>
    ''' Base of the fuse low group: AVR.Flag(AT_FLowBit0 + n) names bit n of the fuse low byte.
    ''' </summary>
    Public Const AT_FLowBit0 As Byte = 8
    Public Const AT_FLowBit1 As Byte = 9
    Public Const AT_FLowBit2 As Byte = 10
    Public Const AT_FLowBit3 As Byte = 11
    Public Const AT_FLowBit4 As Byte = 12
    Public Const AT_FLowBit5 As Byte = 13
    Public Const AT_FLowBit6 As Byte = 14
    Public Const AT_FLowBit7 As Byte = 15

    Public AT_FHighBit_New As Byte
    ''' <summary>
    ''' Last fuse high byte read, with the SPIEN bits cleared by FHSPIENMask.
    ''' </summary>
    Public AT_FHighBit_Last As Byte
    Public AT_FHighBit_Flash As Byte
    ''' <summary>
    ''' Base of the fuse high group, index 16 for bit 0.
    ''' </summary>
    Public Const AT_FHighBit0 As Byte = 16
    Public Const AT_FHighBit1 As Byte = 17
    Public Const AT_FHighBit2 As Byte = 18
    Public Const AT_FHighBit3 As Byte = 19
    Public Const AT_FHighBit4 As Byte = 20
    Public Const AT_FHighBit5 As Byte = 21
    Public Const AT_FHighBit6 As Byte = 22
    Public Const AT_FHighBit7 As Byte = 23

    Public AT_FExtBit_New As Byte
    ''' <summary>
    ''' Last extended fuse byte read, with the SPIEN bits cleared by FXSPIENMask.
    ''' </summary>
    Public AT_FExtBit_Last As Byte
    Public AT_FExtBit_Flash As Byte
    ''' <summary>
    ''' Base of the extended fuse group, index 24 for bit 0.
    ''' </summary>
    Public Const AT_FExtBit0 As Byte = 24
    Public Const AT_FExtBit1 As Byte = 25
    Public Const AT_FExtBit2 As Byte = 26
    Public Const AT_FExtBit3 As Byte = 27
    Public Const AT_FExtBit4 As Byte = 28
    Public Const AT_FExtBit5 As Byte = 29
    Public Const AT_FExtBit6 As Byte = 30
    Public Const AT_FExtBit7 As Byte = 31

    'Wichtige Flagren für die .dev Datei
    Public FLSPIENMask As Byte
    ''' <summary>
    ''' Starts at 255 with each fuse high bit named SPIEN subtracted. If bit 5 is SPIEN, the mask is
    ''' FFh - 20h = DFh, so that bit always reads back as 0.
    ''' </summary>
    Public FHSPIENMask As Byte
    ''' <summary>
    ''' Same rule for the extended fuse byte.
    ''' </summary>
    Public FXSPIENMask As Byte

    'INFO wichtig für das Control Checked Event
    Public AT_CheckChangeStop As Boolean


    'Variablen
    Public FT_InBuffer() As Byte
    ''' <summary>
    ''' Command stream for one AT_CommandEx call, 64001 bytes. The write loops keep their fill below
    ''' 63347, which leaves room for a last command, a pause and the trailing byte AT_CommandEx
    ''' appends.
    ''' </summary>
    Public FT_OutBuffer(0 To 64000) As Byte
    ''' <summary>
    ''' None of the routines here open the device. They only change its bit mode and baud rate and
    ''' write and read through it.
    ''' </summary>
    Public FT_Device As New FTD2XX_NET.FTDI
    Public FT_Description As String = ""
    ''' <summary>
    ''' Output-direction mask that AT_Power_on and FT_Test pass to SetBitMode.
    ''' </summary>
    Public FT_IOMask As Byte = 0
    ''' <summary>
    ''' Bytes written by the last Write. AT_CommandEx sizes FT_InBuffer and its Read from this
    ''' value.
    ''' </summary>
    Public trasmited As Integer
    ''' <summary>
    ''' Bytes read by the last Read, compared with trasmited in AT_CommandEx.
    ''' </summary>
    Public recived As Integer

    ''' <summary>
    ''' Default clock in kHz. FT_SetBaudRate multiplies it by FT_BaudFakt, so 16 gives 16 * 31 = 496
    ''' baud with the default factor.
    ''' </summary>
    Public AT_SecSpeed As Integer = 16
    ''' <summary>
    ''' Current clock in kHz, used for all reads and as the ceiling for the write pause rate
    ''' FTPause.
    ''' </summary>
    Public AT_Speed As Integer = AT_SecSpeed

    'Global Strukturen
    Public Structure Pin
        Dim Name As String
        Dim Used As Boolean
    End Structure
    Public Pins(12) As Pin

    'Global Variablen
    Public ProgClose As Boolean = True
    Public AVR_SollName As String
    ''' <summary>
    ''' Device description and memory images loaded by AT_OpenDevice. Every other routine takes its
    ''' sizes, page sizes and bit names from here.
    ''' </summary>
    Public AVR As AT_Device_Struct
    ''' <summary>
    ''' Full text of the device's .dev file, which AT_Get_Name searches key by key.
    ''' </summary>
    Public FT_FlagSetup As String

    Public FT_FuseReprog As Boolean = False

    ''' <summary>
    ''' Start time of the current write, used for the elapsed time in the completion message.
    ''' </summary>
    Public TempTime As Date

    ''' <summary>
    ''' Per-device data, filled partly from the .dev file and partly from values read from the chip.
    ''' </summary>
    Public Structure AT_Device_Struct
        Public Name As String
        ''' <summary>
        ''' Flash size in 16-bit words. FLASHBuffer gets one UShort per unit, and AT_ReadFlash reads
        ''' a high and a low byte for each.
        ''' </summary>
        Public FLASH As Integer
        Public FLASHBuffer() As UShort
        ''' <summary>
        ''' EEPROM size in bytes. As a UShort it cannot exceed 65535.
        ''' </summary>
        Public EEPROM As UShort
        Public EEPROMBuffer() As Byte
        Public SRAM As UShort
        ''' <summary>
        ''' Flash page size in words. 0 selects word-by-word writing in AT_WriteFlash.
        ''' </summary>
        Public FLASHblock As Byte
        ''' <summary>
        ''' EEPROM page size in bytes. 0 selects byte-by-byte writing in AT_WriteEEPROM.
        ''' </summary>
        Public EEPROMblock As Byte
        Public Description As String
        ''' <summary>
        ''' Name of calibration byte 0 from the .dev file. An empty name means the byte is neither
        ''' read nor shown.
        ''' </summary>
        Public Calib0 As String
        Public Calib1 As String
        Public Calib2 As String
        Public Calib3 As String
        ''' <summary>
        ''' 32 bit names, indexed by the AT_LBit0, AT_FLowBit0, AT_FHighBit0 and AT_FExtBit0 groups.
        ''' An empty name marks a bit the device lacks.
        ''' </summary>
        Public Flag() As String
        ''' <summary>
        ''' Calibration values read from the chip. Each is meaningful only when the matching CalibN
        ''' name is set.
        ''' </summary>
        Public VolCalib0 As Byte
        Public VolCalib1 As Byte
        Public VolCalib2 As Byte
        Public VolCalib3 As Byte
        Public LB_Mode() As String
        Public BLB0_Mode() As String
        Public BLB1_Mode() As String
        Public Clocking_Option() As String
        Public BOOTSZ_Mode() As String
        Public BODLEVEL_Mode() As String
    End Structure

    '-------------------------------------------------------
    'Hier fängt der allgemeine ATMEL-Programmer an. SPI Bus
    Public Function AT_OpenDevice() As Boolean
        Dim I As Integer
        Dim Antwort As String = ""
        ' InstrP and OutstrP index FT_InBuffer and FT_OutBuffer. Both restart at 0 for every
        ' batch, because the echo lands at the same offsets as the commands.
        Dim InstrP As UShort
        Dim OutstrP As UShort

        ' 32 entries, one per lock and fuse bit, matching the index constants 0 to 31.
        ReDim AVR.Flag(0 To 31)

        AVR_FTDI.Fortschritt.Value = 0
        AVR_FTDI.Fortschritt.Maximum = 50
        AVR_FTDI.Fortschritt.Value = 4
        AVR_FTDI.Fortschritt.Refresh()

        AT_OpenDevice = False
        ' Up to five attempts. Each one resets and powers up the target before trying programming
        ' enable again.
        For I = 1 To 5
            OutstrP = 0
            InstrP = 0
            'Reset AVR, EN und Reset auf Low
            AVR_FTDI.InfoBox.AppendText(vbNewLine & "Öffne AVR zum Programmieren. Versuch " & I.ToString)
            AVR_FTDI.InfoBox.ScrollToCaret()
            ' Only the reset line is driven, with the other pins released, before power is
            ' switched on.
            AT_Reset_exit()
            Threading.Thread.Sleep(100)

            AVR_FTDI.Fortschritt.Value = AVR_FTDI.Fortschritt.Value + 3
            AVR_FTDI.Fortschritt.Refresh()
            'AT Stromversorgung einschalten
            AT_Power_on()
            Threading.Thread.Sleep(100)
            AVR_FTDI.Fortschritt.Value = AVR_FTDI.Fortschritt.Value + 3
            AVR_FTDI.Fortschritt.Refresh()


            'Befehlssequenz für Programmier Enable senden
            AT_Add_Command(AT_Programming_Enable, OutstrP)
            AT_Add_Command(AT_Signatur_0, OutstrP)
            AT_Add_Command(AT_Signatur_1, OutstrP)
            AT_Add_Command(AT_Signatur_2, OutstrP)
            AVR_FTDI.Fortschritt.Value = 35
            AVR_FTDI.Fortschritt.Refresh()
            AT_CommandEx(OutstrP)

            'Lese Antwort Signatur
            Antwort = Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(Hex(AT_Get_Next_Integer(InstrP)), 4), 2)
            If Antwort = "53" Then
                AT_OpenDevice = True
                Exit For
            End If
        Next

        'Fehlerbehandlung
        If AT_OpenDevice = False Then
            ' After five failed attempts all pins are released and the last echo is shown.
            AT_AllOff()
            MsgBox("Fehler Beim Öffnen ! Antwort: " & Antwort)
            Exit Function
        End If


        'Auswerten der Antwort
        AVR_FTDI.Fortschritt.Value = 34
        AVR_FTDI.Fortschritt.Refresh()
        ' AT_Get_Next_Integer left InstrP on the first signature answer. Each byte is padded to
        ' two hex digits, so answers 12h, 05h and 0Ah form the name 12050A.
        Antwort = Microsoft.VisualBasic.Right("0" & Hex(AT_Get_Next_Answer(InstrP)), 2) & Microsoft.VisualBasic.Right("0" & Hex(AT_Get_Next_Answer(InstrP)), 2) & Microsoft.VisualBasic.Right("0" & Hex(AT_Get_Next_Answer(InstrP)), 2)

        'Ausgabe
        If Not My.Computer.FileSystem.FileExists(AVR_FTDI.Path_Own & Antwort & ".dev") Then
            AT_OpenDevice = False
            AT_AllOff()
            MsgBox("Das Device mit der Signatur " & Antwort & " ist unbekannt !")
            Exit Function
        Else
            'Laden des Defaultsetups
            FT_FlagSetup = My.Computer.FileSystem.ReadAllText(AVR_FTDI.Path_Own & Antwort & ".dev", System.Text.Encoding.Default)
            AVR.Name = AT_Get_Name("Name")
            ' Val stops at the first non-numeric character and yields 0 for a missing key, so a
            ' missing FLASH entry gives a zero-size buffer below.
            AVR.FLASH = CInt(Val(AT_Get_Name("FLASH")))
            AVR.EEPROM = CUShort(Val(AT_Get_Name("EEPROM")))
            AVR.SRAM = CUShort(Val(AT_Get_Name("SRAM")))
            AVR.FLASHblock = CByte(Val(AT_Get_Name("FLASHblock")))
            AVR.EEPROMblock = CByte(Val(AT_Get_Name("EEPROMblock")))
            AVR.Description = AT_Get_Name("Description")

            AVR.Calib0 = AT_Get_Name("Calib0")
            AVR.Calib1 = AT_Get_Name("Calib1")
            AVR.Calib2 = AT_Get_Name("Calib2")
            AVR.Calib3 = AT_Get_Name("Calib3")

            'Bestimmung der Maskenflags
            FLSPIENMask = &HFF
            FHSPIENMask = &HFF
            FXSPIENMask = &HFF


            For I = 0 To 7
                'Namen lesen
                AVR.Flag(AT_LBit0 + I) = AT_Get_Name("LBit" & I.ToString)
                AVR.Flag(AT_FLowBit0 + I) = AT_Get_Name("FLowBit" & I.ToString)
                AVR.Flag(AT_FHighBit0 + I) = AT_Get_Name("FHighBit" & I.ToString)
                AVR.Flag(AT_FExtBit0 + I) = AT_Get_Name("FExtBit" & I.ToString)

                'Initialisieren der Serial In Flag
                If AVR.Flag(AT_FLowBit0 + I) = "SPIEN" Then FLSPIENMask = FLSPIENMask - (2 ^ I)
                If AVR.Flag(AT_FHighBit0 + I) = "SPIEN" Then FHSPIENMask = FHSPIENMask - (2 ^ I)
                If AVR.Flag(AT_FExtBit0 + I) = "SPIEN" Then FXSPIENMask = FXSPIENMask - (2 ^ I)
            Next

            'Lese alle User File Format
            AT_Get_All_UFF()


            'Den Speicher laden
            ReDim AVR.FLASHBuffer(0 To AVR.FLASH - 1)
            ReDim AVR.EEPROMBuffer(0 To AVR.EEPROM - 1)

            OutstrP = 0
            InstrP = 0


            ' The second batch reads only what the device has. A fuse or lock byte is queued when
            ' its bit 0 has a name, and a calibration byte when its name is set. The same
            ' conditions, in the same order, consume the answers below.
            If AVR.Flag(AT_FLowBit0) <> "" Then AT_Add_Command(AT_Read_Fuse_bits, OutstrP)
            If AVR.Flag(AT_FHighBit0) <> "" Then AT_Add_Command(AT_Read_Fuse_High_bits, OutstrP)
            If AVR.Flag(AT_FExtBit0) <> "" Then AT_Add_Command(AT_Read_Extended_Fuse_Bits, OutstrP)
            If AVR.Flag(AT_LBit0) <> "" Then AT_Add_Command(AT_Read_Lock_bits, OutstrP)

            If AVR.Calib0 <> "" Then AT_Add_Command(AT_Read_Calibration_Byte_0, OutstrP)
            If AVR.Calib1 <> "" Then AT_Add_Command(AT_Read_Calibration_Byte_1, OutstrP)
            If AVR.Calib2 <> "" Then AT_Add_Command(AT_Read_Calibration_Byte_2, OutstrP)
            If AVR.Calib3 <> "" Then AT_Add_Command(AT_Read_Calibration_Byte_3, OutstrP)

            ' Preset to 255 so that a byte the device lacks, and therefore never reads, shows all
            ' its boxes unchecked in AT_SetFuseChecks.
            AT_LBit_Last = 255
            AT_FLowBit_Last = 255
            AT_FHighBit_Last = 255
            AT_FExtBit_Last = 255

            AT_CommandEx(OutstrP)

            ' Answers are consumed in exactly the order the commands were queued. Changing one
            ' list without the other shifts every later value.
            If AVR.Flag(AT_FLowBit0) <> "" Then AT_Get_Next_AsFLowByte(InstrP)
            If AVR.Flag(AT_FHighBit0) <> "" Then AT_Get_Next_AsFHighByte(InstrP)
            If AVR.Flag(AT_FExtBit0) <> "" Then AT_Get_Next_AsFExtByte(InstrP)
            If AVR.Flag(AT_LBit0) <> "" Then AT_Get_Next_AsLockByte(InstrP)

            'Lesen der Kalibrierbytes
            If AVR.Calib0 <> "" Then AVR.VolCalib0 = AT_Get_Next_Answer(InstrP)
            If AVR.Calib1 <> "" Then AVR.VolCalib1 = AT_Get_Next_Answer(InstrP)
            If AVR.Calib2 <> "" Then AVR.VolCalib2 = AT_Get_Next_Answer(InstrP)
            If AVR.Calib3 <> "" Then AVR.VolCalib3 = AT_Get_Next_Answer(InstrP)

            ' Shows the bit names and calibration values on FuseMap. The *_Last bytes are not
            ' passed to the check boxes here.
            AT_Read2FuseMap()


            AVR_FTDI.Fortschritt.Value = 50
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Reads the whole flash into AVR.FLASHBuffer in chunks of 256 words, with one AT_CommandEx per
    ''' chunk, and dumps each chunk to InfoBox. A chunk queues a high-byte and a low-byte read per
    ''' word, 256 * 2 * 64 = 32768 bytes, plus the extended-address command on devices above 65536
    ''' words. For example, 16384 words give Höhe = 64 chunks in a single Block16 pass.
    ''' </summary>
    Public Function AT_ReadFlash() As Boolean
        Dim Z As Integer
        Dim InBufferPointer As UShort
        Dim OutBufferPointer As UShort
        Dim Höhe As Integer

        ' Reads run at AT_Speed through the kHz-to-baud translation.
        FT_SetBaudRate(AT_Speed)

        'Balkengrafik initialisieren
        AVR_FTDI.Fortschritt.Value = 0
        ' One progress unit per 256-word chunk.
        AVR_FTDI.Fortschritt.Maximum = AVR.FLASH >> 8
        AVR_FTDI.InfoBox.AppendText(vbNewLine & "*** Lese Flash ***" & vbNewLine)
        AVR_FTDI.InfoBox.Refresh()
        AVR_FTDI.InfoBox.ScrollToCaret()

        ' Höhe is the number of 256-word chunks per 64K-word segment: 256 for large devices, FLASH
        ' / 256 otherwise.
        If AVR.FLASH > 65536 Then
            Höhe = 256
        Else
            Höhe = AVR.FLASH >> 8
        End If

        ' Block16 walks the 64K-word segments. Block32k walks the chunks inside a segment and is
        ' also the high address byte of the read commands.
        For Block16 As Integer = 0 To (AVR.FLASH - 1) >> 16
            For Block32k As Integer = 0 To Höhe - 1

                OutBufferPointer = 0
                InBufferPointer = 0
                ' Each chunk starts with the extended address, and its answer is skipped below.
                If AVR.FLASH > 65536 Then AT_Add_Command(AT_Load_Ext_Adr_Byte + Block16 * 256, OutBufferPointer)
                For Z = 0 To 255
                    ' Block32k * 65536 puts the chunk number in the second byte and Z * 256 puts
                    ' the word's low address in the third, so chunk 3, word 10 reads address
                    ' 030Ah.
                    AT_Add_Command(AT_Read_Program_Memory_High + (Block32k * 65536 + Z * 256), OutBufferPointer)
                    AT_Add_Command(AT_Read_Program_Memory_Low + (Block32k * 65536 + Z * 256), OutBufferPointer)
                Next
                AT_CommandEx(OutBufferPointer)
                If AVR.FLASH > 65536 Then AT_Get_Next_Answer(InBufferPointer)

                'Auswertung
                For Z = 0 To 255
                    ' VB evaluates the two calls left to right, so the first answer, from the
                    ' high-byte read, becomes the upper 8 bits.
                    AVR.FLASHBuffer(Block16 * 65536 + Block32k * 256 + Z) = CUShort(AT_Get_Next_Answer(InBufferPointer) * 256 + AT_Get_Next_Answer(InBufferPointer))
                Next
                AVR_FTDI.Fortschritt.Value = Block16 * 256 + Block32k + 1

                ' Count 255 prints 256 words in 32 rows of 8.
                DumpFlash(Block16 * 65536 + Block32k * 256, 255, AVR.FLASHBuffer)
            Next
        Next

        AVR_FTDI.Fortschritt.Value = 0

    End Function
    ''' <summary>
    ''' Programs Daten into flash, an array of 16-bit words in which 65535 marks erased words, and
    ''' verifies every written word or page by reading it back in the same batch. For each 64K-word
    ''' segment it first collects in SteckAdr the word addresses, or page starts, that hold anything
    ''' other than 65535. It then fills FT_OutBuffer with writes, idle clock pauses and read-backs
    ''' up to the buffer limit, sends the batch, and compares the read-back bytes with Daten.
    ''' Returns False at the first mismatch, after writing diagnostics, and True otherwise.
    ''' </summary>
    Public Function AT_WriteFlash(ByRef Daten As Array) As Boolean
        ' One entry per word or page to write, followed by a BlockSize sentinel.
        Dim SteckAdr(0 To 4096) As Integer
        Dim Block16 As Integer
        Dim Block16Max As Integer
        Dim Block16Adr As Integer
        ' For each queued read-back, the FT_OutBuffer offset where its read commands start. The
        ' echo of those commands sits at the same offset in FT_InBuffer.
        Dim AVRReadBuffer(0 To 4095) As Integer
        ' AVRH counts SteckAdr entries and later becomes the index of the last one. AVRHast is the
        ' next entry to write, AVRReadBufferH the next to read back, and AVRCheckH the first not
        ' yet verified.
        Dim AVRH As Integer
        Dim AVRReadBufferH As Integer
        Dim AVRCheckH As Integer
        Dim Temp As Integer
        Dim FTPause As Integer
        Dim AVRHast As Integer
        Dim OutBufferPointer As UShort
        Dim I, Z As Integer
        Dim RZ As Integer
        Dim RZ2 As String
        Dim BlockSize As Integer

        ' Number of 64K-word segments minus 1. For example, 16384 words give 0 with BlockSize
        ' 16384, and 131072 words give 1 with BlockSize 65536 for both segments.
        Block16Max = (AVR.FLASH - 1) >> 16
        If Block16Max > 0 Then
            BlockSize = &H10000
        Else
            BlockSize = AVR.FLASH
        End If

        'Suche nach den Beschreibbahren Blöcken
        For Block16 = 0 To Block16Max
            ' Word offset of the current segment in Daten.
            Block16Adr = Block16 << 16

            If Block16 > 0 Then AVR_FTDI.InfoBox.AppendText("*** Nächter 128kB Block ***")

            'Flash neuer Block
            AVRH = 0
            TempTime = Now

            'Standart Flash (8bit)
            If AVR.FLASHblock = 0 Then
                FTPause = AT_4500microSecSpeed 'Mit 3000000 Baud
                ' Word mode: a word equal to 65535 is skipped as already erased.
                For I = 0 To BlockSize - 1
                    If Daten(I + Block16Adr) <> FT_USBBuffer Then
                        SteckAdr(AVRH) = I
                        AVRH = AVRH + 1
                    End If
                Next

            Else
                ' Paged mode: the pause rate grows with the page size. For example, 32-word pages
                ' give 57 * 32 * 3 / 2 = 2736 before the cap at AT_Speed.
                FTPause = CInt(AT_4500microSecSpeed * AVR.FLASHblock * 3 / 2)
                ' RZ is the sum of a fully erased page, 65535 per word. When no word exceeds
                ' 65535, a page sums to RZ only if every word is 65535.
                RZ = FT_USBBuffer * AVR.FLASHblock

                'Temp und RZ veröffentlicht für Checksumme
                For I = 0 To (BlockSize - 1) Step AVR.FLASHblock
                    Temp = 0
                    For Z = 0 To AVR.FLASHblock - 1
                        Temp = Temp + Daten(I + Z + Block16Adr)
                    Next
                    If Temp <> RZ Then
                        SteckAdr(AVRH) = I
                        AVRH = AVRH + 1
                    End If
                Next
            End If
            ' Sentinel entry after the last address. It holds BlockSize and bounds the DumpFlash
            ' range when all entries are read.
            SteckAdr(AVRH) = BlockSize

            AVR_FTDI.Fortschritt.Value = 0
            AVR_FTDI.Fortschritt.Maximum = AVRH

            ' From here AVRH is the last valid index. -1 means nothing in this segment needs
            ' writing.
            AVRH = AVRH - 1

            ' FTPause never exceeds the read rate AT_Speed.
            If FTPause > AT_Speed Then FTPause = AT_Speed
            AT_WriteFlash = True


            AVR_FTDI.InfoBox.AppendText(vbNewLine & "*** Programmiere FLASH ***" & vbNewLine)
            AVR_FTDI.InfoBox.Refresh()
            AVR_FTDI.InfoBox.ScrollToCaret()

            OutBufferPointer = 0
            AVRHast = 0
            AVRReadBufferH = 0
            AVRCheckH = 0

            If AVRH > -1 Then

                ' Sent only at the start of the segment's first batch. Later batches of the same
                ' segment do not repeat it.
                If Block16Max > 0 Then AT_Add_Command(AT_Load_Ext_Adr_Byte + Block16 * 256, OutBufferPointer)

                If AVR.FLASHblock = 0 Then
                    ' The first word is written without a read-back. Reads then trail writes by
                    ' one word, so each word has had its pause before it is read.
                    AT_Add_Command(AT_Write_Program_Memory_Low + SteckAdr(AVRHast) * 256 _
                                   + (Daten(Block16Adr + SteckAdr(AVRHast)) Mod 256), OutBufferPointer)
                    AT_Add_Command(AT_Write_Program_Memory_High + SteckAdr(AVRHast) * 256 _
                                   + (Daten(Block16Adr + SteckAdr(AVRHast)) >> 8), OutBufferPointer)
                    ' 64 SCK-low samples give the device idle time after a write. Their duration
                    ' depends on the baud rate in effect when the batch is sent.
                    AT_SCKPause(64, OutBufferPointer)
                    AVRHast = AVRHast + 1

                    ' Batches repeat until every written word has been read back. The check comes
                    ' at the top, after the first write has already put AVRHast one ahead.
                    Do Until AVRHast = AVRReadBufferH
                        ' Each pass writes the next word, pauses and reads back the previous word:
                        ' 128 + 64 + 128 = 320 bytes, checked against the limit with a 360-byte
                        ' margin.
                        Do While OutBufferPointer + 360 <= 63347 And AVRHast <= AVRH
                            AT_Add_Command(AT_Write_Program_Memory_Low + SteckAdr(AVRHast) * 256 _
                                           + (Daten(Block16Adr + SteckAdr(AVRHast)) Mod 256), OutBufferPointer)
                            AT_Add_Command(AT_Write_Program_Memory_High + SteckAdr(AVRHast) * 256 _
                                           + (Daten(Block16Adr + SteckAdr(AVRHast)) >> 8), OutBufferPointer)
                            AT_SCKPause(64, OutBufferPointer)
                            ' Recorded before the read commands are added, so the offset points at
                            ' the low-byte read; the high-byte read follows 64 bytes later.
                            AVRReadBuffer(AVRReadBufferH) = OutBufferPointer
                            AT_Add_Command(AT_Read_Program_Memory_Low + SteckAdr(AVRReadBufferH) * 256, OutBufferPointer)
                            AT_Add_Command(AT_Read_Program_Memory_High + SteckAdr(AVRReadBufferH) * 256, OutBufferPointer)
                            AVRHast = AVRHast + 1
                            AVRReadBufferH = AVRReadBufferH + 1
                        Loop

                        ' One more write fits if 196 bytes remain. Its read-back is left for the
                        ' catch-up loop below or a later batch.
                        If OutBufferPointer + 196 < 63347 And AVRHast <= AVRH Then
                            AT_Add_Command(AT_Write_Program_Memory_Low + SteckAdr(AVRHast) * 256 _
                                           + (Daten(Block16Adr + SteckAdr(AVRHast)) Mod 256), OutBufferPointer)
                            AT_Add_Command(AT_Write_Program_Memory_High + SteckAdr(AVRHast) * 256 _
                                           + (Daten(Block16Adr + SteckAdr(AVRHast)) >> 8), OutBufferPointer)
                            AT_SCKPause(64, OutBufferPointer)
                            AVRHast = AVRHast + 1
                        End If

                        ' Reads back every written but unread word while room remains, so a batch
                        ' ends with reads caught up unless the buffer fills first.
                        Do While Not (OutBufferPointer + 196 > 63347 Or AVRReadBufferH = AVRHast)
                            AVRReadBuffer(AVRReadBufferH) = OutBufferPointer
                            AT_Add_Command(AT_Read_Program_Memory_Low + SteckAdr(AVRReadBufferH) * 256, OutBufferPointer)
                            AT_Add_Command(AT_Read_Program_Memory_High + SteckAdr(AVRReadBufferH) * 256, OutBufferPointer)
                            AVRReadBufferH = AVRReadBufferH + 1
                        Loop

                        ' Word-mode batches pass FTPause straight to SetBaudRate rather than
                        ' through FT_SetBaudRate's kHz factor.
                        FT_Device.SetBaudRate(CUInt(FTPause))
                        AT_CommandEx(OutBufferPointer)

                        'Auswertung
                        DumpFlash(SteckAdr(AVRCheckH), SteckAdr(AVRReadBufferH) - SteckAdr(AVRCheckH) - 1, Daten)
                        For I = AVRCheckH To AVRReadBufferH - 1
                            ' Offset + 1 starts the decoder inside the low-byte read, and offset +
                            ' 65 inside the high-byte read 64 bytes later. Each result is compared
                            ' with its half of the source word.
                            If Daten(Block16Adr + SteckAdr(I)) Mod 256 <> AT_Get_Answer(AVRReadBuffer(I) + 1) Or Daten(Block16Adr + SteckAdr(I)) >> 8 <> AT_Get_Answer(AVRReadBuffer(I) + 65) Then
                                AVR_FTDI.InfoBox.AppendText("!!! Fehler beim Schreiben !!!" & vbNewLine)
                                AT_WriteFlash = False
                                Exit Function
                            End If
                        Next

                        ' Verified up to here. The next batch starts with an empty buffer at
                        ' offset 0.
                        AVRCheckH = AVRReadBufferH
                        OutBufferPointer = 0
                        AVR_FTDI.Fortschritt.Value = AVRReadBufferH
                    Loop

                    ' Reports two bytes per word. Left(..., 11) trims a TimeSpan such as
                    ' 00:00:01.2345678 to 00:00:01.23.
                    AVR_FTDI.InfoBox.AppendText(((AVRH + 1) * 2).ToString & "Byte in " & Left((Now - TempTime).ToString, 11) & " geschrieben und geprüft" & vbNewLine)

                Else
                    ' RZ now counts how many page read-backs, at 128 bytes per word, fit into one
                    ' buffer. For 32-word pages: (63347 - 4096 - 64) / 4096 rounds down to 14.
                    RZ = CInt(Int((63347 - (AVR.FLASHblock * 128) - &H40) / (AVR.FLASHblock * 128)))

                    ' Loops until every page is written and every written page has been read back.
                    Do Until AVRHast = AVRReadBufferH And AVRHast > AVRH
                        ' RZ2 collects a trace of the batch's steps, which is printed only if
                        ' verification fails.
                        RZ2 = ""
                        ' When writes lead reads by RZ pages or more, this batch only reads back
                        ' RZ - 1 pages, at the faster AT_Speed rate.
                        If AVRHast - AVRReadBufferH >= RZ Then
                            For Z = 1 To RZ - 1
                                RZ2 = RZ2 & "Info: Speed Read Block - Read" & vbNewLine
                                AVRReadBuffer(AVRReadBufferH) = OutBufferPointer
                                For I = 0 To AVR.FLASHblock - 1
                                    'Jetzt folgt das Read
                                    AT_Add_Command(AT_Read_Program_Memory_Low + (SteckAdr(AVRReadBufferH) + I) * 256, OutBufferPointer)
                                    AT_Add_Command(AT_Read_Program_Memory_High + (SteckAdr(AVRReadBufferH) + I) * 256, OutBufferPointer)
                                Next
                                AVRReadBufferH = AVRReadBufferH + 1
                            Next
                            FT_SetBaudRate(AT_Speed)
                        Else
                            FT_SetBaudRate(FTPause)
                            If AVRHast <= AVRH Then
                                RZ2 = RZ2 & "Info: Block - First Write" & vbNewLine
                                'Am Anfang ein Write
                                For I = 0 To AVR.FLASHblock - 1
                                    AT_Add_Command(AT_Write_Program_Memory_Low + I * 256 _
                                                   + (Daten(Block16Adr + SteckAdr(AVRHast) + I) Mod 256), OutBufferPointer)
                                    AT_Add_Command(AT_Write_Program_Memory_High + I * 256 _
                                                   + (Daten(Block16Adr + SteckAdr(AVRHast) + I) >> 8), OutBufferPointer)
                                Next
                                AT_Add_Command(AT_Write_Program_MemoryPage + SteckAdr(AVRHast) * 256, OutBufferPointer)
                                AVRHast = AVRHast + 1

                                RZ2 = RZ2 & "Info: 4,5 ms Pause" & vbNewLine
                                ' 96 idle samples per page word follow each page write.
                                AT_SCKPause(CUShort(96 * AVR.FLASHblock), OutBufferPointer)
                            End If
                        End If

                        ' Each pass reads back the oldest unread page, then loads and writes the
                        ' next page and pauses. That is FLASHblock * 352 bytes plus 64 for the
                        ' page write command, which is why the limit is 63347 - 64 = 63283.
                        Do While Not (OutBufferPointer + AVR.FLASHblock * 352 > 63283 Or AVRHast > AVRH)
                            AVRReadBuffer(AVRReadBufferH) = OutBufferPointer
                            RZ2 = RZ2 & "Info: Block - Read" & vbNewLine
                            For I = 0 To AVR.FLASHblock - 1
                                AT_Add_Command(AT_Read_Program_Memory_Low + (SteckAdr(AVRReadBufferH) + I) * 256, OutBufferPointer)
                                AT_Add_Command(AT_Read_Program_Memory_High + (SteckAdr(AVRReadBufferH) + I) * 256, OutBufferPointer)
                            Next
                            RZ2 = RZ2 & "Info: Block - Write" & vbNewLine
                            For I = 0 To AVR.FLASHblock - 1
                                AT_Add_Command(AT_Write_Program_Memory_Low + I * 256 + _
                                               (Daten(Block16Adr + SteckAdr(AVRHast) + I) Mod 256), OutBufferPointer)
                                AT_Add_Command(AT_Write_Program_Memory_High + I * 256 + _
                                               (Daten(Block16Adr + SteckAdr(AVRHast) + I) >> 8), OutBufferPointer)
                            Next
                            AT_Add_Command(AT_Write_Program_MemoryPage + SteckAdr(AVRHast) * 256, OutBufferPointer)
                            AVRHast = AVRHast + 1
                            AVRReadBufferH = AVRReadBufferH + 1

                            ' The pause is added only if the next pass would still fit. The check
                            ' after the loop adds it once all pages are written.
                            If OutBufferPointer + AVR.FLASHblock * 352 <= 63283 Then
                                RZ2 = RZ2 & "Info: 4,5 ms Pause" & vbNewLine
                                AT_SCKPause(CUShort(96 * AVR.FLASHblock), OutBufferPointer)
                            End If

                        Loop

                        ' After the last page write, its pause is added if unread pages remain and
                        ' the buffer has room.
                        If OutBufferPointer + AVR.FLASHblock * 224 <= 63347 And AVRReadBufferH < AVRHast And AVRHast > AVRH Then
                            RZ2 = RZ2 & "Info: 4,5 ms Pause" & vbNewLine
                            AT_SCKPause(CUShort(96 * AVR.FLASHblock), OutBufferPointer)
                        End If


                        'Lesen vom letzten geschrieben bis zum anfang
                        Do While Not (OutBufferPointer + AVR.FLASHblock * 128 > 63347 Or AVRReadBufferH = _
                                      AVRHast Or AVRHast <= AVRH)
                            ' Runs only once all pages are written and reads back the remaining
                            ' pages at 128 bytes per word each.
                            RZ2 = RZ2 & "Info: Block - Read after all Write" & vbNewLine
                            AVRReadBuffer(AVRReadBufferH) = OutBufferPointer
                            For I = 0 To AVR.FLASHblock - 1
                                AT_Add_Command(AT_Read_Program_Memory_Low + (SteckAdr(AVRReadBufferH) + I) * 256, OutBufferPointer)
                                AT_Add_Command(AT_Read_Program_Memory_High + (SteckAdr(AVRReadBufferH) + I) * 256, OutBufferPointer)
                            Next
                            AVRReadBufferH = AVRReadBufferH + 1
                        Loop

                        AT_CommandEx(OutBufferPointer)

                        'Auswerten ob die Daten richtig geschrieben wurden
                        For I = AVRCheckH To AVRReadBufferH - 1
                            For Z = 0 To AVR.FLASHblock - 1
                                If (Daten(Block16Adr + SteckAdr(I) + Z) Mod 256) <> AT_Get_Answer(AVRReadBuffer(I) + 1 + 128 * Z) Or (Daten(Block16Adr + SteckAdr(I) + Z) >> 8) <> AT_Get_Answer(AVRReadBuffer(I) + 65 + 128 * Z) Then

                                    ' On a mismatch the trace, the address and both bytes,
                                    ' expected and read, go to InfoBox, and a message box shows
                                    ' the entry index, the last index and the write position.
                                    AVR_FTDI.InfoBox.AppendText(RZ2 & "!!! Fehler beim Schreiben auf !!!" & Hex(SteckAdr(I) + Z) & vbNewLine)
                                    AVR_FTDI.InfoBox.AppendText("Low Soll :" & Hex(Daten(Block16Adr + SteckAdr(I) + Z) Mod 256) & vbNewLine)
                                    AVR_FTDI.InfoBox.AppendText("Low Ist  :" & Hex(AT_Get_Answer(AVRReadBuffer(I) + 1 + 128 * Z)) & vbNewLine)
                                    AVR_FTDI.InfoBox.AppendText("High Soll:" & Hex(Daten(Block16Adr + SteckAdr(I) + Z) >> 8) & vbNewLine)
                                    AVR_FTDI.InfoBox.AppendText("High Ist :" & Hex(AT_Get_Answer(AVRReadBuffer(I) + 65 + 128 * Z)) & vbNewLine)

                                    MsgBox(I.ToString & " " & AVRH.ToString & " " & AVRHast.ToString)
                                    AT_WriteFlash = False
                                    Exit Function
                                End If
                            Next
                        Next

                        AVRCheckH = AVRReadBufferH
                        OutBufferPointer = 0
                        AVR_FTDI.Fortschritt.Value = AVRReadBufferH
                        '-----------------------------
                    Loop

                    ' Bytes reported are the page size times the page count times 2.
                    AVR_FTDI.InfoBox.AppendText((AVR.FLASHblock * (AVRH + 1) * 2).ToString & "Byte in " & Left((Now - TempTime).ToString, 11) & " geschrieben und geprüft" & vbNewLine)
                End If
            End If
        Next

    End Function
    ''' <summary>
    ''' Reads the whole EEPROM into AVR.EEPROMBuffer with one read command per byte. Above 512 bytes
    ''' it works in 512-byte batches of 512 * 64 = 32768 output bytes and updates the progress value
    ''' after each batch. Otherwise it reads everything in one batch and dumps it once.
    ''' </summary>
    Public Function AT_ReadEEPROM() As Boolean
        Dim I, Z As Integer
        Dim InBufferPointer As UShort = 0
        Dim OutBufferPointer As UShort = 0

        FT_SetBaudRate(AT_Speed)

        AVR_FTDI.InfoBox.AppendText(vbNewLine & "*** Lese EEPROM ***" & vbNewLine)
        AVR_FTDI.InfoBox.Refresh()
        AVR_FTDI.InfoBox.ScrollToCaret()

        If AVR.EEPROM > 512 Then
            'Balkengrafik initialisieren 
            AVR_FTDI.Fortschritt.Value = 0
            AVR_FTDI.Fortschritt.Maximum = AVR.EEPROM
            ' Each batch stores 512 bytes from Z onward, so here the size must be a multiple of
            ' 512.
            For Z = 0 To AVR.EEPROM - 1 Step 512
                OutBufferPointer = 0
                InBufferPointer = 0
                'Lese die nächsten 512 Byte aus dem AVR EEPROM
                For I = 0 To 511
                    AT_Add_Command(AT_Read_EEPROM + (Z + I) * 256, OutBufferPointer)
                Next
                AT_CommandEx(OutBufferPointer)

                'Auswertung
                For I = 0 To 511
                    AVR.EEPROMBuffer(Z + I) = AT_Get_Next_Answer(InBufferPointer)
                Next

                AVR_FTDI.Fortschritt.Value = Z + 512
                ' Count 511 prints 512 bytes in 32 rows of 16.
                DumpEEProm(Z, 511, AVR.EEPROMBuffer)
            Next

        Else 'kleines EEPROM deshalb kein Balken sondern Anzeige als Text

            OutBufferPointer = 0
            InBufferPointer = 0
            'Lese das ganze AVR EEPROM
            For Z = 0 To AVR.EEPROM - 1
                AT_Add_Command(AT_Read_EEPROM + Z * 256, OutBufferPointer)
            Next
            AT_CommandEx(OutBufferPointer)


            'Auswertung
            For Z = 0 To AVR.EEPROM - 1
                AVR.EEPROMBuffer(Z) = AT_Get_Next_Answer(InBufferPointer)
            Next

            InBufferPointer = 0
            DumpEEProm(0, AVR.EEPROM - 1, AVR.EEPROMBuffer)
        End If
        AVR_FTDI.Fortschritt.Value = 0
    End Function
    ''' <summary>
    ''' Programs Daten into EEPROM, with 255 meaning erased, and verifies each write by reading it
    ''' back, using the same list-then-pipeline scheme as AT_WriteFlash. Byte mode writes and reads
    ''' one address per command. Page mode loads EEPROMblock bytes, issues a page write, pauses 64
    ''' samples per byte and reads the page back. Returns False at the first mismatch and True
    ''' otherwise.
    ''' </summary>
    Public Function AT_WriteEEPROM(ByRef Daten As Array) As Boolean

        'Variablen
        Dim SteckAdr(0 To 4096) As Integer
        Dim RZ As Integer
        Dim AVR_Pos_Write As Integer
        Dim AVR_Pos As Integer
        Dim AVRReadBuffer(0 To 4095) As Integer
        Dim AVRH As Integer
        Dim AVRReadBufferH As Integer
        Dim AVRCheckH As Integer
        Dim Temp As Integer
        Dim FTPause As Integer
        Dim AVRHast As Integer
        Dim OutBufferPointer As UShort
        Dim I, Z As Integer


        'Suche nach den Beschreibbaren Bereichen
        AVRH = 0
        TempTime = Now
        'Standart (8bit)
        If AVR.EEPROMblock = 0 Then
            ' Byte mode: only addresses whose value is not 255 are written.
            FTPause = AT_4500microSecSpeed ' Mit 1500000 Baud
            For AVR_Pos = 0 To AVR.EEPROM - 1
                If Daten(AVR_Pos) <> 255 Then
                    SteckAdr(AVRH) = AVR_Pos
                    AVRH = AVRH + 1
                End If
            Next

        Else
            ' The pause rate scales with the page size; for example, 4-byte pages give 57 * 4 =
            ' 228 before the cap at AT_Speed.
            FTPause = AT_4500microSecSpeed * AVR.EEPROMblock
            'Flash neuer Block
            RZ = 255 * AVR.EEPROMblock

            'Temp und RZ veröffentlicht für Checksumme
            For AVR_Pos_Write = 0 To AVR.EEPROM - 1 Step AVR.EEPROMblock
                ' A page is skipped when its bytes sum to 255 per byte, which for byte values
                ' happens only if every byte is 255.
                Temp = 0
                For AVR_Pos = 0 To AVR.EEPROMblock - 1
                    Temp = Temp + Daten(AVR_Pos_Write + AVR_Pos)
                Next
                'Speicherbereich enthält unterschiedliches:
                If Temp <> RZ Then
                    SteckAdr(AVRH) = AVR_Pos_Write
                    AVRH = AVRH + 1
                End If
            Next
        End If
        ' Sentinel after the last entry, set to the EEPROM size.
        SteckAdr(AVRH) = AVR.EEPROM

        AVR_FTDI.Fortschritt.Value = 0
        AVR_FTDI.Fortschritt.Maximum = AVRH

        ' From here AVRH is the last valid index. -1 skips programming entirely and leaves the
        ' result True.
        AVRH = AVRH - 1

        If FTPause > AT_Speed Then FTPause = AT_Speed
        AT_WriteEEPROM = True

        'Programmierung beginnt GANZE 2048e Pakete
        AVR_FTDI.InfoBox.AppendText(vbNewLine & "*** Programmiere EEPROM ***" & vbNewLine)
        AVR_FTDI.InfoBox.Refresh()
        AVR_FTDI.InfoBox.ScrollToCaret()

        OutBufferPointer = 0
        AVRHast = 0
        AVRReadBufferH = 0
        AVRCheckH = 0

        If AVRH > -1 Then
            If AVR.EEPROMblock = 0 Then

                ' The address times 256 plus the data byte in the lowest byte. The first byte goes
                ' out without a read-back, so reads trail writes by one.
                AT_Add_Command(AT_Write_EEPROM + SteckAdr(AVRHast) * 256 + _
                                Daten(SteckAdr(AVRHast)), OutBufferPointer)
                AT_SCKPause(64, OutBufferPointer)

                AVRHast = AVRHast + 1
                Do Until AVRHast = AVRReadBufferH
                    ' Each pass writes the next byte, pauses and reads back the previous one: 64 +
                    ' 64 + 64 = 192 bytes, checked with a 196-byte margin.
                    Do While OutBufferPointer + 196 <= 63347 And AVRHast <= AVRH
                        AT_Add_Command(AT_Write_EEPROM + SteckAdr(AVRHast) * 256 + _
                                        Daten(SteckAdr(AVRHast)), OutBufferPointer)
                        AT_SCKPause(64, OutBufferPointer)
                        AVRReadBuffer(AVRReadBufferH) = OutBufferPointer
                        AT_Add_Command(AT_Read_EEPROM + SteckAdr(AVRReadBufferH) * 256, OutBufferPointer)
                        AVRHast = AVRHast + 1
                        AVRReadBufferH = AVRReadBufferH + 1
                    Loop

                    ' One more write is added if 128 bytes remain; its read-back follows in the
                    ' catch-up loop or the next batch.
                    If OutBufferPointer + 128 < 63347 And AVRHast <= AVRH Then
                        AT_Add_Command(AT_Write_EEPROM + SteckAdr(AVRHast) * 256 + _
                                        Daten(SteckAdr(AVRHast)), OutBufferPointer)
                        AT_SCKPause(64, OutBufferPointer)
                        AVRHast = AVRHast + 1
                    End If

                    ' Reads back every written but unread byte while room remains.
                    Do While Not (OutBufferPointer + 128 > 63347 Or AVRReadBufferH = AVRHast)
                        AVRReadBuffer(AVRReadBufferH) = OutBufferPointer
                        AT_Add_Command(AT_Read_EEPROM + SteckAdr(AVRReadBufferH) * 256, OutBufferPointer)
                        AVRReadBufferH = AVRReadBufferH + 1
                    Loop

                    ' The batch runs at FTPause, passed straight to SetBaudRate.
                    FT_Device.SetBaudRate(CUInt(FTPause))
                    AT_CommandEx(OutBufferPointer)

                    'Auswertung
                    For I = AVRCheckH To AVRReadBufferH - 1
                        ' Offset + 1 starts the decoder inside the read command recorded for entry
                        ' I.
                        If (Daten(SteckAdr(I)) <> AT_Get_Answer(AVRReadBuffer(I) + 1)) Then
                            AVR_FTDI.InfoBox.AppendText("!!! Fehler beim Schreiben !!!" & vbNewLine)
                            AT_WriteEEPROM = False
                            Exit Function
                        End If
                    Next

                    AVRCheckH = AVRReadBufferH
                    OutBufferPointer = 0
                    AVR_FTDI.Fortschritt.Value = AVRReadBufferH
                    '-----------------------------
                Loop

                AVR_FTDI.InfoBox.AppendText((AVRH + 1).ToString & "Byte in " & Left((Now - TempTime).ToString, 11) & " geschrieben und geprüft" & vbNewLine)

            Else


                For I = 0 To AVR.EEPROMblock - 1
                    AT_Add_Command(AT_Load_EEPROM_MemoryPage + I * 256 + _
                                   Daten(SteckAdr(AVRHast) + I), OutBufferPointer)
                Next
                AT_Add_Command(AT_Write_EEPROM_MemoryPage + SteckAdr(AVRHast) * 256, OutBufferPointer)
                AT_SCKPause(CUShort(64 * AVR.EEPROMblock), OutBufferPointer)

                AVRHast = AVRHast + 1

                Do Until AVRHast = AVRReadBufferH
                    ' Per pass: load block * 64, page write 64, pause block * 64 and read-back
                    ' block * 64, that is block * 192 + 64 bytes, hence the 63283 limit.
                    Do While OutBufferPointer + AVR.EEPROMblock * 192 <= 63283 And _
                            AVRHast <= AVRH
                        For I = 0 To AVR.EEPROMblock - 1
                            AT_Add_Command(AT_Load_EEPROM_MemoryPage + I * 256 + _
                                           Daten(SteckAdr(AVRHast) + I), OutBufferPointer)
                        Next
                        AT_Add_Command(AT_Write_EEPROM_MemoryPage + SteckAdr(AVRHast) * 256, OutBufferPointer)
                        AT_SCKPause(CUShort(64 * AVR.EEPROMblock), OutBufferPointer)

                        AVRReadBuffer(AVRReadBufferH) = OutBufferPointer
                        For I = 0 To AVR.EEPROMblock - 1
                            AT_Add_Command(AT_Read_EEPROM + (SteckAdr(AVRReadBufferH) + I) * 256, OutBufferPointer)
                        Next

                        AVRHast = AVRHast + 1
                        AVRReadBufferH = AVRReadBufferH + 1
                    Loop

                    ' One more page fits if its load, write and pause bytes remain.
                    If OutBufferPointer + AVR.EEPROMblock * 128 < 63283 And AVRHast <= AVRH Then
                        For I = 0 To AVR.EEPROMblock - 1
                            AT_Add_Command(AT_Load_EEPROM_MemoryPage + I * 256 + _
                                           Daten(SteckAdr(AVRHast) + I), OutBufferPointer)

                        Next
                        AT_Add_Command(AT_Write_EEPROM_MemoryPage + SteckAdr(AVRHast) * 256, OutBufferPointer)
                        AT_SCKPause(CUShort(64 * AVR.EEPROMblock), OutBufferPointer)
                        AVRHast = AVRHast + 1
                    End If

                    ' Reads back pages until reads catch up with writes or the buffer is full.
                    Do While Not (OutBufferPointer + AVR.EEPROMblock * 128 > 63283 Or AVRReadBufferH = AVRHast)
                        AVRReadBuffer(AVRReadBufferH) = OutBufferPointer
                        For I = 0 To AVR.EEPROMblock - 1
                            AT_Add_Command(AT_Read_EEPROM + (SteckAdr(AVRReadBufferH) + I) * 256, OutBufferPointer)
                        Next
                        AVRReadBufferH = AVRReadBufferH + 1
                    Loop

                    FT_Device.SetBaudRate(CUInt(FTPause))
                    AT_CommandEx(OutBufferPointer)

                    'Auswertung
                    For I = AVRCheckH To AVRReadBufferH - 1
                        For Z = 0 To AVR.EEPROMblock - 1
                            If (Daten(SteckAdr(I) + Z) <> AT_Get_Answer(AVRReadBuffer(I) + 1 + 64 * Z)) Then
                                AVR_FTDI.InfoBox.AppendText("!!! Fehler beim Schreiben !!!" & vbNewLine)
                                AT_WriteEEPROM = False
                                Exit Function
                            End If
                        Next
                    Next

                    AVRCheckH = AVRReadBufferH
                    OutBufferPointer = 0
                    AVR_FTDI.Fortschritt.Value = AVRReadBufferH
                    '-----------------------------
                Loop

                ' Bytes reported are the page size times the page count.
                AVR_FTDI.InfoBox.AppendText((AVR.EEPROMblock * (AVRH + 1)).ToString & "Byte in " & Left((Now - TempTime).ToString, 11) & " geschrieben und geprüft" & vbNewLine)

            End If
        End If
    End Function
    ''' <summary>
    ''' Erases the chip, then cycles reset and power and re-reads the fuse, lock and calibration
    ''' bytes so that FuseMap shows the state after the erase. The reads follow a fresh programming
    ''' enable whose answer is skipped first. Their conditions and order match AT_OpenDevice.
    ''' </summary>
    Public Function AT_Erase() As Boolean
        Dim InBufferPointer As UShort = 0
        Dim OutBufferPointer As UShort = 0
        'Chip löschen
        AT_Add_Command(AT_Chip_Erase, OutBufferPointer)
        AT_CommandEx(OutBufferPointer)
        Threading.Thread.Sleep(20)

        AT_Reset_exit()
        Threading.Thread.Sleep(20)
        AT_Power_on()
        Threading.Thread.Sleep(20)


        OutBufferPointer = 0
        InBufferPointer = 0

        AT_Add_Command(AT_Programming_Enable, OutBufferPointer)                                 'Dann sollte der Befehl angenommen werden und reagiert

        If AVR.Flag(AT_FLowBit0) <> "" Then AT_Add_Command(AT_Read_Fuse_bits, OutBufferPointer)
        If AVR.Flag(AT_FHighBit0) <> "" Then AT_Add_Command(AT_Read_Fuse_High_bits, OutBufferPointer)
        If AVR.Flag(AT_FExtBit0) <> "" Then AT_Add_Command(AT_Read_Extended_Fuse_Bits, OutBufferPointer)
        If AVR.Flag(AT_LBit0) <> "" Then AT_Add_Command(AT_Read_Lock_bits, OutBufferPointer)

        If AVR.Calib0 <> "" Then AT_Add_Command(AT_Read_Calibration_Byte_0, OutBufferPointer)
        If AVR.Calib1 <> "" Then AT_Add_Command(AT_Read_Calibration_Byte_1, OutBufferPointer)
        If AVR.Calib2 <> "" Then AT_Add_Command(AT_Read_Calibration_Byte_2, OutBufferPointer)
        If AVR.Calib3 <> "" Then AT_Add_Command(AT_Read_Calibration_Byte_3, OutBufferPointer)


        AT_CommandEx(OutBufferPointer)

        ' Discards the programming-enable answer so the next read lands on the first fuse answer.
        AT_Get_Next_Answer(InBufferPointer)


        If AVR.Flag(AT_FLowBit0) <> "" Then AT_Get_Next_AsFLowByte(InBufferPointer)
        If AVR.Flag(AT_FHighBit0) <> "" Then AT_Get_Next_AsFHighByte(InBufferPointer)
        If AVR.Flag(AT_FExtBit0) <> "" Then AT_Get_Next_AsFExtByte(InBufferPointer)
        If AVR.Flag(AT_LBit0) <> "" Then AT_Get_Next_AsLockByte(InBufferPointer)

        'Lesen der Kalibrierbytes
        If AVR.Calib0 <> "" Then AVR.VolCalib0 = AT_Get_Next_Answer(InBufferPointer)
        If AVR.Calib1 <> "" Then AVR.VolCalib1 = AT_Get_Next_Answer(InBufferPointer)
        If AVR.Calib2 <> "" Then AVR.VolCalib2 = AT_Get_Next_Answer(InBufferPointer)
        If AVR.Calib3 <> "" Then AVR.VolCalib3 = AT_Get_Next_Answer(InBufferPointer)

        AT_Read2FuseMap()


    End Function
    '-------------------------------------------------------
    'Hier fängt der allgemeine ISP-Befehlsprogrammer an.
    '-------------------------------------------------------
    Public Sub AT_Add_Command(ByVal Command As Long, ByRef OutBufferPointer As UShort)
        Dim I As Integer
        Dim Wert As Byte

        ' Each of the 32 bits, most significant first, becomes two samples: SCK low, then SCK
        ' high, both with the bit's MOSI level. For &HAC530000, bit 31 is 1 and gives AT_SCK_Low +
        ' AT_MOSI followed by AT_SCK_High + AT_MOSI.
        I = 0
        Do
            ' And with 2 ^ (31 - I) isolates one bit, and shifting it down gives 0 or 1, which
            ' selects MOSI.
            Wert = CByte(((Command And 2 ^ (31 - I)) >> (31 - I)) * AT_MOSI)
            FT_OutBuffer(OutBufferPointer + (I << 1)) = AT_SCK_Low + Wert
            FT_OutBuffer(OutBufferPointer + (I << 1) + 1) = AT_SCK_High + Wert
            I = I + 1
        Loop Until I > 31
        ' Always 64 bytes per command; the buffer-room checks in the write routines count on this.
        OutBufferPointer = OutBufferPointer + 64
    End Sub
    ''' <summary>
    ''' Decodes a full 32-bit answer. It skips forward to the first sample with SCK set and reset
    ''' clear, takes MISO from every second sample for 32 bits, and moves the pointer past the
    ''' 64-byte command. Returns 0 if no such sample lies before the last 64 bytes of FT_InBuffer.
    ''' </summary>
    Public Function AT_Get_Next_Integer(ByRef InBufferPointer As UShort) As Integer
        Dim I As UShort
        Do Until (FT_InBuffer(InBufferPointer) And (AT_Reset_Leaf Or AT_SCK_High)) = AT_SCK_High
            If InBufferPointer > FT_InBuffer.Length - 64 Then Exit Function
            InBufferPointer = InBufferPointer + 1
        Loop
        AT_Get_Next_Integer = 0
        For I = InBufferPointer To InBufferPointer + 62 Step 2
            ' The MISO bit divided by its mask gives 0 or 1, shifted in from the right so the
            ' first sample ends up as bit 31.
            AT_Get_Next_Integer = (AT_Get_Next_Integer << 1) + (FT_InBuffer(I) And AT_MISO) / AT_MISO
        Next
        InBufferPointer = InBufferPointer + 64
    End Function
    ''' <summary>
    ''' Same decoding as AT_Get_Next_Answer, but the pointer is passed by value, so the write
    ''' verifiers can read any recorded offset in any order.
    ''' </summary>
    Public Function AT_Get_Answer(ByVal InBufferPointer As UShort) As Byte
        Do Until (FT_InBuffer(InBufferPointer) And (AT_Reset_Leaf Or AT_SCK_High)) = AT_SCK_High
            If InBufferPointer > FT_InBuffer.Length - 64 Then Exit Function
            InBufferPointer = InBufferPointer + 1
        Loop
        AT_Get_Answer = 0
        ' Samples 48 to 62 are bits 7 to 0 of the command's last byte, the byte that carries read
        ' results.
        For I As UShort = InBufferPointer + 48 To InBufferPointer + 62 Step 2
            AT_Get_Answer = (AT_Get_Answer << 1) + (FT_InBuffer(I) And AT_MISO) / AT_MISO
        Next
    End Function
    ''' <summary>
    ''' Returns only the last byte of the 32-bit answer and advances the pointer by 64, so
    ''' successive calls walk the answers in queue order. Returns 0 when no clock-high sample is
    ''' left.
    ''' </summary>
    Public Function AT_Get_Next_Answer(ByRef InBufferPointer As UShort) As Byte
        Dim I As UShort
        Do Until (FT_InBuffer(InBufferPointer) And (AT_Reset_Leaf Or AT_SCK_High)) = AT_SCK_High
            If InBufferPointer > FT_InBuffer.Length - 64 Then Exit Function
            InBufferPointer = InBufferPointer + 1
        Loop
        AT_Get_Next_Answer = 0
        For I = InBufferPointer + 48 To InBufferPointer + 62 Step 2
            AT_Get_Next_Answer = (AT_Get_Next_Answer << 1) + (FT_InBuffer(I) And AT_MISO) / AT_MISO
        Next
        InBufferPointer = InBufferPointer + 64
    End Function
    ''' <summary>
    ''' Stores the lock byte as read, without a mask.
    ''' </summary>
    Public Sub AT_Get_Next_AsLockByte(ByRef InBufferPointer As UShort)
        AT_LBit_Last = AT_Get_Next_Answer(InBufferPointer)
    End Sub
    ''' <summary>
    ''' Stores the fuse low byte with its SPIEN bits cleared by FLSPIENMask.
    ''' </summary>
    Public Sub AT_Get_Next_AsFLowByte(ByRef InBufferPointer As UShort)
        AT_FLowBit_Last = AT_Get_Next_Answer(InBufferPointer) And FLSPIENMask
    End Sub
    ''' <summary>
    ''' Same for the fuse high byte with FHSPIENMask.
    ''' </summary>
    Public Sub AT_Get_Next_AsFHighByte(ByRef InBufferPointer As UShort)
        AT_FHighBit_Last = AT_Get_Next_Answer(InBufferPointer) And FHSPIENMask
    End Sub
    Public Sub AT_Get_Next_AsFExtByte(ByRef InBufferPointer As UShort)
        AT_FExtBit_Last = AT_Get_Next_Answer(InBufferPointer) And FXSPIENMask
    End Sub
    ''' <summary>
    ''' Appends Takte SCK-low samples, which clock nothing into the device, as a timed wait inside a
    ''' batch, and moves the pointer by Takte.
    ''' </summary>
    Public Sub AT_SCKPause(ByVal Takte As UShort, ByRef OutBufferPointer As UShort)
        Dim I As Integer
        For I = OutBufferPointer To OutBufferPointer + Takte - 1
            FT_OutBuffer(I) = AT_SCK_Low
        Next
        OutBufferPointer = OutBufferPointer + Takte
    End Sub
    ''' <summary>
    ''' Sends FT_OutBuffer entries 0 to NumOfBytes - 1 plus one SCK-low byte, then reads as many
    ''' samples as were written into a fresh FT_InBuffer. Synchronous bit-bang returns one sample
    ''' per byte written, so answer offsets equal the command offsets the callers recorded.
    ''' </summary>
    Public Sub AT_CommandEx(ByVal NumOfBytes As Integer)
        Dim Start As Date
        Dim Ende As Date

        'Erweitere die Übertragungsanforderung um ein SCK Flanke um den Datenabnehmer wieder hart runterzuschliessen
        FT_OutBuffer(NumOfBytes) = AT_SCK_Low
        NumOfBytes = NumOfBytes + 1

        'Übertragung und Empfang
        Start = Now
        FT_Device.Write(FT_OutBuffer, NumOfBytes, trasmited)
        Ende = Now
        FT_Mess_Transfered = trasmited
        ' Milliseconds holds only the 0 to 999 part of the TimeSpan, so a transfer of 1.2 s
        ' records 200.
        FT_Mess_ms = (Ende - Start).Milliseconds


        ' The upper bound trasmited gives one element more than the bytes that will be read.
        ReDim FT_InBuffer(0 To trasmited)
        FT_Device.Read(FT_InBuffer, trasmited, recived)
        ' A short read is reported through a message box only, and the Sub returns normally either
        ' way.
        If trasmited <> recived Then
            MsgBox("Fehler")
            Exit Sub
        End If
    End Sub
    '---------------------------------------------------------------------------------------------
    'Hier fängt der spezielle AVR Programmer an und zwar für die ATMEL-Befehlseigenen Komandos
    '---------------------------------------------------------------------------------------------
    Public Sub AT_AllOff()
        Dim Antwort As String = " "
        ' Mode 4 with mask 0 makes every pin an input, which releases the target. The single write
        ' and read keep written and read samples paired.
        FT_Device.SetBitMode(0, 4)
        FT_OutBuffer(0) = 0
        FT_Device.Write(FT_OutBuffer, 1, trasmited)
        FT_Device.Read(Antwort, trasmited, recived)
    End Sub
    Public Sub AT_Reset_exit()
        ' Only the reset pin becomes an output and is driven to its mask value, while the other
        ' lines float.
        FT_Device.SetBitMode(AT_Reset_Leaf, 4)
        Dim Antwort As String = " "
        FT_OutBuffer(0) = AT_Reset_Leaf
        FT_Device.Write(FT_OutBuffer, 1, trasmited)
        FT_Device.Read(Antwort, trasmited, recived)
    End Sub
    Public Sub AT_Power_on()
        ' FT_IOMask selects the outputs and AT_PowerOn sets their levels. The one-byte read drains
        ' the sample this write produces.
        FT_Device.SetBitMode(FT_IOMask, 4)
        Dim Antwort As String = " "
        FT_OutBuffer(0) = AT_PowerOn
        FT_Device.Write(FT_OutBuffer, 1, trasmited)
        FT_Device.Read(Antwort, trasmited, recived)
    End Sub

    '------------------------------------------------------------
    'Hier fängt die Io Standart Treiber für den Setup an
    '------------------------------------------------------------
    Public Function AT_Get_Name(ByVal Key As String) As String
        Dim I, ZPos As Integer
        AT_Get_Name = ""

        ' InStr is 1-based while FT_FlagSetup(I) indexes from 0, so ZPos lands one character past
        ' the key's end, normally on the '=' or a space before it. For 'Name=X', InStr gives 1 and
        ' ZPos 5, which indexes the 'X'.
        ZPos = InStr(FT_FlagSetup, Key) + Len(Key)

        ' ZPos equals Len(Key) only when InStr returned 0, which returns an empty string.
        ' Otherwise the first occurrence anywhere wins, so FLASH also matches inside FLASHblock if
        ' that text comes first.
        If ZPos = Len(Key) Then
            Exit Function
        End If

        ' Copies up to the first CR or LF, or to the end of the text. Replace then removes every
        ' '=' in the value before trimming.
        For I = ZPos To Microsoft.VisualBasic.Len(FT_FlagSetup) - 1
            If FT_FlagSetup(I) = vbLf Or FT_FlagSetup(I) = vbCr Then Exit For
            AT_Get_Name = AT_Get_Name & FT_FlagSetup(I)
        Next
        AT_Get_Name = Trim(Replace(AT_Get_Name, "=", ""))
    End Function

    '---------------------------------------------------------------------------------------------
    'Hier fängt der spezielle AVR Programmer an und zwar für die ATMEL-Befehlseigenen Komandos
    '---------------------------------------------------------------------------------------------
    Public Structure UFFSt
        ''' <summary>
        ''' One selectable entry of a UFF list: its name, its list number 1 to 6 (UFFDD), its
        ''' position in the list (ItemCountDD), and for each of the lock, fuse low, fuse high and
        ''' extended bytes a don't-care mask and the required bit values.
        ''' </summary>
        Public ItemName As String
        Public UFFDD As Byte
        Public ItemCountDD As Integer
        Public LBMask As Byte
        Public LBData As Byte
        Public FLMask As Byte
        Public FLData As Byte
        Public FHMask As Byte
        Public FHData As Byte
        Public FXMask As Byte
        Public FXData As Byte
    End Structure
    ''' <summary>
    ''' All entries of all six lists, rebuilt by AT_Get_All_UFF and searched by AT_Fuses2UFF.
    ''' </summary>
    Public UFFArray As New ArrayList
    ''' <summary>
    ''' Parses 'Name # LB FL FH FX', where each field is eight characters of 0, 1 or x with bit 7
    ''' first; 'x' sets the mask bit and '1' the data bit. FL 'xx100100' gives FLMask C0h and FLData
    ''' 24h. Without a '#', the entry comes back with an empty name and zero bytes.
    ''' </summary>
    Public Function AT_Get_UFF_Entry(ByVal Key As String) As UFFSt
        Dim I, ZPos As Integer
        Dim LBStr, FLStr, FHStr, FXStr As String

        AT_Get_UFF_Entry.ItemName = ""


        ZPos = InStr(Key, "#")
        If ZPos = 0 Then Exit Function
        AT_Get_UFF_Entry.ItemName = Trim(Microsoft.VisualBasic.Left(Key, ZPos - 1))
        Key = Trim(Microsoft.VisualBasic.Right(Key, Len(Key) - ZPos))

        'Lock Bits
        ZPos = InStr(Key, " ")
        LBStr = Trim(Microsoft.VisualBasic.Left(Key, ZPos))
        Key = Trim(Microsoft.VisualBasic.Right(Key, Len(Key) - ZPos))

        'Fuse Low Bits
        ZPos = InStr(Key, " ")
        FLStr = Trim(Microsoft.VisualBasic.Left(Key, ZPos))
        Key = Trim(Microsoft.VisualBasic.Right(Key, Len(Key) - ZPos))

        'Fuse High und Ext Bits
        ZPos = InStr(Key, " ")
        FHStr = Trim(Microsoft.VisualBasic.Left(Key, ZPos))
        ' Everything after the third field is FX.
        FXStr = Trim(Microsoft.VisualBasic.Right(Key, Len(Key) - ZPos))

        With AT_Get_UFF_Entry
            .LBMask = 0
            .LBData = 0
            .FLMask = 0
            .FLData = 0
            .FHMask = 0
            .FHData = 0
            .FXMask = 0
            .FXData = 0
            For I = 0 To 7
                If LBStr(I) = "x" Then .LBMask = .LBMask + (2 ^ (7 - I))
                If LBStr(I) = "1" Then .LBData = .LBData + (2 ^ (7 - I))

                If FLStr(I) = "x" Then .FLMask = .FLMask + (2 ^ (7 - I))
                If FLStr(I) = "1" Then .FLData = .FLData + (2 ^ (7 - I))

                If FHStr(I) = "x" Then .FHMask = .FHMask + (2 ^ (7 - I))
                If FHStr(I) = "1" Then .FHData = .FHData + (2 ^ (7 - I))

                If FXStr(I) = "x" Then .FXMask = .FXMask + (2 ^ (7 - I))
                If FXStr(I) = "1" Then .FXData = .FXData + (2 ^ (7 - I))
            Next
        End With

        Return AT_Get_UFF_Entry

    End Function
    ''' <summary>
    ''' Reads keys UFF1_0, UFF1_1 and so on through UFF6_n and parses each with AT_Get_UFF_Entry. It
    ''' adds the name to the matching FuseMap list and stores the entry with its list and item
    ''' numbers. Lists without any entry stay hidden.
    ''' </summary>
    Public Sub AT_Get_All_UFF()
        Dim UFFIndex As Byte
        Dim ItemIndex As Byte
        Dim ItemString As String
        Dim UFFItem As UFFSt

        'Define Kollektion
        UFFArray.Clear()

        'Lösche alles in der ListBox 
        FuseMap.UFF1.Items.Clear()
        FuseMap.UFF2.Items.Clear()
        FuseMap.UFF3.Items.Clear()
        FuseMap.UFF4.Items.Clear()
        FuseMap.UFF5.Items.Clear()
        FuseMap.UFF6.Items.Clear()

        'Entferne alles
        FuseMap.UFF1.Visible = False
        FuseMap.UFF2.Visible = False
        FuseMap.UFF3.Visible = False
        FuseMap.UFF4.Visible = False
        FuseMap.UFF5.Visible = False
        FuseMap.UFF6.Visible = False


        'Generiere die Liste
        For UFFIndex = 1 To 6
            ItemIndex = 0
            Do
                ' The first missing index ends that list, so items numbered after a gap are
                ' ignored.
                ItemString = AT_Get_Name("UFF" & UFFIndex & "_" & ItemIndex)
                If ItemString = "" Then Exit Do

                UFFItem = AT_Get_UFF_Entry(ItemString)
                Select Case UFFIndex
                    Case 1
                        FuseMap.UFF1.Items.Add(UFFItem.ItemName)
                        FuseMap.UFF1.Visible = True
                    Case 2
                        FuseMap.UFF2.Items.Add(UFFItem.ItemName)
                        FuseMap.UFF2.Visible = True
                    Case 3
                        FuseMap.UFF3.Items.Add(UFFItem.ItemName)
                        FuseMap.UFF3.Visible = True
                    Case 4
                        FuseMap.UFF4.Items.Add(UFFItem.ItemName)
                        FuseMap.UFF4.Visible = True
                    Case 5
                        FuseMap.UFF5.Items.Add(UFFItem.ItemName)
                        FuseMap.UFF5.Visible = True
                    Case 6
                        FuseMap.UFF6.Items.Add(UFFItem.ItemName)
                        FuseMap.UFF6.Visible = True
                End Select
                ' List number and position are set after parsing, because AT_Get_UFF_Entry does
                ' not fill them.
                UFFItem.UFFDD = UFFIndex
                UFFItem.ItemCountDD = ItemIndex
                UFFArray.Add(UFFItem)
                ItemIndex = ItemIndex + 1
            Loop
        Next

    End Sub
    ''' <summary>
    ''' For each of the six lists, shows the entry whose fixed bits match the given bytes. A byte
    ''' matches when its bits outside the mask equal the data bits; for example, FL E4h And Not C0h
    ''' = 24h matches FLData 24h. All four bytes must match, a later entry of the same list
    ''' overrides an earlier match, and lists without a match show Unbekannt.
    ''' </summary>
    Public Sub AT_Fuses2UFF(ByVal LB As Byte, ByVal FL As Byte, ByVal FH As Byte, ByVal FX As Byte)
        Dim ItemNow As UFFSt
        Dim ItemNr As Byte
        Dim CLIndex As Integer

        'Item auf unbekannt setzen
        FuseMap.UFF1.Text = "Unbekannt"
        FuseMap.UFF2.Text = "Unbekannt"
        FuseMap.UFF3.Text = "Unbekannt"
        FuseMap.UFF4.Text = "Unbekannt"
        FuseMap.UFF5.Text = "Unbekannt"
        FuseMap.UFF6.Text = "Unbekannt"


        For CLIndex = 0 To UFFArray.Count - 1
            ItemNow = UFFArray.Item(CLIndex)
            ItemNr = ItemNow.UFFDD

            If (((LB) And (Not ItemNow.LBMask)) = ItemNow.LBData) And _
                (((FL) And (Not ItemNow.FLMask)) = ItemNow.FLData) And _
                    (((FH) And (Not ItemNow.FHMask)) = ItemNow.FHData) And _
                        (((FX) And (Not ItemNow.FXMask)) = ItemNow.FXData) Then
                'Übereinstimmung Gefunden

                Select Case ItemNr
                    Case 1
                        FuseMap.UFF1.Text = ItemNow.ItemName
                    Case 2
                        FuseMap.UFF2.Text = ItemNow.ItemName
                    Case 3
                        FuseMap.UFF3.Text = ItemNow.ItemName
                    Case 4
                        FuseMap.UFF4.Text = ItemNow.ItemName
                    Case 5
                        FuseMap.UFF5.Text = ItemNow.ItemName
                    Case 6
                        FuseMap.UFF6.Text = ItemNow.ItemName

                End Select

            End If
        Next
    End Sub
    ''' <summary>
    ''' Checks a box when its bit is 0 and unchecks it when the bit is 1, for all 32 boxes.
    ''' AT_CheckChangeStop is True only while these updates run.
    ''' </summary>
    Public Sub AT_SetFuseChecks(ByVal LB As Byte, ByVal FL As Byte, ByVal FH As Byte, ByVal FX As Byte)
        AT_CheckChangeStop = True


        'Lock Bits
        If (LB And 1) = 0 Then FuseMap.LBit0.Checked = True Else FuseMap.LBit0.Checked = False
        If (LB And 2) = 0 Then FuseMap.LBit1.Checked = True Else FuseMap.LBit1.Checked = False
        If (LB And 4) = 0 Then FuseMap.LBit2.Checked = True Else FuseMap.LBit2.Checked = False
        If (LB And 8) = 0 Then FuseMap.LBit3.Checked = True Else FuseMap.LBit3.Checked = False
        If (LB And 16) = 0 Then FuseMap.LBit4.Checked = True Else FuseMap.LBit4.Checked = False
        If (LB And 32) = 0 Then FuseMap.LBit5.Checked = True Else FuseMap.LBit5.Checked = False
        If (LB And 64) = 0 Then FuseMap.LBit6.Checked = True Else FuseMap.LBit6.Checked = False
        If (LB And 128) = 0 Then FuseMap.LBit7.Checked = True Else FuseMap.LBit7.Checked = False

        'Fuse Low Bits
        If (FL And 1) = 0 Then FuseMap.FLowBit0.Checked = True Else FuseMap.FLowBit0.Checked = False
        If (FL And 2) = 0 Then FuseMap.FLowBit1.Checked = True Else FuseMap.FLowBit1.Checked = False
        If (FL And 4) = 0 Then FuseMap.FLowBit2.Checked = True Else FuseMap.FLowBit2.Checked = False
        If (FL And 8) = 0 Then FuseMap.FLowBit3.Checked = True Else FuseMap.FLowBit3.Checked = False
        If (FL And 16) = 0 Then FuseMap.FLowBit4.Checked = True Else FuseMap.FLowBit4.Checked = False
        If (FL And 32) = 0 Then FuseMap.FLowBit5.Checked = True Else FuseMap.FLowBit5.Checked = False
        If (FL And 64) = 0 Then FuseMap.FLowBit6.Checked = True Else FuseMap.FLowBit6.Checked = False
        If (FL And 128) = 0 Then FuseMap.FLowBit7.Checked = True Else FuseMap.FLowBit7.Checked = False

        'Fuse High Bits
        If (FH And 1) = 0 Then FuseMap.FHighBit0.Checked = True Else FuseMap.FHighBit0.Checked = False
        If (FH And 2) = 0 Then FuseMap.FHighBit1.Checked = True Else FuseMap.FHighBit1.Checked = False
        If (FH And 4) = 0 Then FuseMap.FHighBit2.Checked = True Else FuseMap.FHighBit2.Checked = False
        If (FH And 8) = 0 Then FuseMap.FHighBit3.Checked = True Else FuseMap.FHighBit3.Checked = False
        If (FH And 16) = 0 Then FuseMap.FHighBit4.Checked = True Else FuseMap.FHighBit4.Checked = False
        If (FH And 32) = 0 Then FuseMap.FHighBit5.Checked = True Else FuseMap.FHighBit5.Checked = False
        If (FH And 64) = 0 Then FuseMap.FHighBit6.Checked = True Else FuseMap.FHighBit6.Checked = False
        If (FH And 128) = 0 Then FuseMap.FHighBit7.Checked = True Else FuseMap.FHighBit7.Checked = False

        'Fuse Ext Bits
        If (FX And 1) = 0 Then FuseMap.FExtBit0.Checked = True Else FuseMap.FExtBit0.Checked = False
        If (FX And 2) = 0 Then FuseMap.FExtBit1.Checked = True Else FuseMap.FExtBit1.Checked = False
        If (FX And 4) = 0 Then FuseMap.FExtBit2.Checked = True Else FuseMap.FExtBit2.Checked = False
        If (FX And 8) = 0 Then FuseMap.FExtBit3.Checked = True Else FuseMap.FExtBit3.Checked = False
        If (FX And 16) = 0 Then FuseMap.FExtBit4.Checked = True Else FuseMap.FExtBit4.Checked = False
        If (FX And 32) = 0 Then FuseMap.FExtBit5.Checked = True Else FuseMap.FExtBit5.Checked = False
        If (FX And 64) = 0 Then FuseMap.FExtBit6.Checked = True Else FuseMap.FExtBit6.Checked = False
        If (FX And 128) = 0 Then FuseMap.FExtBit7.Checked = True Else FuseMap.FExtBit7.Checked = False

        AT_CheckChangeStop = False
    End Sub
    ''' <summary>
    ''' Labels every bit box with its name from AVR.Flag and hides boxes without a name. Boxes named
    ''' SPIEN or RSTDISBL are disabled so they cannot be toggled on FuseMap. Calibration labels show
    ''' the name and the read value in hex, or stay empty when no name is set.
    ''' </summary>
    Public Sub AT_Read2FuseMap()

        If AVR.Flag(AT_LBit0) = "" Then
            FuseMap.LBit0.Visible = False
        Else
            FuseMap.LBit0.Visible = True
            FuseMap.LBit0.Text = AVR.Flag(AT_LBit0)
        End If

        If AVR.Flag(AT_LBit1) = "" Then
            FuseMap.LBit1.Visible = False
        Else
            FuseMap.LBit1.Visible = True
            FuseMap.LBit1.Text = AVR.Flag(AT_LBit1)
        End If
        If AVR.Flag(AT_LBit2) = "" Then
            FuseMap.LBit2.Visible = False
        Else
            FuseMap.LBit2.Visible = True
            FuseMap.LBit2.Text = AVR.Flag(AT_LBit2)
        End If
        If AVR.Flag(AT_LBit3) = "" Then
            FuseMap.LBit3.Visible = False
        Else
            FuseMap.LBit3.Visible = True
            FuseMap.LBit3.Text = AVR.Flag(AT_LBit3)
        End If
        If AVR.Flag(AT_LBit4) = "" Then
            FuseMap.LBit4.Visible = False
        Else
            FuseMap.LBit4.Visible = True
            FuseMap.LBit4.Text = AVR.Flag(AT_LBit4)
        End If
        If AVR.Flag(AT_LBit5) = "" Then
            FuseMap.LBit5.Visible = False
        Else
            FuseMap.LBit5.Visible = True
            FuseMap.LBit5.Text = AVR.Flag(AT_LBit5)
        End If
        If AVR.Flag(AT_LBit6) = "" Then
            FuseMap.LBit6.Visible = False
        Else
            FuseMap.LBit6.Visible = True
            FuseMap.LBit6.Text = AVR.Flag(AT_LBit6)
        End If
        If AVR.Flag(AT_LBit7) = "" Then
            FuseMap.LBit7.Visible = False
        Else
            FuseMap.LBit7.Visible = True
            FuseMap.LBit7.Text = AVR.Flag(AT_LBit7)
        End If

        ' The same disabling rule applies in every group, whatever the bit number.
        If AVR.Flag(AT_LBit0) = "SPIEN" Or AVR.Flag(AT_LBit0) = "RSTDISBL" Then
            FuseMap.LBit0.Enabled = False
        Else
            FuseMap.LBit0.Enabled = True
        End If
        If AVR.Flag(AT_LBit1) = "SPIEN" Or AVR.Flag(AT_LBit1) = "RSTDISBL" Then
            FuseMap.LBit1.Enabled = False
        Else
            FuseMap.LBit1.Enabled = True
        End If
        If AVR.Flag(AT_LBit2) = "SPIEN" Or AVR.Flag(AT_LBit2) = "RSTDISBL" Then
            FuseMap.LBit2.Enabled = False
        Else
            FuseMap.LBit2.Enabled = True
        End If
        If AVR.Flag(AT_LBit3) = "SPIEN" Or AVR.Flag(AT_LBit3) = "RSTDISBL" Then
            FuseMap.LBit3.Enabled = False
        Else
            FuseMap.LBit3.Enabled = True
        End If
        If AVR.Flag(AT_LBit4) = "SPIEN" Or AVR.Flag(AT_LBit4) = "RSTDISBL" Then
            FuseMap.LBit4.Enabled = False
        Else
            FuseMap.LBit4.Enabled = True
        End If
        If AVR.Flag(AT_LBit5) = "SPIEN" Or AVR.Flag(AT_LBit5) = "RSTDISBL" Then
            FuseMap.LBit5.Enabled = False
        Else
            FuseMap.LBit5.Enabled = True
        End If
        If AVR.Flag(AT_LBit6) = "SPIEN" Or AVR.Flag(AT_LBit6) = "RSTDISBL" Then
            FuseMap.LBit6.Enabled = False
        Else
            FuseMap.LBit6.Enabled = True
        End If
        If AVR.Flag(AT_LBit7) = "SPIEN" Or AVR.Flag(AT_LBit7) = "RSTDISBL" Then
            FuseMap.LBit7.Enabled = False
        Else
            FuseMap.LBit7.Enabled = True
        End If

        If AVR.Flag(AT_FLowBit0) = "" Then
            FuseMap.FLowBit0.Visible = False
        Else
            FuseMap.FLowBit0.Visible = True
            FuseMap.FLowBit0.Text = AVR.Flag(AT_FLowBit0)
        End If
        If AVR.Flag(AT_FLowBit1) = "" Then
            FuseMap.FLowBit1.Visible = False
        Else
            FuseMap.FLowBit1.Visible = True
            FuseMap.FLowBit1.Text = AVR.Flag(AT_FLowBit1)
        End If
        If AVR.Flag(AT_FLowBit2) = "" Then
            FuseMap.FLowBit2.Visible = False
        Else
            FuseMap.FLowBit2.Visible = True
            FuseMap.FLowBit2.Text = AVR.Flag(AT_FLowBit2)
        End If
        If AVR.Flag(AT_FLowBit3) = "" Then
            FuseMap.FLowBit3.Visible = False
        Else
            FuseMap.FLowBit3.Visible = True
            FuseMap.FLowBit3.Text = AVR.Flag(AT_FLowBit3)
        End If
        If AVR.Flag(AT_FLowBit4) = "" Then
            FuseMap.FLowBit4.Visible = False
        Else
            FuseMap.FLowBit4.Visible = True
            FuseMap.FLowBit4.Text = AVR.Flag(AT_FLowBit4)
        End If
        If AVR.Flag(AT_FLowBit5) = "" Then
            FuseMap.FLowBit5.Visible = False
        Else
            FuseMap.FLowBit5.Visible = True
            FuseMap.FLowBit5.Text = AVR.Flag(AT_FLowBit5)
        End If
        If AVR.Flag(AT_FLowBit6) = "" Then
            FuseMap.FLowBit6.Visible = False
        Else
            FuseMap.FLowBit6.Visible = True
            FuseMap.FLowBit6.Text = AVR.Flag(AT_FLowBit6)
        End If
        If AVR.Flag(AT_FLowBit7) = "" Then
            FuseMap.FLowBit7.Visible = False
        Else
            FuseMap.FLowBit7.Visible = True
            FuseMap.FLowBit7.Text = AVR.Flag(AT_FLowBit7)
        End If

        If AVR.Flag(AT_FLowBit0) = "SPIEN" Or AVR.Flag(AT_FLowBit0) = "RSTDISBL" Then
            FuseMap.FLowBit0.Enabled = False
        Else
            FuseMap.FLowBit0.Enabled = True
        End If
        If AVR.Flag(AT_FLowBit1) = "SPIEN" Or AVR.Flag(AT_FLowBit1) = "RSTDISBL" Then
            FuseMap.FLowBit1.Enabled = False
        Else
            FuseMap.FLowBit1.Enabled = True
        End If
        If AVR.Flag(AT_FLowBit2) = "SPIEN" Or AVR.Flag(AT_FLowBit2) = "RSTDISBL" Then
            FuseMap.FLowBit2.Enabled = False
        Else
            FuseMap.FLowBit2.Enabled = True
        End If
        If AVR.Flag(AT_FLowBit3) = "SPIEN" Or AVR.Flag(AT_FLowBit3) = "RSTDISBL" Then
            FuseMap.FLowBit3.Enabled = False
        Else
            FuseMap.FLowBit3.Enabled = True
        End If
        If AVR.Flag(AT_FLowBit4) = "SPIEN" Or AVR.Flag(AT_FLowBit4) = "RSTDISBL" Then
            FuseMap.FLowBit4.Enabled = False
        Else
            FuseMap.FLowBit4.Enabled = True
        End If
        If AVR.Flag(AT_FLowBit5) = "SPIEN" Or AVR.Flag(AT_FLowBit5) = "RSTDISBL" Then
            FuseMap.FLowBit5.Enabled = False
        Else
            FuseMap.FLowBit5.Enabled = True
        End If
        If AVR.Flag(AT_FLowBit6) = "SPIEN" Or AVR.Flag(AT_FLowBit6) = "RSTDISBL" Then
            FuseMap.FLowBit6.Enabled = False
        Else
            FuseMap.FLowBit6.Enabled = True
        End If
        If AVR.Flag(AT_FLowBit7) = "SPIEN" Or AVR.Flag(AT_FLowBit7) = "RSTDISBL" Then
            FuseMap.FLowBit7.Enabled = False
        Else
            FuseMap.FLowBit7.Enabled = True
        End If


        If AVR.Flag(AT_FHighBit0) = "" Then
            FuseMap.FHighBit0.Visible = False
        Else
            FuseMap.FHighBit0.Visible = True
            FuseMap.FHighBit0.Text = AVR.Flag(AT_FHighBit0)
        End If
        If AVR.Flag(AT_FHighBit1) = "" Then
            FuseMap.FHighBit1.Visible = False
        Else
            FuseMap.FHighBit1.Visible = True
            FuseMap.FHighBit1.Text = AVR.Flag(AT_FHighBit1)
        End If
        If AVR.Flag(AT_FHighBit2) = "" Then
            FuseMap.FHighBit2.Visible = False
        Else
            FuseMap.FHighBit2.Visible = True
            FuseMap.FHighBit2.Text = AVR.Flag(AT_FHighBit2)
        End If
        If AVR.Flag(AT_FHighBit3) = "" Then
            FuseMap.FHighBit3.Visible = False
        Else
            FuseMap.FHighBit3.Visible = True
            FuseMap.FHighBit3.Text = AVR.Flag(AT_FHighBit3)
        End If
        If AVR.Flag(AT_FHighBit4) = "" Then
            FuseMap.FHighBit4.Visible = False
        Else
            FuseMap.FHighBit4.Visible = True
            FuseMap.FHighBit4.Text = AVR.Flag(AT_FHighBit4)
        End If
        If AVR.Flag(AT_FHighBit5) = "" Then
            FuseMap.FHighBit5.Visible = False
        Else
            FuseMap.FHighBit5.Visible = True
            FuseMap.FHighBit5.Text = AVR.Flag(AT_FHighBit5)
        End If
        If AVR.Flag(AT_FHighBit6) = "" Then
            FuseMap.FHighBit6.Visible = False
        Else
            FuseMap.FHighBit6.Visible = True
            FuseMap.FHighBit6.Text = AVR.Flag(AT_FHighBit6)
        End If
        If AVR.Flag(AT_FHighBit7) = "" Then
            FuseMap.FHighBit7.Visible = False
        Else
            FuseMap.FHighBit7.Visible = True
            FuseMap.FHighBit7.Text = AVR.Flag(AT_FHighBit7)
        End If

        If AVR.Flag(AT_FHighBit0) = "SPIEN" Or AVR.Flag(AT_FHighBit0) = "RSTDISBL" Then
            FuseMap.FHighBit0.Enabled = False
        Else
            FuseMap.FHighBit0.Enabled = True
        End If
        If AVR.Flag(AT_FHighBit1) = "SPIEN" Or AVR.Flag(AT_FHighBit1) = "RSTDISBL" Then
            FuseMap.FHighBit1.Enabled = False
        Else
            FuseMap.FHighBit1.Enabled = True
        End If
        If AVR.Flag(AT_FHighBit2) = "SPIEN" Or AVR.Flag(AT_FHighBit2) = "RSTDISBL" Then
            FuseMap.FHighBit2.Enabled = False
        Else
            FuseMap.FHighBit2.Enabled = True
        End If
        If AVR.Flag(AT_FHighBit3) = "SPIEN" Or AVR.Flag(AT_FHighBit3) = "RSTDISBL" Then
            FuseMap.FHighBit3.Enabled = False
        Else
            FuseMap.FHighBit3.Enabled = True
        End If
        If AVR.Flag(AT_FHighBit4) = "SPIEN" Or AVR.Flag(AT_FHighBit4) = "RSTDISBL" Then
            FuseMap.FHighBit4.Enabled = False
        Else
            FuseMap.FHighBit4.Enabled = True
        End If
        If AVR.Flag(AT_FHighBit5) = "SPIEN" Or AVR.Flag(AT_FHighBit5) = "RSTDISBL" Then
            FuseMap.FHighBit5.Enabled = False
        Else
            FuseMap.FHighBit5.Enabled = True
        End If
        If AVR.Flag(AT_FHighBit6) = "SPIEN" Or AVR.Flag(AT_FHighBit6) = "RSTDISBL" Then
            FuseMap.FHighBit6.Enabled = False
        Else
            FuseMap.FHighBit6.Enabled = True
        End If
        If AVR.Flag(AT_FHighBit7) = "SPIEN" Or AVR.Flag(AT_FHighBit7) = "RSTDISBL" Then
            FuseMap.FHighBit7.Enabled = False
        Else
            FuseMap.FHighBit7.Enabled = True
        End If

        If AVR.Flag(AT_FExtBit0) = "" Then
            FuseMap.FExtBit0.Visible = False
        Else
            FuseMap.FExtBit0.Visible = True
            FuseMap.FExtBit0.Text = AVR.Flag(AT_FExtBit0)
        End If
        If AVR.Flag(AT_FExtBit1) = "" Then
            FuseMap.FExtBit1.Visible = False
        Else
            FuseMap.FExtBit1.Visible = True
            FuseMap.FExtBit1.Text = AVR.Flag(AT_FExtBit1)
        End If
        If AVR.Flag(AT_FExtBit2) = "" Then
            FuseMap.FExtBit2.Visible = False
        Else
            FuseMap.FExtBit2.Visible = True
            FuseMap.FExtBit2.Text = AVR.Flag(AT_FExtBit2)
        End If
        If AVR.Flag(AT_FExtBit3) = "" Then
            FuseMap.FExtBit3.Visible = False
        Else
            FuseMap.FExtBit3.Visible = True
            FuseMap.FExtBit3.Text = AVR.Flag(AT_FExtBit3)
        End If
        If AVR.Flag(AT_FExtBit4) = "" Then
            FuseMap.FExtBit4.Visible = False
        Else
            FuseMap.FExtBit4.Visible = True
            FuseMap.FExtBit4.Text = AVR.Flag(AT_FExtBit4)
        End If
        If AVR.Flag(AT_FExtBit5) = "" Then
            FuseMap.FExtBit5.Visible = False
        Else
            FuseMap.FExtBit5.Visible = True
            FuseMap.FExtBit5.Text = AVR.Flag(AT_FExtBit5)
        End If
        If AVR.Flag(AT_FExtBit6) = "" Then
            FuseMap.FExtBit6.Visible = False
        Else
            FuseMap.FExtBit6.Visible = True
            FuseMap.FExtBit6.Text = AVR.Flag(AT_FExtBit6)
        End If
        If AVR.Flag(AT_FExtBit7) = "" Then
            FuseMap.FExtBit7.Visible = False
        Else
            FuseMap.FExtBit7.Visible = True
            FuseMap.FExtBit7.Text = AVR.Flag(AT_FExtBit7)
        End If

        If AVR.Flag(AT_FExtBit0) = "SPIEN" Or AVR.Flag(AT_FExtBit0) = "RSTDISBL" Then
            FuseMap.FExtBit0.Enabled = False
        Else
            FuseMap.FExtBit0.Enabled = True
        End If
        If AVR.Flag(AT_FExtBit1) = "SPIEN" Or AVR.Flag(AT_FExtBit1) = "RSTDISBL" Then
            FuseMap.FExtBit1.Enabled = False
        Else
            FuseMap.FExtBit1.Enabled = True
        End If
        If AVR.Flag(AT_FExtBit2) = "SPIEN" Or AVR.Flag(AT_FExtBit2) = "RSTDISBL" Then
            FuseMap.FExtBit2.Enabled = False
        Else
            FuseMap.FExtBit2.Enabled = True
        End If
        If AVR.Flag(AT_FExtBit3) = "SPIEN" Or AVR.Flag(AT_FExtBit3) = "RSTDISBL" Then
            FuseMap.FExtBit3.Enabled = False
        Else
            FuseMap.FExtBit3.Enabled = True
        End If
        If AVR.Flag(AT_FExtBit4) = "SPIEN" Or AVR.Flag(AT_FExtBit4) = "RSTDISBL" Then
            FuseMap.FExtBit4.Enabled = False
        Else
            FuseMap.FExtBit4.Enabled = True
        End If
        If AVR.Flag(AT_FExtBit5) = "SPIEN" Or AVR.Flag(AT_FExtBit5) = "RSTDISBL" Then
            FuseMap.FExtBit5.Enabled = False
        Else
            FuseMap.FExtBit5.Enabled = True
        End If
        If AVR.Flag(AT_FExtBit6) = "SPIEN" Or AVR.Flag(AT_FExtBit6) = "RSTDISBL" Then
            FuseMap.FExtBit6.Enabled = False
        Else
            FuseMap.FExtBit6.Enabled = True
        End If
        If AVR.Flag(AT_FExtBit7) = "SPIEN" Or AVR.Flag(AT_FExtBit7) = "RSTDISBL" Then
            FuseMap.FExtBit7.Enabled = False
        Else
            FuseMap.FExtBit7.Enabled = True
        End If

        'Lesen der Kalibrierbytes
        If AVR.Calib0 = "" Then
            FuseMap.Calib0.Text = ""
        Else
            FuseMap.Calib0.Text = AVR.Calib0 & " CalibrierByte: " & Hex(AVR.VolCalib0)
        End If
        If AVR.Calib1 = "" Then
            FuseMap.Calib1.Text = ""
        Else
            FuseMap.Calib1.Text = AVR.Calib1 & " CalibrierByte: " & Hex(AVR.VolCalib1)
        End If
        If AVR.Calib2 = "" Then
            FuseMap.Calib2.Text = ""
        Else
            FuseMap.Calib2.Text = AVR.Calib2 & " CalibrierByte: " & Hex(AVR.VolCalib2)
        End If
        If AVR.Calib3 = "" Then
            FuseMap.Calib3.Text = ""
        Else
            FuseMap.Calib3.Text = AVR.Calib3 & " CalibrierByte: " & Hex(AVR.VolCalib3)
        End If


    End Sub
    ''' <summary>
    ''' Writes Daten, an array of 16-bit words, to an Intel HEX file. Each 16-byte data record holds
    ''' 8 words, low byte first, and records whose 8 words are all 65535 are left out. An extended
    ''' segment address record appears every 8000h words, and the end record comes last. Any
    ''' existing file is deleted first, and text is appended as it is built.
    ''' </summary>
    Public Function Intel_WriteWord(ByVal Datei As String, ByRef Daten As Array) As Boolean
        Dim I, J, RZ As Integer
        Dim DateiH As String
        Dim TextZeile As String = ""

        If My.Computer.FileSystem.FileExists(Datei) Then
            My.Computer.FileSystem.DeleteFile(Datei)
        End If

        AVR_FTDI.Fortschritt.Value = 0
        AVR_FTDI.Fortschritt.Maximum = Daten.Length - 8


        For I = 0 To Daten.Length - 1 Step 8
            'SuchmerkerText
            If I Mod &H8000 = 0 Then TextZeile = TextZeile & CsAdd(":02000002" & Microsoft.VisualBasic.Right("000" + Hex(I >> 3), 4))

            'Prüfe ob Daten kleiner ffff 'Sparversion
            RZ = 0
            ' Eight erased words sum to 8 * FFFFh = 7FFF8h, and only then is the record left out.
            For J = 0 To 7
                RZ = RZ + Daten(I + J)
            Next
            If RZ <> &H7FFF8 Then
                ' The record address is the byte address I * 2 cut to its low four hex digits; the
                ' segment record supplies the rest. I = 8008h gives 10010h and address 0010.
                DateiH = ":10" & Microsoft.VisualBasic.Right("000" + Hex(I * 2), 4) & "00"
                For J = 0 To 7
                    DateiH = DateiH _
                             & Microsoft.VisualBasic.Right("0" + Hex(Daten(I + J) Mod 256), 2) _
                             & Microsoft.VisualBasic.Right("0" + Hex(Daten(I + J) >> 8), 2)
                Next
                TextZeile = TextZeile & CsAdd(DateiH)
            End If

            If I Mod 2048 <> 0 Then
                My.Computer.FileSystem.WriteAllText(Datei, TextZeile, True)
                TextZeile = ""
            End If
            AVR_FTDI.Fortschritt.Value = I
        Next
        TextZeile = TextZeile & ":00000001FF"
        My.Computer.FileSystem.WriteAllText(Datei, TextZeile, True)
        AVR_FTDI.Fortschritt.Value = 0
    End Function
    ''' <summary>
    ''' Byte version for EEPROM: 16 bytes per record, left out when all are FFh (sum FF0h), a
    ''' segment record every 10000h bytes with I &gt;&gt; 4, and the end record last. It loops to
    ''' AVR.EEPROM rather than Daten.Length, so Daten must hold at least that many bytes rounded up
    ''' to 16.
    ''' </summary>
    Public Function Intel_WriteByte(ByVal Datei As String, ByRef Daten As Array) As Boolean
        Dim I, J, RZ As Integer
        Dim DateiH As String
        Dim TextZeile As String = ""


        If My.Computer.FileSystem.FileExists(Datei) Then
            My.Computer.FileSystem.DeleteFile(Datei)
        End If

        AVR_FTDI.Fortschritt.Value = 0
        AVR_FTDI.Fortschritt.Maximum = Daten.Length - 16

        For I = 0 To AVR.EEPROM - 1 Step 16
            'SuchmerkerText
            If I Mod &H10000 = 0 Then TextZeile = TextZeile & CsAdd(":02000002" & Microsoft.VisualBasic.Right("000" + Hex(I >> 4), 4))

            'Prüfe ob Daten kleiner ffff 'Sparversion
            RZ = 0
            For J = 0 To 15
                RZ = RZ + Daten(I + J)
            Next

            If RZ <> &HFF0 Then
                DateiH = ":10" & Microsoft.VisualBasic.Right("000" + Hex(I), 4) & "00"
                For J = 0 To 15
                    DateiH = DateiH _
                             & Microsoft.VisualBasic.Right("0" + Hex(Daten(I + J)), 2)
                Next
                TextZeile = TextZeile & CsAdd(DateiH)
            End If

            If I Mod 4096 <> 0 Then
                My.Computer.FileSystem.WriteAllText(Datei, TextZeile, True)
                TextZeile = ""
            End If
            AVR_FTDI.Fortschritt.Value = I
        Next
        TextZeile = TextZeile & ":00000001FF"

        My.Computer.FileSystem.WriteAllText(Datei, TextZeile, True)
        AVR_FTDI.Fortschritt.Value = 0
    End Function
    ''' <summary>
    ''' Appends the Intel HEX checksum and a line break. It sums every two-digit hex pair after the
    ''' leading colon and takes the two's complement. :020000021000 sums to 14h and gives 100h - 14h
    ''' = ECh; a sum of 0 mod 256 gives 100h, whose last two digits are 00.
    ''' </summary>
    Public Function CsAdd(ByVal Line As String) As String
        Dim I, Summe As Integer

        Summe = 0
        ' String indexing is 0-based, so I = 1 is the first character after the colon. Line must
        ' have an odd length for the last pair to exist.
        For I = 1 To Len(Line) - 1 Step 2
            Summe = Summe + Val("&h" & Line(I) & Line(I + 1))
        Next
        Summe = 256 - (Summe Mod 256)


        Return Line & Right("0" & Hex(Summe), 2) & vbNewLine
    End Function
    ''' <summary>
    ''' Loads an Intel HEX file into Daten as 16-bit words, low byte first, after filling all of
    ''' Daten with 65535. It first estimates the highest byte address from the last segment record
    ''' and the record before the end record, and refuses files beyond Daten.Length * 2 bytes. It
    ''' then parses records from the start. Returns True only when the end record is reached with
    ''' every checksum correct. An unknown record type, a bad checksum or data beyond Daten stops
    ''' parsing and returns False, keeping what was already stored.
    ''' </summary>
    Public Function Intel_ReadWord(ByVal Datei As String, ByRef Daten As Array) As Boolean
        Dim J As Integer
        Dim Dateiinhalt As String

        Dim AbsAdr, Summe, DataLen As Integer
        Dim RecordType As String
        Dim Checksum3B As Byte
        Dim Checksum1B As Byte
        Dim BasisAdr As Integer
        Dim SeitenAdr As Integer
        Dim AVRAdr As Integer

        AVR_FTDI.Fortschritt.Value = 0
        Intel_ReadWord = False
        If My.Computer.FileSystem.FileExists(Datei) Then
            Dateiinhalt = My.Computer.FileSystem.ReadAllText(Datei, System.Text.Encoding.Default)
            Dateiinhalt = UCase(Dateiinhalt)
            AVR_FTDI.Fortschritt.Maximum = Len(Dateiinhalt)

            'Get Seite anfangs_Adresse
            SeitenAdr = InStrRev(Dateiinhalt, ":02000002", -1)
            ' The last :02000002 record's segment times 16 is the base byte address of the file's
            ' final part.
            If SeitenAdr = 0 Then
                AVRAdr = 0
            Else
                AVRAdr = CInt(Val("&H" & Mid(Dateiinhalt, SeitenAdr + 9, 4)) * 16)
            End If

            'Get Ende Adresse
            SeitenAdr = InStrRev(Dateiinhalt, ":00000001FF", -1)
            ' Without an end record the file is rejected before Daten is touched.
            If SeitenAdr = 0 Then
                Exit Function
            End If


            ' Steps back to the record just before the end record. Its length plus its address,
            ' added to the base, estimate the end address.
            SeitenAdr = InStrRev(Dateiinhalt, ":", SeitenAdr - 1)

            AVRAdr = CInt(AVRAdr + Val("&H" & Mid(Dateiinhalt, SeitenAdr + 1, 2)) _
                          + Val("&H" & Mid(Dateiinhalt, SeitenAdr + 3, 4)))

            ' Compared in bytes, hence Daten.Length * 2.
            If AVRAdr > Daten.Length * 2 Then
                AVR_FTDI.InfoBox.AppendText(vbNewLine & "!!! FLASH-File ist größer als der AVR-Speicher !!!" & vbNewLine)
            Else

                For J = 0 To Daten.Length - 1
                    Daten(J) = FT_USBBuffer
                Next


                'Suche nach einer Adresse
                AbsAdr = 0
                BasisAdr = 0
                ' Each pass finds the next ':' within the following 256 characters and handles one
                ' record.
                Do While True
                    'Erste eine ":"
                    AbsAdr = AbsAdr + InStr(Mid(Dateiinhalt, AbsAdr + 1, 256), ":")

                    'Dann ist der Prozentbalken dran
                    AVR_FTDI.Fortschritt.Value = AbsAdr
                    AVR_FTDI.Fortschritt.Refresh()


                    'Lese welche Art von Befehl
                    RecordType = Mid(Dateiinhalt, AbsAdr + 7, 2)
                    ' Relative to the colon at AbsAdr: the length is at + 1, the address at + 3,
                    ' the type at + 7 and the data from + 9.
                    If RecordType = "00" Then
                        'Befehl für Daten lesen machen
                        'Lese die Empfangene Länge
                        DataLen = CInt(Val("&H" & Mid(Dateiinhalt, AbsAdr + 1, 2)))

                        'Ermittle die AVR Adresse
                        Checksum1B = CByte(Val("&H" & Mid(Dateiinhalt, AbsAdr + 5, 2)))
                        Checksum3B = CByte(Val("&H" & Mid(Dateiinhalt, AbsAdr + 3, 2)))
                        ' Summe adds up every byte of the record, including its checksum; a
                        ' valid record sums to a multiple of 256. The byte address is halved into
                        ' a word index, so address 0124h becomes word 0092h.
                        Summe = DataLen + Checksum1B + Checksum3B

                        'Ermittle die EEPROM Adresse des Anfangs
                        SeitenAdr = Checksum3B * 128 + (Checksum1B >> 1)

                        'Teste ob Daten richtig in AVR Passen
                        If (BasisAdr + SeitenAdr + (DataLen >> 1)) > Daten.Length Then
                            ' A record whose last word would run past the array end stops parsing
                            ' and returns False.
                            AVR_FTDI.InfoBox.AppendText(vbNewLine & "!!! FLASH-File ist größer als der AVR-Speicher !!!" & vbNewLine)
                            Exit Do
                        End If

                        'Lese die Bytes die im Empfang sind
                        For J = 0 To DataLen - 1 Step 2
                            'Ermittle die AVR Adresse
                            Checksum1B = CByte(Val("&H" & Mid(Dateiinhalt, AbsAdr + 9 + J * 2, 2)))
                            ' Bytes arrive as low then high; each pair becomes one word.
                            Checksum3B = CByte(Val("&H" & Mid(Dateiinhalt, AbsAdr + 11 + J * 2, 2)))
                            Summe = Summe + Checksum1B + Checksum3B

                            'Daten erstellen
                            Daten(BasisAdr + SeitenAdr + (J >> 1)) = Checksum3B * 256 + Checksum1B
                        Next

                        'Lese Checksumme
                        Summe = Summe + CInt(Val("&H" & Mid(Dateiinhalt, AbsAdr + 9 + DataLen * 2, 2)))
                    ElseIf RecordType = "01" Then
                        ' Only the exact end record counts, and it sets the result to True.
                        If Mid(Dateiinhalt, AbsAdr, 11) = ":00000001FF" Then
                            'Ende des Befehls
                            Intel_ReadWord = True
                            AVR_FTDI.Fortschritt.Value = 0
                            AVR_FTDI.Fortschritt.Refresh()

                            Exit Do
                        End If
                    ElseIf RecordType = "02" Then
                        'Neue Adresse wird gesetzt
                        Summe = 4
                        ' Segment record: its checksum starts at 4, the sum of length 02 and type
                        ' 02. BasisAdr becomes the segment times 8, the word address of segment *
                        ' 16 bytes, so segment 1000h gives word 8000h.
                        Checksum1B = CByte(Val("&H" & Mid(Dateiinhalt, AbsAdr + 9, 2)))
                        Checksum3B = CByte(Val("&H" & Mid(Dateiinhalt, AbsAdr + 11, 2)))
                        Summe = Summe + Checksum1B + Checksum3B + Val("&H" & Mid(Dateiinhalt, AbsAdr + 13, 2))

                        BasisAdr = Checksum1B * 2048 + Checksum3B * 8


                    Else
                        'Der Befehl wurde nicht erkannt.
                        Exit Do
                    End If

                    'Prüfe ob Checksumme korrekt ist
                    If (Summe Mod 256) <> 0 Then
                        ' A record whose bytes plus checksum are not 0 mod 256 stops the load and
                        ' returns False.
                        Exit Do
                    End If

                Loop
            End If
        End If
    End Function
    ''' <summary>
    ''' Byte version for EEPROM with the same record walk as Intel_ReadWord. The differences: Daten
    ''' is prefilled with 255, addresses are byte addresses, a segment counts 16 bytes, and the size
    ''' checks compare against Daten.Length directly.
    ''' </summary>
    Public Function Intel_ReadByte(ByVal Datei As String, ByRef Daten As Array) As Boolean
        Dim J As Integer
        Dim Dateiinhalt As String

        'Schnibbel File
        Dim AbsAdr, Summe, DataLen As Integer
        Dim RecordType As String
        Dim Checksum3B As Byte
        Dim Checksum1B As Byte
        Dim BasisAdr As Integer
        Dim SeitenAdr As Integer
        Dim AVRAdr As Integer

        AVR_FTDI.Fortschritt.Value = 0
        Intel_ReadByte = False
        If My.Computer.FileSystem.FileExists(Datei) Then
            Dateiinhalt = My.Computer.FileSystem.ReadAllText(Datei, System.Text.Encoding.Default)
            Dateiinhalt = UCase(Dateiinhalt)
            AVR_FTDI.Fortschritt.Maximum = Len(Dateiinhalt)

            'Get Seite anfangs_Adresse
            SeitenAdr = InStrRev(Dateiinhalt, ":02000002", -1)
            If SeitenAdr = 0 Then
                AVRAdr = 0
            Else
                AVRAdr = CInt(Val("&H" & Mid(Dateiinhalt, SeitenAdr + 9, 4)) * 16)
            End If

            'Get Ende Adresse
            SeitenAdr = InStrRev(Dateiinhalt, ":00000001FF", -1)
            If SeitenAdr = 0 Then
                Exit Function
            End If


            SeitenAdr = InStrRev(Dateiinhalt, ":", SeitenAdr - 1)

            AVRAdr = CInt(AVRAdr + Val("&H" & Mid(Dateiinhalt, SeitenAdr + 1, 2)) _
                          + Val("&H" & Mid(Dateiinhalt, SeitenAdr + 3, 4)))

            If AVRAdr > Daten.Length Then
                AVR_FTDI.InfoBox.AppendText(vbNewLine & "!!! EEPROM-File ist größer als der AVR-Speicher !!!" & vbNewLine)
            Else

                For J = 0 To Daten.Length - 1
                    Daten(J) = 255
                Next


                'Suche nach einer Adresse
                AbsAdr = 0
                BasisAdr = 0
                Do While True
                    'Erste eine ":"
                    AbsAdr = AbsAdr + InStr(Mid(Dateiinhalt, AbsAdr + 1, 256), ":")

                    'Dann ist der Prozentbalken dran
                    AVR_FTDI.Fortschritt.Value = AbsAdr
                    AVR_FTDI.Fortschritt.Refresh()


                    'Lese welche Art von Befehl
                    RecordType = Mid(Dateiinhalt, AbsAdr + 7, 2)
                    If RecordType = "00" Then
                        'Befehl für Daten lesen machen
                        'Lese die Empfangene Länge
                        DataLen = CInt(Val("&H" & Mid(Dateiinhalt, AbsAdr + 1, 2)))

                        'Ermittle die AVR Adresse
                        Checksum1B = CByte(Val("&H" & Mid(Dateiinhalt, AbsAdr + 5, 2)))
                        Checksum3B = CByte(Val("&H" & Mid(Dateiinhalt, AbsAdr + 3, 2)))
                        ' Summe starts with the length and address bytes; type 00 adds nothing.
                        Summe = DataLen + Checksum1B + Checksum3B

                        'Ermittle die EEPROM Adresse des Anfangs
                        SeitenAdr = Checksum3B * 256 + Checksum1B

                        'Teste ob Daten richtig in AEEPROM Passen
                        If (BasisAdr + SeitenAdr + DataLen) > Daten.Length Then
                            AVR_FTDI.InfoBox.AppendText(vbNewLine & "!!! EEPROM-File ist größer als der AVR-Speicher !!!" & vbNewLine)
                            Exit Do
                        End If

                        'Lese die Bytes die im Empfang sind
                        For J = 0 To DataLen - 1
                            'Ermittle die AVR Adresse
                            Checksum1B = CByte(Val("&H" & Mid(Dateiinhalt, AbsAdr + 9 + J * 2, 2)))
                            Summe = Summe + Checksum1B

                            'Daten erstellen
                            Daten(BasisAdr + SeitenAdr + J) = Checksum1B
                        Next

                        'Lese Checksumme
                        Summe = Summe + CInt(Val("&H" & Mid(Dateiinhalt, AbsAdr + 9 + DataLen * 2, 2)))
                    ElseIf RecordType = "01" Then
                        If Mid(Dateiinhalt, AbsAdr, 11) = ":00000001FF" Then
                            'Ende des Befehls
                            Intel_ReadByte = True
                            AVR_FTDI.Fortschritt.Value = 0
                            AVR_FTDI.Fortschritt.Refresh()
                            Exit Do
                        End If
                    ElseIf RecordType = "02" Then
                        'Neue Adresse wird gesetzt
                        Summe = 4
                        Checksum1B = CByte(Val("&H" & Mid(Dateiinhalt, AbsAdr + 9, 2)))
                        Checksum3B = CByte(Val("&H" & Mid(Dateiinhalt, AbsAdr + 11, 2)))
                        Summe = Summe + Checksum1B + Checksum3B + Val("&H" & Mid(Dateiinhalt, AbsAdr + 13, 2))

                        ' Segment times 16 as a byte offset, so segment 0100h gives 1000h.
                        BasisAdr = Checksum1B * 4096 + Checksum3B * 16
                    Else
                        'Der Befehl wurde nicht erkannt.
                        Exit Do
                    End If

                    'Prüfe ob Checksumme korrekt ist
                    If (Summe Mod 256) <> 0 Then
                        Exit Do
                    End If

                Loop
            End If
        End If
    End Function
    ''' <summary>
    ''' Appends rows of eight words to InfoBox, each with a five-digit hex address, for offsets 0 to
    ''' Count in steps of 8. Rows therefore run to the next multiple of 8 past Count. Printing stops
    ''' early, with what has been built so far, when the index reaches the end of Daten.
    ''' </summary>
    Public Sub DumpFlash(ByVal Adresse As Integer, ByRef Count As Integer, ByVal Daten As Array)
        Dim Text As String = ""
        Dim ZeiNr As Integer
        Dim StelNr As Integer

        For ZeiNr = 0 To Count Step 8
            Text = Text & Microsoft.VisualBasic.Right("0000" + Hex(Adresse + ZeiNr), 5) & ": "
            For StelNr = 0 To 7
                If Adresse + ZeiNr + StelNr = Daten.Length Then
                    AVR_FTDI.InfoBox.AppendText(Text)
                    AVR_FTDI.InfoBox.ScrollToCaret()
                    Exit Sub
                End If
                ' Four hex digits per word, zero-padded.
                Text = Text & Microsoft.VisualBasic.Right("000" + Hex(Daten(Adresse + ZeiNr + StelNr)), 4) & " "
            Next
            Text = Text & vbNewLine
        Next
        AVR_FTDI.InfoBox.AppendText(Text)
        AVR_FTDI.InfoBox.ScrollToCaret()
    End Sub
    ''' <summary>
    ''' Same layout with sixteen two-digit bytes per row.
    ''' </summary>
    Public Sub DumpEEProm(ByVal Adresse As Integer, ByRef Count As Integer, ByVal Daten As Array)
        Dim Text As String = ""
        Dim ZeiNr As Integer
        Dim StelNr As Integer

        For ZeiNr = 0 To Count Step 16
            Text = Text & Microsoft.VisualBasic.Right("0000" + Hex(Adresse + ZeiNr), 5) & ": "
            For StelNr = 0 To 15
                If Adresse + ZeiNr + StelNr = Daten.Length Then
                    AVR_FTDI.InfoBox.AppendText(Text)
                    AVR_FTDI.InfoBox.ScrollToCaret()
                    Exit Sub
                End If
                Text = Text & Microsoft.VisualBasic.Right("0" + Hex(Daten(Adresse + ZeiNr + StelNr)), 2) & " "
            Next
            Text = Text & vbNewLine
        Next
        AVR_FTDI.InfoBox.AppendText(Text)
        AVR_FTDI.InfoBox.ScrollToCaret()
    End Sub

#Region "Testfunktionen"
    ''' <summary>
    ''' Measures how fast the FTDI chip really clocks out bit-bang bytes. If it is much slower than
    ''' assumed, it scales FT_BaudFakt and re-measures FT_BaudMax and FT_BaudTop. Every call starts
    ''' from the defaults 31, 312500 and 3000000, ends with AT_Speed and the normal I/O mask
    ''' restored, and reports the new limits in kHz.
    ''' </summary>
    Public Sub FT_Test()
        Dim Diff As UInteger
        Dim Ende As UInteger
        Dim I As Byte


        FT_BaudFakt = 31
        FT_BaudMax = 312500
        FT_BaudTop = 3000000

        ' Sets the USB receive transfer size to 65535 and makes all pins inputs, so the test bytes
        ' drive nothing.
        FT_Device.InTransferSize(FT_USBBuffer)
        FT_Device.SetBitMode(0, 4)

        ' 10000 kHz * 31 = 310000 baud, just under FT_BaudMax, so it is set exactly; 10001 zero
        ' bytes are then timed.
        FT_SetBaudRate(10000)
        Array.Clear(FT_OutBuffer, 0, 64001)
        AT_CommandEx(10000)
        ' CUInt rounds to the nearest integer, with halves to even, so up to 75 ms gives Diff 2 or
        ' less and skips calibration, while 76 ms gives 3.
        Diff = CUInt(FT_Mess_ms / 30)


        If Diff > 2 Then
            'Lesen und Übernahmen der Testparameter
            AVR_FTDI.InfoBox.AppendText(FT_Mess_ms.ToString & " ms für 5000 Bit ist sehr langsam - calibriere FT232." & vbNewLine)
            AVR_FTDI.InfoBox.Refresh()

            ' For example, Diff 4 raises the factor from 31 to 124.
            FT_BaudFakt = CInt(FT_BaudFakt * Diff)

            'Zweiter Test
            If (Diff * FT_BaudMax) > 1000000 Then
                'Die Limitfrequenz ist so hoch das sie nicht als Test geht. 
                FT_BaudMax = 1000000
                ' When the scaled limit would exceed 1000000 baud, the search starts at 1000000
                ' and times 10000 bytes as the reference Ende.
                FT_Device.SetBaudRate(CUInt(FT_BaudMax))
                AT_CommandEx(CInt(FT_BaudMax / 100))
                Ende = CUInt(FT_Mess_ms)
                AVR_FTDI.InfoBox.AppendText("Calibierung ")
                AVR_FTDI.InfoBox.ScrollToCaret()
                AVR_FTDI.InfoBox.Refresh()
                ' Tries adding 2^20 down to 2^1 baud, each time sending 1/100 of the trial rate in
                ' bytes, so ideal times stay equal. A step is kept when Ende divided by the new
                ' time stays below 1.5; a measured 0 ms gives an infinite ratio and the step is
                ' rejected.
                I = 20
                Do While I <> 0
                    Diff = CUInt(2 ^ I)
                    FT_Device.SetBaudRate(CUInt(FT_BaudMax + Diff))
                    AT_CommandEx(CInt((FT_BaudMax + Diff) / 100))
                    I = I - 1

                    If (Ende / FT_Mess_ms) < 1.5 Then
                        FT_BaudMax = CInt(FT_BaudMax + Diff)
                    End If
                    AVR_FTDI.InfoBox.AppendText(".")
                    AVR_FTDI.InfoBox.Refresh()
                Loop

            Else
                ' Otherwise the limit scales by the same factor as FT_BaudFakt.
                FT_BaudMax = CInt(FT_BaudMax * Diff)
            End If


            'Test auf die Top Frequenz
            FT_Device.SetBaudRate(CUInt(FT_BaudMax + 1))
            ' 60000 bytes at FT_BaudMax + 1. With factor 124 and 100 ms, FT_BaudTop becomes
            ' 1500000 * 124 / 100 = 1860000.
            AT_CommandEx(60000)
            FT_BaudTop = CInt((1500000 * FT_BaudFakt) / FT_Mess_ms)

            AVR_FTDI.InfoBox.AppendText(vbNewLine & "Speedfaktor von 31 erhöht auf " & FT_BaudFakt.ToString)
            ' Limits in kHz are the baud rate divided by FT_BaudFakt, the inverse of
            ' FT_SetBaudRate.
            AVR_FTDI.InfoBox.AppendText(vbNewLine & "Linar-Limit als AVR-Referenz in kHz " & Int(FT_BaudMax / FT_BaudFakt).ToString)
            AVR_FTDI.InfoBox.AppendText(vbNewLine & "Absolut-Limit AVR-Referenz in kHz " & Int(FT_BaudTop / FT_BaudFakt).ToString & vbNewLine)
            AVR_FTDI.InfoBox.ScrollToCaret()


        End If

        FT_SetBaudRate(AT_Speed)
        FT_Device.SetBitMode(FT_IOMask, 4)
    End Sub
    ''' <summary>
    ''' Converts a clock in kHz to a baud rate using FT_BaudFakt. Up to FT_BaudMax the product is
    ''' set as is; between FT_BaudMax and FT_BaudTop it is clamped to FT_BaudMax; at FT_BaudTop or
    ''' above, FT_BaudMax + 1 is used. With the defaults, 100 kHz gives 3100 baud, 20000 kHz gives
    ''' 620000 clamped to 312500, and 100000 kHz gives 3100000, which selects 312501.
    ''' </summary>
    Public Sub FT_SetBaudRate(ByVal AVR_Speed_kHz As Integer)
        Dim Baudwant As Integer = AVR_Speed_kHz * FT_BaudFakt

        If Baudwant > FT_BaudMax Then
            If Baudwant < FT_BaudTop Then
                FT_Device.SetBaudRate(CUInt(FT_BaudMax))
            Else
                FT_Device.SetBaudRate(CUInt(FT_BaudMax + 1))
            End If
        Else
            FT_Device.SetBaudRate(CUInt(Baudwant))
        End If
    End Sub
#End Region

End Module
