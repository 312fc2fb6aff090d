Imports AVR_FTDI_ISP_Prog.Gui
Imports AVR_FTDI_ISP_Prog.Session

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class MainWindowTests
    ' Job 9
    <Fact>
    Public Sub OpenTargetReadsSignatureAndFuses()
        OpenTarget()
        Assert.Contains("ATmega8 ist geöffnet", InfoText())
        Assert.Equal(&HE1, CInt(ATMEL_ISP.AT_FLowBit_Last))
        Assert.Equal(&HD9, CInt(ATMEL_ISP.AT_FHighBit_Last))
    End Sub
End Class
