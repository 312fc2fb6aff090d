' Stand-in for FTD2XX_NET, the adapter maker's .NET wrapper of its D2XX driver, which no registry
' here serves; on a real installation the maker's FTD2XX_NET.dll takes its place. It holds only the
' members that AVR FTDI ISP-Prog calls, written from its callers. Each simulated FT232R runs
' synchronous bit-bang with one simulated ATmega8 (ATmega8.vb) wired to its pins:
' MOSI = TXD (D0), MISO = RXD (D1), SCK = RTS (D2), Reset = DTR (D4).
' FTD2XX_STUB_DEVICES lists the attached adapters by description, separated by ";" (unset: one
' "FT232R USB UART", empty: none). FTD2XX_STUB_TARGET names a file that keeps the target's memories
' across starts.
Public Class FTDI

    Public Enum FT_STATUS
        FT_OK = 0
        FT_DEVICE_NOT_FOUND = 2
        FT_DEVICE_NOT_OPENED = 3
    End Enum

    Public Enum FT_DEVICE
        FT_DEVICE_232R = 5
    End Enum

    ''' <summary>
    ''' CBUS pin functions that put out a clock.
    ''' </summary>
    Public Class FT_CBUS_OPTIONS
        Public Const FT_CBUS_CLK12 As Byte = &HB
        Public Const FT_CBUS_CLK6 As Byte = &HC
    End Class

    Public Class FT_DEVICE_INFO_NODE
        Public Type As FT_DEVICE
        Public LocId As UInteger
        Public Description As String
        Public SerialNumber As String
    End Class

    Public Class FT232R_EEPROM_STRUCTURE
        Public Description As String = ""
        Public SerialNumber As String = ""
        Public Cbus0, Cbus1, Cbus2, Cbus3, Cbus4 As Byte
    End Class

    ''' <summary>
    ''' One attached adapter: Node is what it enumerates with; its EEPROM shows there after a
    ''' port cycle.
    ''' </summary>
    Private Class Adapter
        Public Node As New FT_DEVICE_INFO_NODE
        Public EEPROM As New FT232R_EEPROM_STRUCTURE
    End Class

    Private Shared Adapters As List(Of Adapter)
    Private Opened As Adapter
    Private Mask As Byte
    Private Latch As Byte
    Private ReadOnly Samples As New List(Of Byte)

    Private Shared Function Attached() As List(Of Adapter)
        If Adapters Is Nothing Then
            Adapters = New List(Of Adapter)
            Dim Names As String = Environment.GetEnvironmentVariable("FTD2XX_STUB_DEVICES")
            If Names Is Nothing Then Names = "FT232R USB UART"
            For Each Name As String In Names.Split(";"c)
                If Name = "" Then Continue For
                Dim A As New Adapter
                A.Node.Type = FT_DEVICE.FT_DEVICE_232R
                A.Node.LocId = CUInt(&H1011 + Adapters.Count)
                A.Node.Description = Name
                A.Node.SerialNumber = "A600" & (Adapters.Count + 1).ToString("0000")
                A.EEPROM.Description = Name
                A.EEPROM.SerialNumber = A.Node.SerialNumber
                Adapters.Add(A)
            Next
        End If
        Return Adapters
    End Function

    Public Function GetNumberOfDevices(ByRef devcount As UInteger) As FT_STATUS
        devcount = CUInt(Attached.Count)
        Return FT_STATUS.FT_OK
    End Function

    Public Function GetDeviceList(ByVal devicelist As FT_DEVICE_INFO_NODE()) As FT_STATUS
        For i As Integer = 0 To Math.Min(Attached.Count, devicelist.Length) - 1
            Dim Node As FT_DEVICE_INFO_NODE = Attached(i).Node
            devicelist(i) = New FT_DEVICE_INFO_NODE With {.Type = Node.Type, .LocId = Node.LocId,
                .Description = Node.Description, .SerialNumber = Node.SerialNumber}
        Next
        Return FT_STATUS.FT_OK
    End Function

    Public Function OpenByLocation(ByVal location As UInteger) As FT_STATUS
        Return Open(Attached.Find(Function(A) A.Node.LocId = location))
    End Function

    Public Function OpenByDescription(ByVal description As String) As FT_STATUS
        Return Open(Attached.Find(Function(A) A.Node.Description = description))
    End Function

    Private Function Open(ByVal A As Adapter) As FT_STATUS
        If A Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_FOUND
        Opened = A
        Mask = 0
        Samples.Clear()
        ATmega8.Load()
        ATmega8.Drive(Pins())
        Return FT_STATUS.FT_OK
    End Function

    Public ReadOnly Property IsOpen As Boolean
        Get
            Return Opened IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Re-enumerates the adapter with what its EEPROM holds now; the handle is closed.
    ''' </summary>
    Public Function CyclePort() As FT_STATUS
        If Opened Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        Opened.Node.Description = Opened.EEPROM.Description
        Opened.Node.SerialNumber = Opened.EEPROM.SerialNumber
        Return Close()
    End Function

    Public Function Close() As FT_STATUS
        If Opened Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        Mask = 0
        ATmega8.Drive(Pins())
        ATmega8.Save()
        Opened = Nothing
        Return FT_STATUS.FT_OK
    End Function

    ''' <summary>
    ''' Mode 4 is synchronous bit-bang, the set bits of mask are the output pins; any other
    ''' mode releases all pins.
    ''' </summary>
    Public Function SetBitMode(ByVal mask As Byte, ByVal mode As Byte) As FT_STATUS
        If Opened Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        Me.Mask = If(mode = 4, mask, CByte(0))
        ATmega8.Drive(Pins())
        Return FT_STATUS.FT_OK
    End Function

    Public Function SetBaudRate(ByVal BaudRate As UInteger) As FT_STATUS
        Return If(Opened Is Nothing, FT_STATUS.FT_DEVICE_NOT_OPENED, FT_STATUS.FT_OK)
    End Function

    Public Function InTransferSize(ByVal TransferSize As UInteger) As FT_STATUS
        Return If(Opened Is Nothing, FT_STATUS.FT_DEVICE_NOT_OPENED, FT_STATUS.FT_OK)
    End Function

    ''' <summary>
    ''' The eight pins: output pins as last written, the others as the target drives them (MISO)
    ''' or as they rest (reset pulled high, the rest low).
    ''' </summary>
    Private Function Pins() As Byte
        Dim Rest As Byte = ATmega8.RESET Or ATmega8.Output
        Return (Latch And Mask) Or (Rest And Not Mask)
    End Function

    ''' <summary>
    ''' Each byte drives the output pins and yields one sample of all pins, taken before the
    ''' byte is applied.
    ''' </summary>
    Public Function Write(ByVal dataBuffer As Byte(), ByVal numBytesToWrite As Integer, ByRef numBytesWritten As Integer) As FT_STATUS
        numBytesWritten = 0
        If Opened Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        For i As Integer = 0 To numBytesToWrite - 1
            Samples.Add(Pins())
            Latch = dataBuffer(i)
            ATmega8.Drive(Pins())
        Next
        ATmega8.Save()
        numBytesWritten = numBytesToWrite
        Return FT_STATUS.FT_OK
    End Function

    Public Function Read(ByVal dataBuffer As Byte(), ByVal numBytesToRead As Integer, ByRef numBytesRead As Integer) As FT_STATUS
        numBytesRead = 0
        If Opened Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        numBytesRead = Math.Min(Math.Min(numBytesToRead, Samples.Count), dataBuffer.Length)
        Samples.CopyTo(0, dataBuffer, 0, numBytesRead)
        Samples.RemoveRange(0, numBytesRead)
        Return FT_STATUS.FT_OK
    End Function

    Public Function Read(ByRef dataBuffer As String, ByVal numBytesToRead As Integer, ByRef numBytesRead As Integer) As FT_STATUS
        Dim Buffer(Math.Max(numBytesToRead, 0)) As Byte
        Read = Read(Buffer, numBytesToRead, numBytesRead)
        dataBuffer = New String(Array.ConvertAll(Buffer, Function(B) ChrW(B)), 0, numBytesRead)
    End Function

    Public Function ReadFT232REEPROM(ByVal ee232r As FT232R_EEPROM_STRUCTURE) As FT_STATUS
        If Opened Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        Copy(Opened.EEPROM, ee232r)
        Return FT_STATUS.FT_OK
    End Function

    Public Function WriteFT232REEPROM(ByVal ee232r As FT232R_EEPROM_STRUCTURE) As FT_STATUS
        If Opened Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        Copy(ee232r, Opened.EEPROM)
        Return FT_STATUS.FT_OK
    End Function

    Private Shared Sub Copy(ByVal Source As FT232R_EEPROM_STRUCTURE, ByVal Target As FT232R_EEPROM_STRUCTURE)
        Target.Description = Source.Description
        Target.SerialNumber = Source.SerialNumber
        Target.Cbus0 = Source.Cbus0 : Target.Cbus1 = Source.Cbus1 : Target.Cbus2 = Source.Cbus2
        Target.Cbus3 = Source.Cbus3 : Target.Cbus4 = Source.Cbus4
    End Sub
End Class
