Imports System.Reflection
Imports AVR_FTDI_ISP_Prog.Gui
Imports AVR_FTDI_ISP_Prog.Project
Imports AVR_FTDI_ISP_Prog.Session

''' <summary>
''' The rules the program rests on, through its own functions.
''' </summary>
Public Class RuleTests
    ' Intel HEX: written and read back the same; a segment record moves the data
    ' (segment 0010h to word 80h); a bad checksum, a missing end record and a file larger than the
    ' part are refused.
    <Fact>
    Public Sub IntelHexRoundTripAndRefusals()
        ' The round trip needs an opened target, since the reader checks a file's size against the
        ' part's memory.
        OpenTarget()
        Dim Words(4095) As UShort
        Dim Bytes(511) As Byte
        ' Data words come in runs of nine at every 700th word (word 701 holds 4907); all other
        ' words stay FFFFh, like erased flash.
        For i As Integer = 0 To 4095 : Words(i) = If(i Mod 700 < 9, CUShort(i * 7), &HFFFFUS) : Next
        ' Three bytes per hundred hold their index modulo 256 (byte 300 holds 44), and the rest
        ' stay FFh.
        For i As Integer = 0 To 511 : Bytes(i) = If(i Mod 100 < 3, CByte(i Mod 256), CByte(&HFF)) : Next
        Dim WordsAgain(4095) As UShort
        Dim BytesAgain(511) As Byte
        ' Writing runs on the UI thread through Run; the reads below return whether the file was
        ' taken.
        Run(Sub()
                ATMEL_ISP.Intel_WriteWord(Files & "/round.hex", Words)
                ATMEL_ISP.Intel_WriteByte(Files & "/round.eep", Bytes)
            End Sub)
        Assert.True(Read(Function() ATMEL_ISP.Intel_ReadWord(Files & "/round.hex", WordsAgain)))
        Assert.True(Read(Function() ATMEL_ISP.Intel_ReadByte(Files & "/round.eep", BytesAgain)))
        Assert.Equal(Words, WordsAgain)
        Assert.Equal(Bytes, BytesAgain)
        ' Segment 0010h times 16 is byte 100h, which is word 80h; the data bytes 34 12 are stored
        ' low byte first, giving word 1234h.
        Dim Segment As String = Put(Files, "segment.hex", ":020000020010EC" & vbCrLf & ":020000003412B8" & vbCrLf & ":00000001FF" & vbCrLf)
        Assert.True(Read(Function() ATMEL_ISP.Intel_ReadWord(Segment, WordsAgain)))
        Assert.Equal(&H1234, CInt(WordsAgain(128)))

        ' Three files are refused: one has a data byte changed without its checksum, one lacks the
        ' end record, and one writes four bytes from 1FFEh up to 2001h, past the 8192 bytes of
        ' 4096 words.
        For Each Bad As String In {FlashHex(&H1234).Replace("0C9434", "0C9435"), FlashHex(&H1234).Replace(":00000001FF", ""),
                                   ":041FFE0001020304D5" & vbCrLf & ":00000001FF" & vbCrLf}
            Dim FileName As String = Put(Files, "bad.hex", Bad)
            Assert.False(Read(Function() ATMEL_ISP.Intel_ReadWord(FileName, WordsAgain)), Bad)
        Next
        ' Only the last refusal leaves the size message at the end of the info box.
        Assert.EndsWith("!!! FLASH-File ist größer als der AVR-Speicher !!!", InfoText().TrimEnd())
    End Sub

    ' CheckDev: case does not count; a part in brackets may be dropped or taken.
    <Fact>
    Public Sub DeviceNameRules()
        Start()
        ' CheckDev is a private instance method, so it is reached through reflection.
        Dim CheckDev As MethodInfo = GetType(AVR_FTDI).GetMethod("CheckDev", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim Window As AVR_FTDI = Read(Function() Main)
        Dim Matches = Function(Soll As String, Ist As String) CBool(CheckDev.Invoke(Window, {Soll, Ist}))
        Assert.True(Matches("atmega8", "ATmega8"))
        Assert.True(Matches("ATtiny2313", "ATtiny2313(A)"))
        Assert.True(Matches("ATTINY2313A", "ATtiny2313(A)"))
        ' A suffix outside the brackets does not match, and neither does a longer name that only
        ' starts with the expected one.
        Assert.False(Matches("ATtiny2313B", "ATtiny2313(A)"))
        Assert.False(Matches("ATmega88", "ATmega8"))
    End Sub

    ' The description file and template readers: the first occurrence of a key counts, every "="
    ' is dropped, a missing key gives ""; a preset gives its mask and data bits.
    <Fact>
    Public Sub DescriptionAndTemplateReaders()
        Start()
        ' FT_FlagSetup is shared state, so its value is saved here and put back in Finally for the
        ' other tests.
        Dim Setup As String = ATMEL_ISP.FT_FlagSetup
        Try
            ATMEL_ISP.FT_FlagSetup = "FLASH = 4096" & vbCrLf & "FLASHblock = 32" & vbCrLf & "Name = A=B" & vbCrLf
            ' "A=B" reads as "AB" because every "=" is dropped, and the missing SRAM key gives "".
            Assert.Equal({"4096", "32", "AB", ""}, {"FLASH", "FLASHblock", "Name", "SRAM"}.Select(Function(K) ATMEL_ISP.AT_Get_Name(K)).ToArray())
        Finally
            ATMEL_ISP.FT_FlagSetup = Setup
        End Try
        Dim Entry As ATMEL_ISP.UFFSt = ATMEL_ISP.AT_Get_UFF_Entry("Test # 11xx0000 xxxxxxxx 00000001 1x1x1x1x")
        Assert.Equal("Test", Entry.ItemName)
        ' A mask bit is 1 where the pattern has x, and a data bit is 1 where it has 1: for
        ' 11xx0000 the mask is 30h (48) and the data C0h (192); for 1x1x1x1x they are 55h and AAh.
        Assert.Equal({48, 192, 255, 0, 0, 1, &H55, &HAA}, {Entry.LBMask, Entry.LBData, Entry.FLMask, Entry.FLData,
                                                          Entry.FHMask, Entry.FHData, Entry.FXMask, Entry.FXData}.Select(Function(B) CInt(B)).ToArray())
        ' A line without "#" yields an entry with no name.
        Assert.Equal("", ATMEL_ISP.AT_Get_UFF_Entry("ohne Raute").ItemName)
        Run(Sub() Forms.FT232R.TplBuffer = "TplName = A" & vbCrLf & "MISO = RXD (D1)" & vbCrLf)
        Assert.Equal("RXD (D1)", Read(Function() Forms.FT232R.Tpl_Get_Name("MISO")))
    End Sub

    ' The .fuses file: every key AVR_FTDI_Shown replays is written by WriteFuses
    ' with the value in use.
    <Fact>
    Public Sub FusesFileHoldsEveryReplayedKey()
        OpenTarget()
        Run(Sub() Main.WriteFuses(Files & "/keys"))
        Dim Value = Function(Key As String) Read(Function()
                                                      ' The .fuses file is fed to the template reader, so
                                                      ' it must use the same key = value lines.
                                                      Forms.FT232R.TplBuffer = File.ReadAllText(Files & "/keys.fuses")
                                                      Return Forms.FT232R.Tpl_Get_Name(Key)
                                                  End Function)
        ' Fuse values and IOMask are written as hex text; Speed below is decimal.
        Dim Hex = Function(Key As String) CInt(Val("&H" & Value(Key)))
        Assert.Equal({CInt(ATMEL_ISP.AT_LBit_New), ATMEL_ISP.AT_FLowBit_New, ATMEL_ISP.AT_FHighBit_New, ATMEL_ISP.AT_FExtBit_New,
                      ATMEL_ISP.AT_LBit_Flash, ATMEL_ISP.AT_FLowBit_Flash, ATMEL_ISP.AT_FHighBit_Flash, ATMEL_ISP.AT_FExtBit_Flash, ATMEL_ISP.FT_IOMask},
                     {"AF_LockBits", "AF_FuseBits", "AF_HighFuseBits", "AF_ExtFuseBits", "FF_LockBits", "FF_FuseBits",
                      "FF_HighFuseBits", "FF_ExtFuseBits", "IOMask"}.Select(Hex).ToArray())
        Assert.Equal(ATMEL_ISP.AT_Speed, CInt(Val(Value("Speed"))))
        Dim Entry As FT232R.Tpl = Read(Function() Forms.FT232R.TplEntry)
        ' FT232RBeschreibung.org must hold the first adapter's own description, and .prog the
        ' template's; Reconfig is compared as "True" or "False".
        Assert.Equal({Entry.TplName, Adapter1, Entry.FT232RBeschreibung, Entry.FT232RSeriennummer, Entry.MISO, Entry.MOSI, Entry.SCK,
                      Entry.Reset, Entry.VCC, Entry.CLK6, Entry.CLK12, Entry.Reconfig.ToString},
                     {"TplName", "FT232RBeschreibung.org", "FT232RBeschreibung.prog", "FT232RSeriennummer", "MISO", "MOSI", "SCK",
                      "Reset", "VCC", "CLK6", "CLK12", "Reconfig"}.Select(Value).ToArray())
    End Sub
End Class
