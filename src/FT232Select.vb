' Lets the user choose which FT232R on the USB bus the program uses, showing the stored
' description and serial beside those of a connected device. FT232R_Check enumerates devices
' through FT_Device. If the first FT232R with the stored description has no later namesake, it
' sets FT232R.USBPort to that device silently and returns. Otherwise it lists every FT232R and
' shows this form modally. Picking an entry updates USBPort and the shown device data, and the
' buttons decide whether the program goes on.
Imports FTD2XX_NET
Public Class FT232Select
    ''' <summary>
    ''' Device count from FT232R_Check's enumeration; the selection handler sizes its own list from
    ''' it rather than asking again.
    ''' </summary>
    Public devcount As Integer
    ''' <summary>
    ''' Index into the device list of the chosen entry.
    ''' </summary>
    Public SelectDev As Integer
    Public Texit As Boolean
    Public TempDes As String
    Public TempSer As String

    Public Sub FT232R_Check()
        ' Texit stays True unless Button1 or Button2 clears it, so closing this form any other way
        ' ends the program.
        Texit = True
        FT_Description_Fuses.Text = FT232R.OpendDescription
        FT_Serial_fuses.Text = FT232R.TplEntry.FT232RSeriennummer
        CB_Devices.Items.Clear()
        FT_Device.GetNumberOfDevices(devcount)
        ' VB arrays take an upper bound, so this holds devcount + 1 nodes.
        Dim ftdiDeviceList(devcount) As FTDI.FT_DEVICE_INFO_NODE
        FT_Device.GetDeviceList(ftdiDeviceList)
        Dim NoSerial As Boolean = True
        Dim i As Integer
        Dim zs As Integer
        For zi = 0 To (devcount - 1)
            If ftdiDeviceList(zi).Type = FTDI.FT_DEVICE.FT_DEVICE_232R Then
                If ftdiDeviceList(zi).Description = FT232R.OpendDescription Then
                    'Es gibt den Erklärten so. Überprüfen ob nur 1 Mal vorhanden !'
                    For i = (zi + 1) To (devcount - 1)
                        If ftdiDeviceList(zi).Description = ftdiDeviceList(i).Description Then
                            NoSerial = False
                        End If
                    Next
                    If NoSerial Then
                        FT232R.USBPort = ftdiDeviceList(zi).LocId
                        Exit Sub
                    End If
                End If
                ' Each entry has the form "Dev_<index> USB_<LocId>: <description>", which the
                ' parsing below and the selection handler both rely on.
                CB_Devices.Items.Add("Dev_" & zi.ToString & " USB_" & ftdiDeviceList(zi).LocId.ToString & ": " & ftdiDeviceList(zi).Description)
            End If
        Next
        If CB_Devices.Items.Count > 0 Then
            CB_Devices.Text = CB_Devices.Items.Item(0).ToString
        Else
            MsgBox("Es kann kein FT232R gefunden werden !" & vbCrLf & "Bitte Hardware prüfen !")
            End
        End If
        ' Example: for "Dev_3 USB_529: X", zs is 1 and zx is 6, so SelectDev is Mid from 5 for 1
        ' char, "3", and the port is read from 11 up to the colon at 14, "529".
        zs = InStr(CB_Devices.Text, "Dev_", CompareMethod.Binary)
        Dim zx = InStr(CB_Devices.Text, " USB_", CompareMethod.Binary)
        SelectDev = Val(Mid(CB_Devices.Text, zs + 4, zx - zs - 4))
        FT232R.USBPort = Val(Mid(CB_Devices.Text, zx + 5, InStr(CB_Devices.Text, ":", CompareMethod.Binary) - zx - 5))
        TempDes = ftdiDeviceList(SelectDev).Description
        TempSer = ftdiDeviceList(SelectDev).SerialNumber
        FT_Description_Dev.Text = ftdiDeviceList(SelectDev).Description
        FT_Serial_Dev.Text = ftdiDeviceList(SelectDev).SerialNumber
        Me.ShowDialog()
    End Sub

    Private Sub FT232Select_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If Texit Then
            End
        End If
    End Sub

    ''' <summary>
    ''' Finds the index by rebuilding each label and comparing; if none matches, SelectDev keeps its
    ''' previous value.
    ''' </summary>
    Private Sub CB_Devices_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CB_Devices.SelectedIndexChanged
        Dim ftdiDeviceList(devcount) As FTDI.FT_DEVICE_INFO_NODE
        FT_Device.GetDeviceList(ftdiDeviceList)
        For zi = 0 To (devcount - 1)
            If ftdiDeviceList(zi).Type = FTDI.FT_DEVICE.FT_DEVICE_232R Then
                If ("Dev_" & zi.ToString & " USB_" & ftdiDeviceList(zi).LocId.ToString & ": " & ftdiDeviceList(zi).Description) = CB_Devices.SelectedItem Then
                    SelectDev = zi
                    Exit For
                End If
            End If
        Next
        FT232R.USBPort = ftdiDeviceList(SelectDev).LocId
        TempDes = ftdiDeviceList(SelectDev).Description
        TempSer = ftdiDeviceList(SelectDev).SerialNumber
        FT_Description_Dev.Text = ftdiDeviceList(SelectDev).Description
        FT_Serial_Dev.Text = ftdiDeviceList(SelectDev).SerialNumber
    End Sub

    ''' <summary>
    ''' Texit stays True, so closing ends the program.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Adopts the selected device's description and serial as the stored ones.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        FT232R.OpendDescription = FT_Description_Dev.Text
        FT232R.TplEntry.FT232RBeschreibung = FT_Description_Dev.Text
        FT232R.TplEntry.FT232RSeriennummer = FT_Serial_Dev.Text
        Texit = False
        Me.Close()
    End Sub
    ''' <summary>
    ''' Shows the stored values in the device fields and continues; FT232R.USBPort keeps the
    ''' selected device's location.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        FT_Description_Dev.Text = FT_Description_Fuses.Text
        FT_Serial_Dev.Text = FT_Serial_fuses.Text
        Texit = False
        Me.Close()
    End Sub
End Class
