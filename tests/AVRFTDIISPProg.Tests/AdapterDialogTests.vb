Imports AVR_FTDI_ISP_Prog.Gui
Imports AVR_FTDI_ISP_Prog.Session

''' <summary>
''' The adapter dialog (FT232R) and the adapter choice (FT232Select), clicked through in this
''' process with the stand-in's two adapters.
''' </summary>
Public Class AdapterDialogTests
    ' Both adapters listed with description and serial number; a pin taken by one signal
    ' leaves the other lists; Aktiviren waits for MISO, MOSI, SCK and Reset.
    <Fact>
    Public Sub ListsAdaptersAndKeepsPinsApart()
        Connect()
        ' As on a first start, no pin is shown in the main window.
        Run(Sub()
                For Each Pin As Label In {Main.MISO_z, Main.MOSI_z, Main.SCK_z, Main.Reset_z, Main.VCC_z, Main.CLK6_z, Main.CLK12_z}
                    Pin.Text = ""
                Next
            End Sub)
        Dim Seen As New List(Of String)
        Fill(Sub(F)
                 Dim D As FT232R = Forms.FT232R
                 Seen.Add(String.Join("|", D.CB_Devices.Items.Cast(Of Object)()))
                 Seen.Add(D.Beschreibung.Text & "|" & D.Seriennummer.Text & "|" & D.B_Aktiviren.Enabled)
                 D.CB_MISO.Text = "RXD (D1)"
                 Seen.Add(D.CB_MOSI.Items.Contains("RXD (D1)") & "|" & D.CB_MOSI.Items.Contains("TXD (D0)"))
                 D.CB_MOSI.Text = "TXD (D0)"
                 D.CB_SCK.Text = "RTS (D2)"
                 Seen.Add(D.B_Aktiviren.Enabled.ToString)
                 D.CB_Reset.Text = "DTR (D4)"
                 Seen.Add(D.B_Aktiviren.Enabled.ToString)
                 D.B_Abbrechen.PerformClick()
             End Sub)
        Run(Sub() Main.Button1.PerformClick())
        Assert.Equal({"Dev_0 USB_4113: FT232R USB UART|Dev_1 USB_4114: Zweiter FT232R", "FT232R USB UART|A6000001|False",
                      "False|True", "False", "True"}, Seen.ToArray())
    End Sub

    ' Choosing a template fills its pins; where its identification differs the user is
    ' asked, and Abbrechen keeps the adapter's.
    <Fact>
    Public Sub ChoosingTemplateFillsPinsAndAsks()
        Connect()
        Dim Seen As New List(Of String)
        Fill(Sub(F)
                 Dim D As FT232R = Forms.FT232R
                 D.CB_Template.Text = "Vertauscht"
                 Seen.Add(D.CB_MISO.Text & "|" & D.CB_MOSI.Text & "|" & D.CB_CLK_12.Text)
                 D.CB_Template.Text = "Fremd"
                 Seen.Add(D.Seriennummer.Text)
                 D.B_Abbrechen.PerformClick()
             End Sub)
        Reply("Cancel")
        Run(Sub() Main.Button1.PerformClick())
        Assert.Equal({"TXD (D0)|RXD (D1)|CBUS1", "A6000001"}, Seen.ToArray())
        Assert.StartsWith("Die Templatedaten, weichen von der Identifikation", Messages.Last())
    End Sub

    ' Saving: a new template needs a name that is not empty and not taken; it is saved to
    ' Data.tpl, activated, and the output mask set.
    <Fact>
    Public Sub NewTemplateNeedsUnusedName()
        Connect()
        Dim Name As String = "Neu" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim Before As Integer = Messages.Count
        Fill(Sub(F)
                 Dim D As FT232R = Forms.FT232R
                 For Round As Integer = 1 To 3
                     D.CB_Template.Text = "<Neues FT232 Template>"
                     D.B_Aktiviren.PerformClick()
                 Next
             End Sub)
        Answer("")
        Answer("Std")
        Answer(Name)
        Run(Sub() Main.Button1.PerformClick())
        Assert.Equal({"Ohne Name kann das Template nicht gespeichert werden !", "Das Template Std existiert schon !"},
                     Messages.Skip(Before).ToArray())
        Assert.Contains("TplName = " & Name & vbCrLf & "FT232RBeschreibung = FT232R USB UART", File.ReadAllText(Home & "Data.tpl"))
        Assert.Equal(&H15, CInt(ATMEL_ISP.FT_IOMask))
        Assert.Contains("Connect OK !", Right(InfoText(), 20))
    End Sub

    ' Abbrechen reopens the previous adapter.
    <Fact>
    Public Sub CancelReopensPreviousAdapter()
        Connect()
        Dim Connects As Integer = InfoText().Split({"Connect OK !"}, StringSplitOptions.None).Length
        Fill(Sub(F) Forms.FT232R.B_Abbrechen.PerformClick())
        Run(Sub() Main.Button1.PerformClick())
        Assert.Equal(Adapter1, ATMEL_ISP.FT_Description)
        Assert.True(ATMEL_ISP.FT_Device.IsOpen)
        Assert.Equal(Connects + 1, InfoText().Split({"Connect OK !"}, StringSplitOptions.None).Length)
    End Sub

    ' Where the project's adapter is missing, the chosen adapter is the one opened, with
    ' the device's identification (Button2).
    <Fact>
    Public Sub ChosenAdapterIsOpened()
        Connect()
        Fill(Sub(F)
                 Forms.FT232Select.CB_Devices.SelectedIndex = 1
                 Forms.FT232Select.Button2.PerformClick()
             End Sub)
        Run(Sub()
                Forms.FT232R.OpendDescription = "Nicht angeschlossen"
                Forms.FT232Select.FT232R_Check()
                Forms.FT232R.Aktivate_Template(Forms.FT232R.TplEntry)
            End Sub)
        Assert.Equal(Adapter2, ATMEL_ISP.FT_Description)
        Assert.Equal({Adapter1, Adapter2}, MainWindowTests.Devices())
    End Sub
End Class
