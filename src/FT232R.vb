''' <summary>
''' Lets the user pick an FT232R adapter, assign its pins to the signals MISO, MOSI, SCK and Reset
''' and to optional VCC and clock outputs, and save these assignments as named templates in
''' Data.tpl. Load lists the adapters and takes the current assignment from the main window. Each
''' signal's handler keeps Pins(i).Used current so that a pin is offered to one signal at a time,
''' and ReloadCB rebuilds the lists. Activation saves all templates and then calls
''' Aktivate_Template, which opens the adapter and rewrites its EEPROM where needed. It then
''' publishes pin bit values into the shared AT_ variables and FT_IOMask. Index 0 of CB_Template is
''' the new-template entry only once LoadTpl has run, and FormClosing reopens the previous adapter
''' unless activation set FT_Description.
''' </summary>
Public Class FT232R
    ''' <summary>
    ''' SelectDev is the list index parsed from the "Dev_" part of the chosen entry and indexes the
    ''' device info array. USBPort is the LocId that FT_Open passes to OpenByLocation.
    ''' </summary>
    Public SelectDev As Integer
    Public USBPort As Integer
    ''' <summary>
    ''' OrginalFTEEPROM holds the adapter's EEPROM as first read. LastFTEEPROM holds what
    ''' Aktivate_Template last read and edited.
    ''' </summary>
    Public OrginalFTEEPROM As New FTD2XX_NET.FTDI.FT232R_EEPROM_STRUCTURE()
    Public LastFTEEPROM As New FTD2XX_NET.FTDI.FT232R_EEPROM_STRUCTURE()
    ''' <summary>
    ''' The pin fields hold pin names exactly as the combo boxes show them, or "Optional". The two
    ''' identity fields are the description and serial number that activation writes to the EEPROM.
    ''' </summary>
    Public Structure Tpl
        Public TplName, FT232RBeschreibung, FT232RSeriennummer As String
        Public MISO, MOSI, SCK, Reset, VCC, CLK6, CLK12 As String
        Public Reconfig As Boolean
    End Structure
    Public ReProg As Boolean = False
    Public devcount As UInt32 = 0
    ''' <summary>
    ''' Each signal's current pin name, or the placeholder "Wählen" (required signal) or "Optional".
    ''' The selection handlers read these to know which pin to release.
    ''' </summary>
    Public MISOLast, MOSILast, ResetLast, VCCLast, SCKLast, CLK6Last, CLK12Last As String
    Public TplBuffer, LastDescription, OpendDescription As String
    Public TplEntry As Tpl
    ''' <summary>
    ''' Holds boxed Tpl values. The order follows the file, but an updated template moves to the
    ''' end.
    ''' </summary>
    Public Tpls As New ArrayList()
    Private Sub FT232R_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Clearing the global FT_Description makes FormClosing reopen this previous adapter,
        ' unless a successful activation sets it again.
        LastDescription = FT_Description
        FT_Description = ""
        Warn.Text = "! WARNUNG !" & vbCrLf & "jetzt keine USB-Geräte" & vbCrLf & "mehr einstecken oder" & vbCrLf & "herrausziehen !" & vbCrLf & "Ggf. Abbrechen !!!"
        CB_Devices.Items.Clear()
        FT_Device.GetNumberOfDevices(devcount)
        ' A VB array bound of devcount gives devcount+1 slots. With zero devices the loop below
        ' does not run, and the list stays empty.
        Dim devInfo(CInt(devcount)) As FTD2XX_NET.FTDI.FT_DEVICE_INFO_NODE
        FT_Device.GetDeviceList(devInfo)
        For i = 0 To (devcount - 1)
            If devInfo(i).Type = FTD2XX_NET.FTDI.FT_DEVICE.FT_DEVICE_232R Then
                ' Entries read "Dev_<index> USB_<LocId>: <Description>". Only 232R devices are
                ' listed, so the indexes can skip numbers.
                CB_Devices.Items.Add("Dev_" & i.ToString + " USB_" & devInfo(i).LocId.ToString + ": " & devInfo(i).Description)
                ' Preselects the adapter used before. If several share the description, the last
                ' one wins.
                If devInfo(i).Description = LastDescription Then
                    CB_Devices.Text = "Dev_" & i.ToString + " USB_" & devInfo(i).LocId.ToString + ": " & devInfo(i).Description
                End If
            End If
        Next
        If CB_Devices.Items.Count = 0 Then
            MsgBox("Es kann kein FT232R gefunden werden !" & vbCrLf & "Bitte Hardware prüfen !")
            End
        End If
        If CB_Devices.Text = "" Then CB_Devices.Text = CB_Devices.Items(0).ToString
        Dim A, B As Integer
        A = InStr(Me.CB_Devices.Text, "Dev_")
        B = InStr(Me.CB_Devices.Text, " USB_")
        ' Example: for "Dev_2 USB_4113: X", A=1 and B=6. Mid(text,5,1) gives "2". The first ":" is
        ' at 15, so Mid(text,11,4) gives "4113" for USBPort.
        SelectDev = CInt(Val(Mid(CB_Devices.Text, A + 4, B - A - 4)))
        USBPort = CInt(Val(Mid$(Me.CB_Devices.Text, B + 5, InStr(Me.CB_Devices.Text, ":") - B - 5)))
        OpendDescription = devInfo(SelectDev).Description
        Beschreibung.Text = devInfo(SelectDev).Description
        Seriennummer.Text = devInfo(SelectDev).SerialNumber
        CB_Template.Text = "<Neues FT232 Template>"
        ' Marks each of the 13 pins as Used if the main window currently assigns it to any signal.
        For i = 0 To 12 'FT232
            Pins(i).Used = False
            If AVR_FTDI.MISO_z.Text = Pins(i).Name Then Pins(i).Used = True
            If AVR_FTDI.MOSI_z.Text = Pins(i).Name Then Pins(i).Used = True
            If AVR_FTDI.Reset_z.Text = Pins(i).Name Then Pins(i).Used = True
            If AVR_FTDI.SCK_z.Text = Pins(i).Name Then Pins(i).Used = True
            If AVR_FTDI.VCC_z.Text = Pins(i).Name Then Pins(i).Used = True
            If AVR_FTDI.CLK6_z.Text = Pins(i).Name Then Pins(i).Used = True
            If AVR_FTDI.CLK12_z.Text = Pins(i).Name Then Pins(i).Used = True
        Next i
        ' A single-line Else takes both statements, so the last template name is restored only
        ' when MISO is assigned.
        If AVR_FTDI.MISO_z.Text = "" Then MISOLast = "Wählen" Else MISOLast = AVR_FTDI.MISO_z.Text : CB_Template.Text = TplEntry.TplName
        If AVR_FTDI.MOSI_z.Text = "" Then MOSILast = "Wählen" Else MOSILast = AVR_FTDI.MOSI_z.Text
        If AVR_FTDI.Reset_z.Text = "" Then ResetLast = "Wählen" Else ResetLast = AVR_FTDI.Reset_z.Text
        If AVR_FTDI.SCK_z.Text = "" Then SCKLast = "Wählen" Else SCKLast = AVR_FTDI.SCK_z.Text
        If AVR_FTDI.VCC_z.Text = "" Then VCCLast = "Optional" Else VCCLast = AVR_FTDI.VCC_z.Text
        If AVR_FTDI.CLK6_z.Text = "" Then CLK6Last = "Optional" Else CLK6Last = AVR_FTDI.CLK6_z.Text
        If AVR_FTDI.CLK12_z.Text = "" Then CLK12Last = "Optional" Else CLK12Last = AVR_FTDI.CLK12_z.Text
        CB_CLK_6.Items.Add("Optional")
        CB_CLK_12.Items.Add("Optional")
        CB_VCC.Items.Add("Optional")
        CB_MISO.Text = MISOLast
        CB_MOSI.Text = MOSILast
        CB_Reset.Text = ResetLast
        CB_SCK.Text = SCKLast
        CB_VCC.Text = VCCLast
        CB_CLK_6.Text = CLK6Last
        CB_CLK_12.Text = CLK12Last
        ReloadCB()
    End Sub

    Private Sub CB_Devices_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_Devices.SelectedIndexChanged
        ' Repeats Load's parsing for the newly chosen entry against a fresh device list.
        Dim devInfo(CInt(devcount)) As FTD2XX_NET.FTDI.FT_DEVICE_INFO_NODE
        FT_Device.GetDeviceList(devInfo)
        Dim A, B As Integer
        A = InStr(Me.CB_Devices.Text, "Dev_")
        B = InStr(Me.CB_Devices.Text, " USB_")
        SelectDev = CInt(Val(Mid(CB_Devices.Text, A + 4, B - A - 4)))
        USBPort = CInt(Val(Mid$(Me.CB_Devices.Text, B + 5, InStr(Me.CB_Devices.Text, ":") - B - 5)))
        OpendDescription = devInfo(SelectDev).Description
        Beschreibung.Text = devInfo(SelectDev).Description
        Seriennummer.Text = devInfo(SelectDev).SerialNumber
    End Sub
    ''' <summary>
    ''' Rebuilds every list: each signal's current pin first, then all free pins, then "Optional"
    ''' for the three optional signals.
    ''' </summary>
    Private Sub ReloadCB()
        CB_MISO.Items.Clear()
        CB_MOSI.Items.Clear()
        CB_Reset.Items.Clear()
        CB_VCC.Items.Clear()
        CB_SCK.Items.Clear()
        CB_CLK_6.Items.Clear()
        CB_CLK_12.Items.Clear()
        ' The activate button stays enabled only if none of the four required signals still shows
        ' "Wählen".
        B_Aktiviren.Enabled = True
        If MISOLast <> "Wählen" Then CB_MISO.Items.Add(MISOLast) Else B_Aktiviren.Enabled = False
        If MOSILast <> "Wählen" Then CB_MOSI.Items.Add(MOSILast) Else B_Aktiviren.Enabled = False
        If SCKLast <> "Wählen" Then CB_SCK.Items.Add(SCKLast) Else B_Aktiviren.Enabled = False
        If ResetLast <> "Wählen" Then CB_Reset.Items.Add(ResetLast) Else B_Aktiviren.Enabled = False
        If VCCLast <> "Optional" Then CB_VCC.Items.Add(VCCLast)
        If CLK6Last <> "Optional" Then CB_CLK_6.Items.Add(CLK6Last)
        If CLK12Last <> "Optional" Then CB_CLK_12.Items.Add(CLK12Last)
        ' Pins 0 to 7 are offered to the data signals and VCC. Pins 8 to 12 are offered only to
        ' the two clock outputs.
        For i = 0 To 7
            If Pins(i).Used = False Then
                CB_MISO.Items.Add(Pins(i).Name)
                CB_MOSI.Items.Add(Pins(i).Name)
                CB_Reset.Items.Add(Pins(i).Name)
                CB_VCC.Items.Add(Pins(i).Name)
                CB_SCK.Items.Add(Pins(i).Name)
            End If
        Next i
        For i = 8 To 11
            If Pins(i).Used = False Then
                CB_CLK_6.Items.Add(Pins(i).Name)
                CB_CLK_12.Items.Add(Pins(i).Name)
            End If
        Next i
        If Pins(12).Used = False Then
            CB_CLK_6.Items.Add(Pins(12).Name)
            CB_CLK_12.Items.Add(Pins(12).Name)
        End If
        CB_CLK_6.Items.Add("Optional")
        CB_CLK_12.Items.Add("Optional")
        CB_VCC.Items.Add("Optional")
    End Sub

    Private Sub CB_MISO_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_MISO.SelectedIndexChanged
        ' The early exit also stops re-entry when ReloadCB and the Text restore below raise this
        ' event again.
        If CB_MISO.Text = MISOLast Or CB_MISO.Text = "" Then Exit Sub
        ' Example: moving MISO from Pins(1) to Pins(3) sets Pins(1).Used False and Pins(3).Used
        ' True, so Pins(1) reappears in the other lists.
        For i = 0 To 12
            If MISOLast = Pins(i).Name Then Pins(i).Used = False
            If CB_MISO.Text = Pins(i).Name Then Pins(i).Used = True
        Next i
        MISOLast = CB_MISO.Text
        ReloadCB()
        ' The list was rebuilt, so the new choice is set again as the text.
        CB_MISO.Text = MISOLast
    End Sub

    Private Sub CB_Reset_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_Reset.SelectedIndexChanged
        ' Same release-and-claim steps as the MISO handler.
        If CB_Reset.Text = ResetLast Or CB_Reset.Text = "" Then Exit Sub
        For i = 0 To 12
            If ResetLast = Pins(i).Name Then Pins(i).Used = False
            If CB_Reset.Text = Pins(i).Name Then Pins(i).Used = True
        Next i
        ResetLast = CB_Reset.Text
        ReloadCB()
        CB_Reset.Text = ResetLast
    End Sub

    Private Sub CB_SCK_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_SCK.SelectedIndexChanged
        ' Same release-and-claim steps as the MISO handler.
        If CB_SCK.Text = SCKLast Or CB_SCK.Text = "" Then Exit Sub
        For i = 0 To 12
            If SCKLast = Pins(i).Name Then Pins(i).Used = False
            If CB_SCK.Text = Pins(i).Name Then Pins(i).Used = True
        Next i
        SCKLast = CB_SCK.Text
        ReloadCB()
        CB_SCK.Text = SCKLast
    End Sub

    Private Sub CB_VCC_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_VCC.SelectedIndexChanged
        ' Picking "Optional" only releases the old pin, since no pin has that name.
        If CB_VCC.Text = VCCLast Or CB_VCC.Text = "" Then Exit Sub
        For i = 0 To 12
            If VCCLast = Pins(i).Name Then Pins(i).Used = False
            If CB_VCC.Text = Pins(i).Name Then Pins(i).Used = True
        Next i
        VCCLast = CB_VCC.Text
        ReloadCB()
        CB_VCC.Text = VCCLast
    End Sub

    Private Sub CB_CLK_6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_CLK_6.SelectedIndexChanged
        ' CLK6 and CLK12 draw from Pins 8 to 12, which SetCbus maps to CBUS options.
        If CB_CLK_6.Text = CLK6Last Or CB_CLK_6.Text = "" Then Exit Sub
        For i = 0 To 12
            If CLK6Last = Pins(i).Name Then Pins(i).Used = False
            If CB_CLK_6.Text = Pins(i).Name Then Pins(i).Used = True
        Next i
        CLK6Last = CB_CLK_6.Text
        ReloadCB()
        CB_CLK_6.Text = CLK6Last
    End Sub

    Private Sub CB_CLK_12_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_CLK_12.SelectedIndexChanged
        If CB_CLK_12.Text = CLK12Last Or CB_CLK_12.Text = "" Then Exit Sub
        For i = 0 To 12
            If CLK12Last = Pins(i).Name Then Pins(i).Used = False
            If CB_CLK_12.Text = Pins(i).Name Then Pins(i).Used = True
        Next i
        CLK12Last = CB_CLK_12.Text
        ReloadCB()
        CB_CLK_12.Text = CLK12Last
    End Sub

    Private Sub CB_MOSI_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_MOSI.SelectedIndexChanged
        ' Same release-and-claim steps as the MISO handler.
        If CB_MOSI.Text = MOSILast Or CB_MOSI.Text = "" Then Exit Sub
        For i = 0 To 12
            If MOSILast = Pins(i).Name Then Pins(i).Used = False
            If CB_MOSI.Text = Pins(i).Name Then Pins(i).Used = True
        Next i
        MOSILast = CB_MOSI.Text
        ReloadCB()
        CB_MOSI.Text = MOSILast
    End Sub

    Private Sub B_Abbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Abbrechen.Click
        ' FT_Description is still empty here, so FormClosing tries to reopen the previous adapter.
        Me.Close()
    End Sub

    Private Sub B_Aktiviren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Aktiviren.Click
        'FT232R_Prog
        Dim TemPl As New FT232R.Tpl
        Dim Buf As String = ""
        Dim Action As New Tpl
        Dim Name As String

        Action.FT232RBeschreibung = Beschreibung.Text
        Action.FT232RSeriennummer = Seriennummer.Text
        Action.MISO = CB_MISO.Text
        Action.MOSI = CB_MOSI.Text
        Action.SCK = CB_SCK.Text
        Action.Reset = CB_Reset.Text
        Action.VCC = CB_VCC.Text
        Action.CLK6 = CB_CLK_6.Text
        Action.CLK12 = CB_CLK_12.Text
        If CB_Reconfig.Checked = True Then Action.Reconfig = True Else Action.Reconfig = False
        ' Replaces a template of the same name, which then moves to the end of Tpls. Exit For is
        ' needed because the list has just changed.
        For i = 0 To Tpls.Count - 1
            TemPl = Tpls(i)
            If TemPl.TplName = CB_Template.Text Then
                Action.TplName = CB_Template.Text
                Tpls.RemoveAt(i)
                Tpls.Add(Action)
                CB_Template.Text = Action.TplName
                Exit For
            End If
        Next i
        ' Index 0 is "<Neues FT232 Template>", added first by LoadTpl.
        If CB_Template.SelectedIndex = 0 Then
            Name = InputBox("Name des Neuen FT232R Tamplates:", "FT232R Tamplate")
            If Name = "" Then
                MsgBox("Ohne Name kann das Template nicht gespeichert werden !")
                Exit Sub
            Else
                ' Assigning FindStringExact's result selects an existing entry of that name, or
                ' clears the selection when it returns -1.
                CB_Template.SelectedIndex = CB_Template.FindStringExact(Name)
                If CB_Template.SelectedIndex = -1 Then
                    CB_Template.Items.Add(Name)
                    CB_Template.Text = Name
                    Action.TplName = Name
                    Tpls.Add(Action)
                Else
                    MsgBox("Das Template " & Name & " existiert schon !")
                    Exit Sub
                End If
            End If
        End If

        ' Each record is written as "Key = value" lines ending in CRLF, in the layout that LoadTpl
        ' and Tpl_Get_Name read back.
        For i = 0 To Tpls.Count - 1
            TemPl = Tpls(i)
            Buf = Buf & "TplName = " & TemPl.TplName
            Buf = Buf & vbCrLf & "FT232RBeschreibung = " & TemPl.FT232RBeschreibung
            Buf = Buf & vbCrLf & "FT232RSeriennummer = " & TemPl.FT232RSeriennummer
            Buf = Buf & vbCrLf & "MISO = " & TemPl.MISO
            Buf = Buf & vbCrLf & "MOSI = " & TemPl.MOSI
            Buf = Buf & vbCrLf & "SCK = " & TemPl.SCK
            Buf = Buf & vbCrLf & "Reset = " & TemPl.Reset
            Buf = Buf & vbCrLf & "VCC = " & TemPl.VCC
            Buf = Buf & vbCrLf & "CLK6 = " & TemPl.CLK6
            Buf = Buf & vbCrLf & "CLK12 = " & TemPl.CLK12
            Buf = Buf & vbCrLf & "Reconfig = " & TemPl.Reconfig.ToString & vbCrLf
        Next i
        ' Passing False overwrites the file, so Tpls must hold every template at this point.
        My.Computer.FileSystem.WriteAllText(AVR_FTDI.Path_Own & "Data.tpl", Buf, False)
        ' Load reads TplEntry.TplName the next time the dialog opens.
        TplEntry = Action
        Me.Height = 0
        ' The main window's open control is shown only when the adapter was opened and set up.
        If Aktivate_Template(Action) = True Then AVR_FTDI.AVR_open.Visible = True
        ' Sets bits for the used pins 0 to 7, except MISO. Example: with MISO at bit 1 and pins 0
        ' to 3 used, 255-2=253, minus 240 for pins 4 to 7, gives 13.
        FT_IOMask = 255 - AT_MISO
        For i = 0 To 7
            If Pins(i).Used = False Then
                FT_IOMask = FT_IOMask - 2 ^ i
            End If
        Next i
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cycles an already open port, then retries OpenByLocation every 600 ms, up to 20 times (about
    ''' 12 s). Because And evaluates both sides, the open attempt also runs on the 20th pass.
    ''' </summary>
    Public Function FT_Open(ByVal Port As Integer) As Boolean
        Dim CTR As Integer = 0
        FT_Open = True
        If FT_Device.IsOpen = True Then FT_Device.CyclePort()
        Do
            CTR = CTR + 1
            Threading.Thread.Sleep(600)
            ' Advances the main window's progress bar, stopping one step short of its maximum.
            If AVR_FTDI.Fortschritt.Value < (AVR_FTDI.Fortschritt.Maximum - 1) Then AVR_FTDI.Fortschritt.Value = AVR_FTDI.Fortschritt.Value + 1
            AVR_FTDI.Refresh()
        Loop While FT_Device.OpenByLocation(CUInt(Port)) <> 0 And CTR <> 20
        ' If the port is still not open after 20 rounds, the result is False and the dialog closes.
        If CTR = 20 And Not FT_Device.IsOpen Then
            MsgBox("!!!! Panischer Abbruch !!!!" & vbCrLf & "Der gewählte FT232R kann nicht geöffnet werden !" & vbCrLf & OpendDescription)
            FT_Open = False
            Me.Close()
        End If
    End Function

    ''' <summary>
    ''' Opens the adapter at USBPort and keeps its EEPROM in OrginalFTEEPROM, unless it still reads
    ''' as LastFTEEPROM left it: then this run has set it up already and its first EEPROM is kept.
    ''' Where the template's description, serial number or CBUS clock outputs differ from the
    ''' adapter's, they are written through LastFTEEPROM and the adapter is opened again. Then the
    ''' pins are shown in the main window and the pin bytes are set. True when the adapter is open
    ''' and set up.
    ''' </summary>
    Public Function Aktivate_Template(ByVal Entry As Tpl) As Boolean
        Dim SCKBit As Byte = 0
        Dim Adapter As New FTD2XX_NET.FTDI.FT232R_EEPROM_STRUCTURE()
        ' Fails at once if the adapter cannot be opened.
        If FT_Open(USBPort) = False Then Return False
        FT_Device.ReadFT232REEPROM(Adapter)
        If Adapter.Description <> LastFTEEPROM.Description Or Adapter.SerialNumber <> LastFTEEPROM.SerialNumber Then OrginalFTEEPROM = Adapter
        FT_Device.ReadFT232REEPROM(LastFTEEPROM)
        ' ReProg is assigned before SetCbus runs, so the CBUS checks can only add to it and never
        ' clear a pending identity change.
        ReProg = LastFTEEPROM.Description <> Entry.FT232RBeschreibung Or LastFTEEPROM.SerialNumber <> Entry.FT232RSeriennummer
        LastFTEEPROM.Description = Entry.FT232RBeschreibung
        LastFTEEPROM.SerialNumber = Entry.FT232RSeriennummer
        SetCbus(Entry.CLK6, FTD2XX_NET.FTDI.FT_CBUS_OPTIONS.FT_CBUS_CLK6)
        SetCbus(Entry.CLK12, FTD2XX_NET.FTDI.FT_CBUS_OPTIONS.FT_CBUS_CLK12)
        If ReProg = True Then
            If FT_Device.WriteFT232REEPROM(LastFTEEPROM) <> FTD2XX_NET.FTDI.FT_STATUS.FT_OK Then Return False
            ' The written EEPROM takes effect only after the port is cycled and reopened.
            If FT_Open(USBPort) = False Then Return False
        End If
        ' With FT_Description set, FormClosing no longer reopens the previous adapter.
        FT_Description = LastFTEEPROM.Description

        ' Load reads these main window fields back the next time the dialog opens.
        AVR_FTDI.MISO_z.Text = Entry.MISO
        AVR_FTDI.MOSI_z.Text = Entry.MOSI
        AVR_FTDI.SCK_z.Text = Entry.SCK
        AVR_FTDI.Reset_z.Text = Entry.Reset
        AVR_FTDI.VCC_z.Text = Entry.VCC
        AVR_FTDI.CLK6_z.Text = Entry.CLK6
        AVR_FTDI.CLK12_z.Text = Entry.CLK12

        ' Power goes on while RESET and SCK are low.
        AT_MISO = 0 : AT_MOSI = 0 : AT_Reset_Leaf = 0 : AT_PowerOn = 0
        ' A signal's bit value is 2^i for its pin index. Example: MISO at Pins(2) gives AT_MISO=4.
        ' A signal set to a pin outside 0 to 7, or to "Optional", keeps 0.
        For i = 0 To 7
            If Pins(i).Name = Entry.MISO Then AT_MISO = 2 ^ i
            If Pins(i).Name = Entry.MOSI Then AT_MOSI = 2 ^ i
            If Pins(i).Name = Entry.Reset Then AT_Reset_Leaf = 2 ^ i
            If Pins(i).Name = Entry.VCC Then AT_PowerOn = 2 ^ i
            If Pins(i).Name = Entry.SCK Then SCKBit = 2 ^ i
        Next i
        ' Example: VCC at Pins(4) and SCK at Pins(1) give AT_SCK_Low=16 and AT_SCK_High=18.
        AT_SCK_Low = AT_PowerOn
        AT_SCK_High = AT_PowerOn + SCKBit
        Return True
    End Function

    ''' <summary>
    ''' Sets the CBUS pin that PinName names ("CBUS0" to "CBUS4"; "Optional" names none) to Opt in
    ''' LastFTEEPROM, and marks ReProg where that changes it.
    ''' </summary>
    Private Sub SetCbus(ByVal PinName As String, ByVal Opt As Byte)
        ' Any other name, such as "Optional" or a data pin, matches no case and leaves every CBUS
        ' option unchanged.
        Select Case PinName
            Case "CBUS0" : If LastFTEEPROM.Cbus0 <> Opt Then LastFTEEPROM.Cbus0 = Opt : ReProg = True
            Case "CBUS1" : If LastFTEEPROM.Cbus1 <> Opt Then LastFTEEPROM.Cbus1 = Opt : ReProg = True
            Case "CBUS2" : If LastFTEEPROM.Cbus2 <> Opt Then LastFTEEPROM.Cbus2 = Opt : ReProg = True
            Case "CBUS3" : If LastFTEEPROM.Cbus3 <> Opt Then LastFTEEPROM.Cbus3 = Opt : ReProg = True
            Case "CBUS4" : If LastFTEEPROM.Cbus4 <> Opt Then LastFTEEPROM.Cbus4 = Opt : ReProg = True
        End Select
    End Sub

    ''' <summary>
    ''' Adds the new-template entry first, then one entry per record in Data.tpl.
    ''' </summary>
    Public Sub LoadTpl()
        Dim BufTpl As New Tpl
        CB_Template.Items.Add("<Neues FT232 Template>")
        If My.Computer.FileSystem.FileExists(AVR_FTDI.Path_Own & "Data.tpl") = True Then
            TplBuffer = My.Computer.FileSystem.ReadAllText(AVR_FTDI.Path_Own & "Data.tpl", System.Text.Encoding.Default)

            ' Each field search starts at the beginning of TplBuffer, which begins at the current
            ' record, so the first match belongs to that record.
            Do While (Tpl_Get_Name("TplName") <> "")
                BufTpl.TplName = Tpl_Get_Name("TplName")
                BufTpl.FT232RBeschreibung = Tpl_Get_Name("FT232RBeschreibung")
                BufTpl.FT232RSeriennummer = Tpl_Get_Name("FT232RSeriennummer")
                BufTpl.MISO = Tpl_Get_Name("MISO")
                BufTpl.MOSI = Tpl_Get_Name("MOSI")
                BufTpl.SCK = Tpl_Get_Name("SCK")
                BufTpl.Reset = Tpl_Get_Name("Reset")
                BufTpl.VCC = Tpl_Get_Name("VCC")
                BufTpl.CLK6 = Tpl_Get_Name("CLK6")
                BufTpl.CLK12 = Tpl_Get_Name("CLK12")

                If Tpl_Get_Name("Reconfig") = "True" Then BufTpl.Reconfig = True Else BufTpl.Reconfig = False
                CB_Template.Items.Add(BufTpl.TplName)
                ' Add boxes a copy, so reusing BufTpl does not alter earlier entries.
                Tpls.Add(BufTpl)
                ' Drops the current key "TplName" plus one character. The next line keeps the text
                ' from the following "TplName" on. If there is none, the whole rest is kept, and
                ' the loop check finds no key and stops.
                TplBuffer = Microsoft.VisualBasic.Right$(TplBuffer, Len(TplBuffer) - InStr(TplBuffer, "TplName") - 7)
                TplBuffer = Microsoft.VisualBasic.Right$(TplBuffer, Len(TplBuffer) - InStr(TplBuffer, "TplName") + 1)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Returns the text after the first match of Key up to the line end, with "=" removed and
    ''' trimmed, or "" when Key is absent.
    ''' </summary>
    Public Function Tpl_Get_Name(ByVal Key As String) As String
        Dim Pos As Integer
        Dim Name As String = ""
        Pos = InStr(TplBuffer, Key)
        If Pos = 0 Then
            Return Name
        End If
        ' InStr is 1-based but string indexing is 0-based. Example: for "MISO = X", Pos=1+4=5,
        ' which indexes the "=", so the space before it is skipped.
        Pos = Pos + Len(Key)
        For i = Pos To Len(TplBuffer) - 1
            If TplBuffer(i) = vbLf Or TplBuffer(i) = vbCr Then Exit For
            Name = Name & TplBuffer(i)
        Next i
        Return Trim(Replace(Name, "=", ""))
    End Function

    ''' <summary>
    ''' Setting each combo's text raises that signal's handler, which claims the template's pins and
    ''' releases the old ones.
    ''' </summary>
    Private Sub CB_Template_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_Template.SelectedIndexChanged
        Dim TplItem As New Tpl
        For i = 0 To Tpls.Count - 1
            TplItem = Tpls(i)
            If TplItem.TplName = CB_Template.Text Then
                CB_MISO.Text = TplItem.MISO
                CB_MOSI.Text = TplItem.MOSI
                CB_SCK.Text = TplItem.SCK
                CB_Reset.Text = TplItem.Reset
                CB_VCC.Text = TplItem.VCC
                CB_CLK_6.Text = TplItem.CLK6
                CB_CLK_12.Text = TplItem.CLK12
                CB_Reconfig.Checked = TplItem.Reconfig
                ' Cancel keeps the adapter's own identity. OK takes the template's, which
                ' Aktivate_Template then writes to the EEPROM because ReProg becomes True.
                If Beschreibung.Text <> TplItem.FT232RBeschreibung Or Seriennummer.Text <> TplItem.FT232RSeriennummer Then
                    If MsgBox("Die Templatedaten, weichen von der Identifikation gewählten FT232R ab !" & vbCrLf & _
                           "Mit OK wird die Identifikation des Templates übernommen." & vbCrLf & _
                           "Mit Abbrechen wird die Identifikation des aktuellen FT232R verwendet.", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                        Beschreibung.Text = TplItem.FT232RBeschreibung
                        Seriennummer.Text = TplItem.FT232RSeriennummer
                    End If
                End If
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Aktivate_Template sets FT_Description, so after a successful activation nothing happens
    ''' here.
    ''' </summary>
    Private Sub FT232R_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' If FT_Description is still empty here, the previous adapter is reopened by description.
        ' The program ends if that fails or there was no previous adapter.
        If FT_Description = "" Then
            If LastDescription <> "" Then
                FT_Description = LastDescription
                If FTD2XX_NET.FTDI.FT_STATUS.FT_OK <> FT_Device.OpenByDescription(FT_Description) Then
                    FT_Description = ""
                    End
                End If
            Else
                End
            End If
        End If
    End Sub
End Class
