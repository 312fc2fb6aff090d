''' <summary>
''' Files a user hands to the program: Intel HEX, AVR Studio projects and saved settings.
''' </summary>
Friend Module Project
    ''' <summary>
    ''' One data record at address 0 and the end record.
    ''' </summary>
    Public Function IntelHex(ByVal ParamArray Data As Byte()) As String
        Dim Sum As Integer = Data.Length
        Dim Line As String = ":" & Data.Length.ToString("X2") & "000000"
        For Each B As Byte In Data
            Line &= B.ToString("X2")
            Sum += B
        Next
        Return Line & ((256 - Sum Mod 256) Mod 256).ToString("X2") & vbCrLf & ":00000001FF" & vbCrLf
    End Function

    ''' <summary>
    ''' Flash words 940C 0034 940C First (low byte first in the file).
    ''' </summary>
    Public Function FlashHex(ByVal First As Integer) As String
        Return IntelHex(&HC, &H94, &H34, &H0, &HC, &H94, CByte(First And &HFF), CByte(First >> 8))
    End Function

    Public ReadOnly EEPROMHex As String = IntelHex(&H11, &H22, &H33, &H44)

    Public Function Aps(ByVal Part As String) As String
        Return "<AVRStudio><ProjectFiles/><Debugger><CURRENT_PART>" & Part & ".xml</CURRENT_PART></Debugger></AVRStudio>"
    End Function

    Public ReadOnly Asmproj As String = "<Project>" & vbCrLf &
        "  <PropertyGroup Condition="" '$(Configuration)' == 'Debug' ""></PropertyGroup>" & vbCrLf &
        "  <PropertyGroup Condition="" '$(Configuration)' == 'Release' ""></PropertyGroup>" & vbCrLf &
        "  <PropertyGroup><avrdevice>ATmega8</avrdevice></PropertyGroup>" & vbCrLf &
        "  <ItemGroup><Compile Include=""blink.asm""><SubType>Code</SubType></Compile>" & vbCrLf &
        "  <Compile Include=""other.asm""></Compile></ItemGroup>" & vbCrLf & "</Project>"

    ''' <summary>
    ''' Settings as WriteFuses saves them: the Std pins, the shipped fuses to restore and a flash
    ''' low fuse FlashLow.
    ''' </summary>
    Public Function Fuses(ByVal TplName As String, ByVal FlashLow As String) As String
        Return "AF_LockBits = FF" & vbCrLf & "AF_FuseBits = E1" & vbCrLf & "AF_HighFuseBits = D9" & vbCrLf &
            "AF_ExtFuseBits = FF" & vbCrLf & "FF_LockBits = FF" & vbCrLf & "FF_FuseBits = " & FlashLow & vbCrLf &
            "FF_HighFuseBits = D9" & vbCrLf & "FF_ExtFuseBits = FF" & vbCrLf & "Speed = 1000" & vbCrLf & "IOMask = 15" & vbCrLf &
            "TplName = " & TplName & vbCrLf & "FT232RBeschreibung.org = FT232R USB UART" & vbCrLf &
            "FT232RBeschreibung.prog = FT232R USB UART" & vbCrLf & "FT232RSeriennummer = A6000001" & vbCrLf &
            "MISO = RXD (D1)" & vbCrLf & "MOSI = TXD (D0)" & vbCrLf & "SCK = RTS (D2)" & vbCrLf & "Reset = DTR (D4)" & vbCrLf &
            "VCC = Optional" & vbCrLf & "CLK6 = Optional" & vbCrLf & "CLK12 = Optional" & vbCrLf & "Reconfig = False" & vbCrLf
    End Function

    ''' <summary>
    ''' Writes Name with Text into Folder and gives its path.
    ''' </summary>
    Public Function Put(ByVal Folder As String, ByVal Name As String, ByVal Text As String) As String
        Dim FullName As String = Path.Combine(Folder, Name)
        Directory.CreateDirectory(Path.GetDirectoryName(FullName))
        File.WriteAllText(FullName, Text)
        Return FullName
    End Function
End Module
