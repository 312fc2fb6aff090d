' Part of the FTD2XX_NET stand-in: the simulated ATmega8 on the adapter's pins, a device that can't
' be had here. While reset is low it takes 32-bit serial programming instructions, MSB first, a bit
' on each rising SCK edge, and shifts out on MISO (changed on the falling edge) during each byte the
' byte it received before and during the fourth byte the instruction's result. Signature 1E 93 07,
' 4096 words of flash in pages of 32 words, 512 bytes of EEPROM. Its memories live for the process
' and, where FTD2XX_STUB_TARGET names a file, across starts: flash (low byte first), EEPROM, then
' lock, low, high and extended fuse.
Friend Class ATmega8
    Public Const MOSI As Byte = &H1
    Public Const MISO As Byte = &H2
    Public Const SCK As Byte = &H4
    Public Const RESET As Byte = &H10

    Private Shared ReadOnly Flash(4095) As UShort
    Private Shared ReadOnly Page(31) As UShort
    Private Shared ReadOnly EEPROM(511) As Byte
    Private Shared ReadOnly EEPROMPage As New Dictionary(Of Integer, Byte)
    ' Lock, low, high and extended fuse as shipped.
    Private Shared ReadOnly Fuses() As Byte = {&HFF, &HE1, &HD9, &HFF}
    Private Shared ReadOnly Calibration() As Byte = {&HA7, &HA9, &HAB, &HAD}
    Private Shared ReadOnly Signature() As Byte = {&H1E, &H93, &H7, &HFF}
    Private Shared ReadOnly Received(3) As Byte
    Private Shared Loaded, Changed, Programming, Enabled, MisoHigh As Boolean
    Private Shared LastPins As Byte = RESET
    Private Shared Bits As Integer
    Private Shared Sending As Byte
    Private Shared ExtAddress As Integer

    Public Shared ReadOnly Property Output As Byte
        Get
            Return If(Programming And MisoHigh, MISO, CByte(0))
        End Get
    End Property

    Private Shared ReadOnly Property FileName As String
        Get
            Return Environment.GetEnvironmentVariable("FTD2XX_STUB_TARGET")
        End Get
    End Property

    Public Shared Sub Load()
        If Loaded Then Exit Sub
        Loaded = True
        For i As Integer = 0 To Flash.Length - 1 : Flash(i) = &HFFFF : Next
        For i As Integer = 0 To EEPROM.Length - 1 : EEPROM(i) = &HFF : Next
        If FileName = "" OrElse Not IO.File.Exists(FileName) Then Exit Sub
        Dim Data As Byte() = IO.File.ReadAllBytes(FileName)
        If Data.Length <> 8192 + 512 + 4 Then Exit Sub
        Buffer.BlockCopy(Data, 0, Flash, 0, 8192)
        Array.Copy(Data, 8192, EEPROM, 0, 512)
        Array.Copy(Data, 8704, Fuses, 0, 4)
    End Sub

    Public Shared Sub Save()
        If Not Changed OrElse FileName = "" Then Exit Sub
        Dim Data(8192 + 512 + 4 - 1) As Byte
        Buffer.BlockCopy(Flash, 0, Data, 0, 8192)
        Array.Copy(EEPROM, 0, Data, 8192, 512)
        Array.Copy(Fuses, 0, Data, 8704, 4)
        IO.File.WriteAllBytes(FileName, Data)
        Changed = False
    End Sub

    ''' <summary>
    ''' The pins as the adapter leaves them. Reset high leaves programming mode, reset going low
    ''' starts it, waiting for programming enable.
    ''' </summary>
    Public Shared Sub Drive(ByVal Pins As Byte)
        If (Pins And RESET) <> 0 Then
            Programming = False
            Enabled = False
        ElseIf Not Programming Then
            Programming = True
            Bits = 0
            Sending = 0
            MisoHigh = False
        ElseIf (Pins And SCK) <> 0 And (LastPins And SCK) = 0 Then
            Received(Bits \ 8) = CByte(((Received(Bits \ 8) << 1) And &HFF) Or If((Pins And MOSI) <> 0, 1, 0))
            Bits += 1
            If Bits = 24 Then
                Sending = Answer()
            ElseIf Bits = 32 Then
                Execute()
                Bits = 0
                Sending = Received(3)
            ElseIf Bits Mod 8 = 0 Then
                Sending = Received(Bits \ 8 - 1)
            End If
        ElseIf (Pins And SCK) = 0 And (LastPins And SCK) <> 0 Then
            MisoHigh = (Sending And (&H80 >> (Bits Mod 8))) <> 0
        End If
        LastPins = Pins
    End Sub

    Private Shared ReadOnly Property Address As Integer
        Get
            Return Received(1) * 256 + Received(2)
        End Get
    End Property

    ''' <summary>
    ''' The fourth byte: a read's result, else the echo of the third byte.
    ''' </summary>
    Private Shared Function Answer() As Byte
        If Not Enabled Then Return Received(2)
        Select Case Received(0)
            Case &H20 : Return CByte(Flash((ExtAddress * 65536 + Address) And 4095) And &HFF)
            Case &H28 : Return CByte(Flash((ExtAddress * 65536 + Address) And 4095) >> 8)
            Case &HA0 : Return EEPROM(Address And 511)
            Case &H30 : Return Signature(Received(2) And 3)
            Case &H38 : Return Calibration(Received(2) And 3)
            Case &H50 : Return Fuses(If(Received(1) = 8, 3, 1))
            Case &H58 : Return Fuses(If(Received(1) = 8, 2, 0))
        End Select
        Return Received(2)
    End Function

    Private Shared Sub Execute()
        If Received(0) = &HAC And Received(1) = &H53 Then Enabled = True
        If Not Enabled Then Exit Sub
        Select Case Received(0) * 256 + If(Received(0) = &HAC, Received(1), 0)
            Case &HAC80
                For i As Integer = 0 To Flash.Length - 1 : Flash(i) = &HFFFF : Next
                ' A programmed EESAVE (high fuse bit 3) keeps the EEPROM.
                If (Fuses(2) And 8) <> 0 Then
                    For i As Integer = 0 To 511 : EEPROM(i) = &HFF : Next
                End If
                Fuses(0) = &HFF
            Case &HACE0 : Fuses(0) = Received(3) Or CByte(&HC0)
            Case &HACA0 : Fuses(1) = Received(3)
            Case &HACA8 : Fuses(2) = Received(3)
            Case &HACA4 : Fuses(3) = Received(3)
            Case &H4000 : Page(Received(2) And 31) = CUShort((Page(Received(2) And 31) And &HFF00) Or Received(3))
            Case &H4800 : Page(Received(2) And 31) = CUShort((Page(Received(2) And 31) And &HFF) Or (CInt(Received(3)) << 8))
            Case &H4C00
                ' Flash programming only clears bits; the page buffer is blank afterwards.
                For i As Integer = 0 To 31
                    Flash((Address And 4064) + i) = Flash((Address And 4064) + i) And Page(i)
                    Page(i) = &HFFFF
                Next
            Case &HC000 : EEPROM(Address And 511) = Received(3)
            Case &HC100 : EEPROMPage(Received(2)) = Received(3)
            Case &HC200
                For Each Entry As KeyValuePair(Of Integer, Byte) In EEPROMPage
                    EEPROM((Address + Entry.Key) And 511) = Entry.Value
                Next
                EEPROMPage.Clear()
            Case &H4D00 : ExtAddress = Received(2)
            Case Else : Exit Sub
        End Select
        Changed = True
    End Sub
End Class
