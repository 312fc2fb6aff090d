' Drives an in-system programmer for AVR microcontrollers over an FT232R device from a single
' form. When the form is shown it works out a project path and base name from the command line,
' reads or creates a companion .fuses settings file, connects and identifies the chip, then erases
' it and writes the project's .hex flash image and optional .eep EEPROM image. The button handlers
' expose the same steps by hand: open the chip, edit fuses, erase, read or write flash and EEPROM,
' load or save buffers, and release the lines. Settings pass between methods through the public
' path fields and shared module state such as AT_Speed, AT_SecSpeed, FT_FuseReprog and the AVR
' buffers. Closing the form restores fuses and the FT232R EEPROM when needed before the port is
' cycled and closed.
Imports Microsoft.Win32

Public Class AVR_FTDI
    ''' <summary>
    ''' Folder of the project. In .fuses or .aps mode it keeps the trailing backslash taken from the
    ''' argument; in three- or four-argument mode it is used exactly as passed in.
    ''' </summary>
    Public Path_Projekt As String
    ''' <summary>
    ''' Folder of the running executable with a trailing backslash, so the executable name can be
    ''' appended directly.
    ''' </summary>
    Public Path_Own As String
    ''' <summary>
    ''' Project file name relative to Path_Projekt, or empty when no .asmproj sits beside the file
    ''' passed in; empty selects the .aps parsing path.
    ''' </summary>
    Public Name_Projekt As String
    ''' <summary>
    ''' Base name without extension, shared by the .hex, .eep and .fuses files of the project.
    ''' </summary>
    Public Name_Main As String

    ''' <summary>
    ''' Starts a fresh device selection. All device controls are hidden first, so a cancelled dialog
    ''' leaves only the selection button usable.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        AVR_Fuses.Visible = False
        AVREras.Visible = False
        FLASH_open.Visible = False
        EEPROM_open.Visible = False
        AVR_EEPROMread.Visible = False
        AVR_FLASHread.Visible = False
        FLASHData.Visible = False
        AVR_FLASHwrite.Visible = False
        FLASHBufWrite.Visible = False
        EEPROMData.Visible = False
        AVR_EEPROMwrite.Visible = False
        EEPROMBufWrite.Visible = False
        AVRLinesOff.Visible = False
        AVR_open.Visible = False
        InfoBox.AppendText(vbCrLf + "Neueinstellung gestartet !" + vbCrLf)
        InfoBox.ScrollToCaret()
        FT232R.ShowDialog()
        FT232R.Height = 364
        ' An empty description means no device was chosen in the dialog, so nothing is configured
        ' and AVR_open stays hidden.
        If FT_Description = "" Then Exit Sub
        FT_Device.InTransferSize(FT_USBBuffer)
        ' Connects at the secure speed and switches all programming lines off before the user may
        ' open the chip.
        FT_SetBaudRate(AT_SecSpeed)
        AT_AllOff()
        InfoBox.AppendText("Connect OK !" & vbCrLf)
        AVR_open.Visible = True
    End Sub

    ''' <summary>
    ''' Registers the program in the registry: a shell open command that receives the file path as
    ''' %1, a per-user association for .fuses files, and two tool entries in each of the two
    ''' versioned External Tools keys that exist. Writing under ClassesRoot needs elevation, which
    ''' is why AVR_FTDI_Shown calls this only for administrators.
    ''' </summary>
    Private Sub RegOnAVRStudio()
        Dim reg As Microsoft.Win32.RegistryKey
        Dim i As Integer
        Dim Lw As Integer

        reg = Registry.ClassesRoot.OpenSubKey("Applications\AVR FTDI ISP-Prog.exe\shell\open\command", True)
        ' The command key chain is created one level at a time. Each CreateSubKey is followed by a
        ' writable OpenSubKey, so reg ends on the writable command key.
        If reg Is Nothing Then
            reg = Registry.ClassesRoot.OpenSubKey("Applications", True)
            reg.CreateSubKey("AVR FTDI ISP-Prog.exe")
            reg = reg.OpenSubKey("AVR FTDI ISP-Prog.exe", True)
            reg.CreateSubKey("shell")
            reg = reg.OpenSubKey("shell", True)
            reg.CreateSubKey("open")
            reg = reg.OpenSubKey("open", True)
            reg.CreateSubKey("command")
            reg = reg.OpenSubKey("command", True)
        End If

        ' The default value quotes both the executable path and %1, so paths containing spaces
        ' reach the program as a single argument.
        reg.SetValue("", """" & Path_Own & "AVR FTDI ISP-Prog.exe"" ""%1""")
        reg.Close()

        reg = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\.fuses", True)
        ' When the extension key is missing it is created with an empty UserChoice child.
        ' Afterwards reg points at the .fuses key in both branches.
        If reg Is Nothing Then
            reg = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts", True)
            reg.CreateSubKey(".fuses")
            reg = reg.OpenSubKey(".fuses", True)
            reg.CreateSubKey("UserChoice")
        End If

        reg.SetValue("Application", "AVR FTDI ISP-Prog.exe")
        ' CreateSubKey opens UserChoice for writing whether or not it already existed.
        reg = reg.CreateSubKey("UserChoice")
        reg.SetValue("Progid", "Applications\AVR FTDI ISP-Prog.exe")
        reg.Close()

        reg = Registry.CurrentUser.OpenSubKey("Software\Atmel\AVRStudio\5.0\External Tools", True)
        ' If this version's key is absent, the method jumps straight to the second version's tree.
        If reg Is Nothing Then GoTo AVRStudio51
        ' ToolNumKeys counts the existing tool entries, which are indexed from 0. A missing count
        ' reads as 0, so the new entries start at index 0.
        i = reg.GetValue("ToolNumKeys", 0)
        For Lw = 0 To i - 1
            ' Each command is compared by its last 21 characters, which is exactly the length of
            ' the executable name. A match anywhere means the tools are already registered, so
            ' nothing is added.
            If Microsoft.VisualBasic.Right(reg.GetValue("ToolCmd" & Lw.ToString, 0), 21) = "AVR FTDI ISP-Prog.exe" Then
                InfoBox.AppendText("Hinweis: AVR FTDI ISP-Prog ist mit AVRStudio5.0 verknüpft!" & vbCrLf)
                GoTo AVRStudio51
            End If
        Next

        ' Entry i is the normal run. Its arguments become the project directory and project file
        ' name, which AVR_FTDI_Shown receives as its three-argument call.
        reg.SetValue("ToolCmd" & i.ToString, Path_Own & "AVR FTDI ISP-Prog.exe")
        reg.SetValue("ToolArg" & i.ToString, "$(ProjectDir) $(ProjectFileName)")
        reg.SetValue("ToolDir" & i.ToString, Path_Own)
        reg.SetValue("ToolSourceKey" & i.ToString, "")
        reg.SetValue("ToolTitle" & i.ToString, "AVR FTDI ISP-Prog")
        reg.SetValue("ToolOpt" & i.ToString, &H11)

        ' The second entry adds the word Clean, giving the four-argument call. That call deletes
        ' the existing .fuses file so the settings are chosen again.
        i += 1
        reg.SetValue("ToolCmd" & i.ToString, Path_Own & "AVR FTDI ISP-Prog.exe")
        reg.SetValue("ToolArg" & i.ToString, "$(ProjectDir) $(ProjectFileName) Clean")
        reg.SetValue("ToolDir" & i.ToString, Path_Own)
        reg.SetValue("ToolSourceKey" & i.ToString, "")
        reg.SetValue("ToolTitle" & i.ToString, "AVR FTDI ISP-Prog force Settings")
        reg.SetValue("ToolOpt" & i.ToString, &H11)

        ' Two entries were appended, so the count grows by two. For example, ToolNumKeys 3 leads
        ' to writing entries 3 and 4 and storing 5.
        reg.SetValue("ToolNumKeys", i + 1)
        MsgBox("AVR FTDI ISP-Prog wurde in AVRStudio 5.0 registriert")
        reg.Close()

' Same registration for the second version's key. A missing key or an existing entry ends the
' method here, since no tree follows it.
AVRStudio51:
        reg = Registry.CurrentUser.OpenSubKey("Software\Atmel\AVRStudio51\5.1\External Tools", True)
        If reg Is Nothing Then Exit Sub
        i = reg.GetValue("ToolNumKeys", 0)
        For Lw = 0 To i - 1
            If Microsoft.VisualBasic.Right(reg.GetValue("ToolCmd" & Lw.ToString, 0), 21) = "AVR FTDI ISP-Prog.exe" Then
                InfoBox.AppendText("Hinweis: AVR FTDI ISP-Prog ist mit AVRStudio5.1 verknüpft!" & vbCrLf)
                Exit Sub
            End If
        Next

        reg.SetValue("ToolCmd" & i.ToString, Path_Own & "AVR FTDI ISP-Prog.exe")
        reg.SetValue("ToolArg" & i.ToString, "$(ProjectDir) $(ProjectFileName)")
        reg.SetValue("ToolDir" & i.ToString, Path_Own)
        reg.SetValue("ToolSourceKey" & i.ToString, "")
        reg.SetValue("ToolTitle" & i.ToString, "AVR FTDI ISP-Prog")
        reg.SetValue("ToolOpt" & i.ToString, &H11)

        i += 1
        reg.SetValue("ToolCmd" & i.ToString, Path_Own & "AVR FTDI ISP-Prog.exe")
        reg.SetValue("ToolArg" & i.ToString, "$(ProjectDir) $(ProjectFileName) Clean")
        reg.SetValue("ToolDir" & i.ToString, Path_Own)
        reg.SetValue("ToolSourceKey" & i.ToString, "")
        reg.SetValue("ToolTitle" & i.ToString, "AVR FTDI ISP-Prog force Settings")
        reg.SetValue("ToolOpt" & i.ToString, &H11)

        reg.SetValue("ToolNumKeys", i + 1)

        MsgBox("AVR FTDI ISP-Prog wurde in AVRStudio 5.1 registriert")
        reg.Close()
    End Sub

    ''' <summary>
    ''' Entry point of the automatic flow. The number of command-line arguments picks the mode; the
    ''' project, device name and newest hex folder are then resolved. An existing .fuses file drives
    ''' a non-interactive connect, while a missing one opens the device and fuse dialogs and saves a
    ''' new file. The chip is then erased, the EEPROM and flash are written, and the form closes
    ''' unless the pointer rests on StopPanel.
    ''' </summary>
    Private Sub AVR_FTDI_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim Project As Boolean = False
        Dim x, y As Integer
        Dim TextBuf, DatBuf, SubPath As String
        Dim DatumMem, DatumMax As DateTime
        Dim ParamCount As Integer

        ' Display names for the 13 FT232R pins. Indices 0 to 7 are the data lines and 8 to 12 are
        ' the CBUS lines.
        Pins(0).Name = "TXD (D0)" : Pins(1).Name = "RXD (D1)" : Pins(2).Name = "RTS (D2)" : Pins(3).Name = "CTS (D3)"
        Pins(4).Name = "DTR (D4)" : Pins(5).Name = "DSR (D5)" : Pins(6).Name = "DCD (D6)" : Pins(7).Name = "RI (D7)"
        Pins(8).Name = "CBUS0" : Pins(9).Name = "CBUS1" : Pins(10).Name = "CBUS2"
        Pins(11).Name = "CBUS3" : Pins(12).Name = "CBUS4"
        FuseMap.ComboBox1.Items.Add("16") : FuseMap.ComboBox1.Items.Add("128")
        FuseMap.ComboBox1.Items.Add("500") : FuseMap.ComboBox1.Items.Add("1000")
        FuseMap.ComboBox1.Items.Add("2000") : FuseMap.ComboBox1.Items.Add("4000")
        FuseMap.ComboBox1.Items.Add("6000") : FuseMap.ComboBox1.Items.Add("8000")
        FuseMap.ComboBox1.Items.Add("12000")
        ' Starts with an empty original description; WriteFuses stores this value under
        ' FT232RBeschreibung.org.
        FT232R.OrginalFTEEPROM.Description = ""

        Path_Own = Application.StartupPath + "\"

        ' GetCommandLineArgs includes the executable as element 0. A count of 1 therefore means
        ' the program was started without arguments.
        ParamCount = Environment.GetCommandLineArgs.Count
        InfoBox.AppendText("HomePath:" & vbCrLf & Path_Own & vbCrLf)

        FT232R.LoadTpl()

        ' Started without arguments: register if elevated, let the user pick a device, connect at
        ' AT_Speed and stop. No project is processed in this mode.
        If ParamCount = 1 Then
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                RegOnAVRStudio()
            Else
                InfoBox.AppendText("Hinweis: Die Ausführung erfolgt nicht als Administrator !" & vbCrLf & _
                                  "         Es wird KEINE Änderung der Registry vorgenommen !" & vbCrLf)
            End If
            FT232R.ShowDialog()
            FT232R.Height = 364
            If FT_Description = "" Then Exit Sub
            FT_Device.InTransferSize(FT_USBBuffer)
            FT_SetBaudRate(AT_Speed)
            InfoBox.AppendText("Connect OK !" & vbCrLf)
            Fortschritt.Value = 0
            Refresh()
            Exit Sub
        End If

        SubPath = ""
        If ParamCount = 2 Then 'Sollbeschreibung suchen !
            ' A .aps argument is treated like a project run (Project = True), so any existing
            ' .fuses file is discarded further down. Any argument other than .aps or .fuses closes
            ' the form.
            If Microsoft.VisualBasic.Right(Environment.GetCommandLineArgs(1), 4) = ".aps" Then
                Project = True
            ElseIf Microsoft.VisualBasic.Right(Environment.GetCommandLineArgs(1), 6) <> ".fuses" Then
                MsgBox("Aufrufendes Element ist keine .fuses Datai")
                Me.Close()
                Exit Sub
            End If

            ' The argument is split at its last backslash and its extension is removed. For
            ' example, C:\p\blink.fuses gives Path_Projekt C:\p\ (x = 5) and Name_Main blink,
            ' because the dot sits at 6 and the Left length is 5.
            x = InStrRev(Environment.GetCommandLineArgs(1), "\")
            Path_Projekt = Microsoft.VisualBasic.Left(Environment.GetCommandLineArgs(1), x)
            Name_Main = Microsoft.VisualBasic.Right(Environment.GetCommandLineArgs(1), Len(Environment.GetCommandLineArgs(1)) - x)
            x = InStrRev(Name_Main, ".") - 1
            Name_Main = Microsoft.VisualBasic.Left(Name_Main, x)
            ' A .asmproj file with the same base name is preferred. Without one, Name_Projekt
            ' stays empty and the .aps file is read instead.
            If My.Computer.FileSystem.FileExists(Path_Projekt & Name_Main & ".asmproj") Then
                Name_Projekt = Name_Main & ".asmproj"
            Else
                Name_Projekt = ""
            End If
        Else
            ' Four arguments are valid only when the last one is Clean, which marks a forced
            ' re-selection of settings. Three arguments are the normal tool call, and any other
            ' count is rejected.
            If ParamCount = 4 Then 'Sollbeschreibung suchen !
                If Environment.GetCommandLineArgs(3) <> "Clean" Then
                    MsgBox("Illegale Aufrufparameter !")
                    Exit Sub
                End If
                Project = True
            Else
                If ParamCount <> 3 Then
                    MsgBox("Illegale Aufrufparameter !")
                    Exit Sub
                End If
            End If
            Path_Projekt = Environment.GetCommandLineArgs(1)
            Name_Projekt = Environment.GetCommandLineArgs(2)
        End If

        ' Project-file path: the device name is cut out of the CURRENT_PART element. The start
        ' skips the 14-character opening tag, and the length stops before .xml, so the extension
        ' is dropped.
        If Name_Projekt = "" Then
            If My.Computer.FileSystem.FileExists(Path_Projekt & Name_Main & ".aps") = False Then
                MsgBox("Kein AVR-Studio4-Projekt vorhamden !")
                Exit Sub
            End If
            DatBuf = My.Computer.FileSystem.ReadAllText(Path_Projekt & Name_Main & ".aps", System.Text.Encoding.Default)
            x = InStr(DatBuf, "<CURRENT_PART>") + 14
            y = InStr(DatBuf, ".xml</CURRENT_PART>") - x
            AVR_SollName = Mid(DatBuf, x, y)
        Else
            InfoBox.AppendText("Projectfile:" + vbCrLf)
            InfoBox.AppendText(Path_Projekt + Name_Projekt + vbCrLf)
            Refresh()
            If My.Computer.FileSystem.FileExists(Path_Projekt & Name_Projekt) = False Then
                MsgBox("Kein Projekt vorhamden !")
                Exit Sub
            End If

            DatBuf = My.Computer.FileSystem.ReadAllText(Path_Projekt & Name_Projekt, System.Text.Encoding.Default)
            ' The offset of 18 skips the 17-character attribute text plus the opening quote.
            ' Subtracting 1 from the length drops the closing quote before >, and the extension is
            ' then stripped to leave Name_Main.
            x = InStr(DatBuf, "<Compile Include=") + 18
            y = InStr(x, DatBuf, ">") - x - 1
            Name_Main = Mid(DatBuf, x, y)
            x = InStrRev(Name_Main, ".") - 1
            Name_Main = Microsoft.VisualBasic.Left(Name_Main, x)

            ' The device name is taken from the text between the avrdevice tags; 11 is the length
            ' of the opening tag.
            x = InStr(DatBuf, "<avrdevice>") + 11
            y = InStr(DatBuf, "</avrdevice>") - x
            AVR_SollName = Mid(DatBuf, x, y)

            ' Scans every configuration condition in the project. The offset of 23 is the length
            ' of the search text, so a failed InStr (0) yields exactly 23 and ends the loop. Each
            ' match advances x, so the search moves forward.
            x = 1
            SubPath = ""
            Do
                x = InStr(x, DatBuf, "'$(Configuration)' == '") + 23
                If x = 23 Then Exit Do
                y = InStr(x, DatBuf, "' ") - x
                ' The configuration name becomes a subfolder, for example Debug\.
                TextBuf = Mid(DatBuf, x, y) & "\"
                ' Among the configurations whose folder holds the hex file, the one with the
                ' newest write time wins. DatumMax starts at DateTime's minimum, so the first
                ' existing file is always taken.
                If My.Computer.FileSystem.FileExists(Path_Projekt & TextBuf & Name_Main & ".hex") = False Then Continue Do
                DatumMem = My.Computer.FileSystem.GetFileInfo(Path_Projekt & TextBuf & Name_Main & ".hex").LastWriteTime
                If DatumMem > DatumMax Then
                    DatumMax = DatumMem
                    SubPath = TextBuf
                End If
            Loop
        End If
        InfoBox.AppendText("Datenpfad:" + vbCrLf + Path_Projekt & SubPath + vbCrLf)

        ' Without a hex file there is nothing to program. In .fuses or .aps mode SubPath stays
        ' empty, so the hex file is looked for next to the project.
        If My.Computer.FileSystem.FileExists(Path_Projekt & SubPath & Name_Main & ".hex") = False Then
            MsgBox("Keine Hex-Datei vorhamden !")
            Exit Sub
        End If

        ' In project mode (.aps argument or Clean) any stored settings are deleted, which forces
        ' the dialog branch below.
        If My.Computer.FileSystem.FileExists(Path_Projekt & Name_Main & ".fuses") And Project Then _
            Kill(Path_Projekt & Name_Main & ".fuses")

        ' Settings-file branch: fuse bytes, speed, IO mask and template fields are read back under
        ' the same keys WriteFuses writes. Hex values get an &H prefix so Val parses them as
        ' hexadecimal.
        If My.Computer.FileSystem.FileExists(Path_Projekt & Name_Main & ".fuses") Then
            FT232R.TplBuffer = My.Computer.FileSystem.ReadAllText(Path_Projekt & Name_Main & ".fuses", System.Text.Encoding.Default)

            AT_LBit_New = Val("&H" & FT232R.Tpl_Get_Name("AF_LockBits"))
            AT_FLowBit_New = Val("&H" & FT232R.Tpl_Get_Name("AF_FuseBits"))
            AT_FHighBit_New = Val("&H" & FT232R.Tpl_Get_Name("AF_HighFuseBits"))
            AT_FExtBit_New = Val("&H" & FT232R.Tpl_Get_Name("AF_ExtFuseBits"))
            AT_LBit_Flash = Val("&H" & FT232R.Tpl_Get_Name("FF_LockBits"))
            AT_FLowBit_Flash = Val("&H" & FT232R.Tpl_Get_Name("FF_FuseBits"))
            AT_FHighBit_Flash = Val("&H" & FT232R.Tpl_Get_Name("FF_HighFuseBits"))
            AT_FExtBit_Flash = Val("&H" & FT232R.Tpl_Get_Name("FF_ExtFuseBits"))
            AT_Speed = Val(FT232R.Tpl_Get_Name("Speed"))
            FT_IOMask = Val("&H" & FT232R.Tpl_Get_Name("IOMask"))

            FT232R.TplEntry.TplName = FT232R.Tpl_Get_Name("TplName")
            FT232R.OpendDescription = FT232R.Tpl_Get_Name("FT232RBeschreibung.org")
            FT232R.TplEntry.FT232RBeschreibung = FT232R.Tpl_Get_Name("FT232RBeschreibung.prog")
            ' When no original description was stored, the programmed description stands in for
            ' it.
            If FT232R.OpendDescription = "" Then FT232R.OpendDescription = FT232R.TplEntry.FT232RBeschreibung
            FT232R.TplEntry.FT232RSeriennummer = FT232R.Tpl_Get_Name("FT232RSeriennummer")
            FT232R.TplEntry.MISO = FT232R.Tpl_Get_Name("MISO")
            FT232R.TplEntry.MOSI = FT232R.Tpl_Get_Name("MOSI")
            FT232R.TplEntry.SCK = FT232R.Tpl_Get_Name("SCK")
            FT232R.TplEntry.Reset = FT232R.Tpl_Get_Name("Reset")
            FT232R.TplEntry.VCC = FT232R.Tpl_Get_Name("VCC")
            FT232R.TplEntry.CLK6 = FT232R.Tpl_Get_Name("CLK6")
            FT232R.TplEntry.CLK12 = FT232R.Tpl_Get_Name("CLK12")
            ' WriteFuses stores the Boolean as text, so only the exact text True enables Reconfig.
            If FT232R.Tpl_Get_Name("Reconfig") = "True" Then FT232R.TplEntry.Reconfig = True Else FT232R.TplEntry.Reconfig = False

            FT232Select.FT232R_Check()
            FT232R.Aktivate_Template(FT232R.TplEntry)
            FT_Device.InTransferSize(FT_USBBuffer)
            FT_SetBaudRate(AT_SecSpeed)
            InfoBox.AppendText("Connect OK !" + vbCrLf)
            Refresh()
            ' If the chip cannot be opened, the method stops with the device controls still
            ' hidden.
            If AT_OpenDevice() = False Then Exit Sub

            AVR_Fuses.Visible = True
            AVREras.Visible = True
            AVRLinesOff.Visible = True
            Button1.Enabled = False
            Refresh()

            ' The connected chip must match the project's device; FT_FuseReprog stays false so
            ' closing does not touch the fuses.
            If CheckDev(AVR_SollName, AVR.Name) = False Then
                MsgBox("Das Projekt passt nicht zum verbundenen Device !" + vbCrLf + "Projekt Device: " + AVR_SollName + vbCrLf + "Verbundenes Device: " + AVR.Name)
                FT_FuseReprog = False
                Exit Sub
            End If

            InfoBox.AppendText("Devicedaten gelesen !!!" + vbCrLf)
            ' The stored speed is shown in the fuse map's speed list that was filled at startup.
            FuseMap.ComboBox1.Text = AT_Speed
            FuseMap.SetFlashFuse()
            ' The AF_ values are read again after SetFlashFuse, so whatever that call did to the
            ' *_New variables, they once more hold the file's values when SetNewFuse later runs
            ' from FormClosed or AVRLinesOff.
            AT_LBit_New = Val("&H" + FT232R.Tpl_Get_Name("AF_LockBits"))
            AT_FLowBit_New = Val("&H" + FT232R.Tpl_Get_Name("AF_FuseBits"))
            AT_FHighBit_New = Val("&H" + FT232R.Tpl_Get_Name("AF_HighFuseBits"))
            AT_FExtBit_New = Val("&H" + FT232R.Tpl_Get_Name("AF_ExtFuseBits"))
            FT_FuseReprog = True
        Else
            ' Dialog branch: the user picks the device and then the fuses. The result is saved as
            ' a new .fuses file for later runs.
            FT232R.ShowDialog()
            FT232R.Height = 364
            If FT_Description = "" Then Exit Sub
            FT_Device.InTransferSize(FT_USBBuffer)
            FT_SetBaudRate(AT_SecSpeed)
            InfoBox.AppendText("Connect OK !" & vbCrLf)
            Refresh()
            If AT_OpenDevice() = False Then Exit Sub

            AVR_Fuses.Visible = True
            AVREras.Visible = True
            AVRLinesOff.Visible = True
            Button1.Enabled = False

            InfoBox.AppendText("Devicedaten gelesen !!!" + vbCrLf)
            Refresh()
            If CheckDev(AVR_SollName, AVR.Name) = False Then
                MsgBox("Das Projekt passt nicht zum verbundenen Device !" + vbCrLf + "Projekt Device: " + AVR_SollName + vbCrLf + "Verbundenes Device: " + AVR.Name)
                FT_FuseReprog = False
                Exit Sub
            End If
            FuseMap.ShowDialog()
            ' The fuse dialog leaves AT_Speed at 0 when nothing was set. The secure speed is then
            ' restored and nothing is saved or programmed.
            If AT_Speed = 0 Then
                AT_Speed = AT_SecSpeed
                Exit Sub
            End If
            WriteFuses(Path_Projekt & Name_Main)
        End If

        AVR_EEPROMread.Visible = True
        AVR_FLASHread.Visible = True
        FLASH_open.Visible = True
        EEPROM_open.Visible = True

        InfoBox.AppendText(vbCrLf & "Flash-Daten des Projektes einlesen !")
        InfoBox.Refresh()
        ' Flash is read as words and EEPROM as bytes. A flash file that cannot be read stops the
        ' run before the erase.
        If Intel_ReadWord(Path_Projekt & SubPath & Name_Main & ".hex", AVR.FLASHBuffer) = False Then
            MsgBox("Fehlerhaftes FLASH-File !")
            Exit Sub
        End If

        FLASHData.Text = "FLASH-Puffer: " & Path_Projekt & SubPath & Name_Main & ".hex"
        FLASHData.Visible = True
        AVR_FLASHwrite.Visible = True
        FLASHBufWrite.Visible = True
        StopPanel.Visible = True
        LabelMo.Visible = True
        Refresh()

        InfoBox.AppendText(vbCrLf + Name_Main & ".hex:" & vbCrLf)
        InfoBox.AppendText(vbCrLf & "AVR Löschen !")
        InfoBox.Refresh()
        ' The erase comes before any write. A missing or unreadable .eep file only leaves the
        ' EEPROM blank and does not stop the run.
        AT_Erase()

        InfoBox.AppendText(vbCrLf & "EEPROM-Daten des Projektes einlesen !")
        InfoBox.Refresh()
        If Intel_ReadByte(Path_Projekt & SubPath & Name_Main & ".eep", AVR.EEPROMBuffer) = False Then
            InfoBox.AppendText("Es wurde keine verwendbare EEPROM-Datei gefuden. Der EEPROM bleibt unprogrammiert !" + vbCrLf)
        Else
            InfoBox.AppendText(vbCrLf & Name_Main & ".eep:" & vbCrLf)
            EEPROMData.Text = "EEPROM-Puffer: " & Path_Projekt & SubPath & Name_Main & ".eep"
            EEPROMData.Visible = True
            AVR_EEPROMwrite.Visible = True
            EEPROMBufWrite.Visible = True
            AT_WriteEEPROM(AVR.EEPROMBuffer)
        End If

        ' Everything before this point runs at AT_SecSpeed. The baud rate is raised to AT_Speed
        ' only for the flash write.
        FT_SetBaudRate(AT_Speed)
        AT_WriteFlash(AVR.FLASHBuffer)
        StopPanel.Visible = False
        LabelMo.Visible = False
        Refresh()

        ' After programming, the form closes unless the mouse pointer lies inside StopPanel.
        ' Resting the pointer there keeps the window open for manual work.
        If StopPanel.Location.X < Me.PointToClient(MousePosition).X And _
           StopPanel.Location.X + StopPanel.Width > Me.PointToClient(MousePosition).X And _
           StopPanel.Location.Y < Me.PointToClient(MousePosition).Y And _
           StopPanel.Location.Y + StopPanel.Height > Me.PointToClient(MousePosition).Y Then
            Exit Sub
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs only when a device was chosen. It restores fuses if they were reprogrammed, switches
    ''' the lines off, rewrites the saved FT232R EEPROM when the template changed it, and then
    ''' cycles and closes the port.
    ''' </summary>
    Private Sub AVR_FTDI_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If FT_Description = "" Then Exit Sub
        If FT_FuseReprog = True Then
            InfoBox.AppendText(vbCrLf & "Fuses zurücksetzen falls nötig !")
            FuseMap.SetNewFuse()
        End If
        AT_AllOff()
        If FT232R.TplEntry.Reconfig = True Then
            MsgBox(FT232R.OrginalFTEEPROM.Description)
            ' If the original EEPROM cannot be written back, the method returns before CyclePort
            ' and Close, so the device stays open.
            If FT_Device.WriteFT232REEPROM(FT232R.OrginalFTEEPROM) <> FTD2XX_NET.FTDI.FT_STATUS.FT_OK Then
                MsgBox("!!!! Panischer Abbruch !!!!" & vbCrLf & _
                       "Der EEPROM des FT232R ist nicht schreibbar !")
                Exit Sub
            Else
                InfoBox.AppendText(vbCrLf & "Der EEPROM des FT232R wurde wieder hergestellt !")
            End If
        End If
        InfoBox.AppendText(vbCrLf & "!!! Disconnect " & FT_Description & " !!!")
        InfoBox.ScrollToCaret()
        ' CyclePort makes the device re-enumerate. The wait of about 1.3 s runs before the handle
        ' is closed.
        FT_Device.CyclePort()
        Refresh()
        Warte(12)
        FT_Device.Close()
    End Sub

    ''' <summary>
    ''' Writes the settings file PathName.fuses, replacing any existing one, with one "key = value"
    ''' line per setting. The keys match those read in AVR_FTDI_Shown, so a saved file can be loaded
    ''' back.
    ''' </summary>
    Public Sub WriteFuses(ByVal PathName As String)
        Dim cmt_Fuses As String
        ' Each byte is written as two hex digits: a 0 is prefixed and the last two characters are
        ' kept, so 5 becomes 05 and 225 becomes E1.
        cmt_Fuses = "AF_LockBits = " & Microsoft.VisualBasic.Right("0" & Hex(AT_LBit_New), 2)
        cmt_Fuses &= vbCrLf & "AF_FuseBits = " & Microsoft.VisualBasic.Right("0" & Hex(AT_FLowBit_New), 2)
        cmt_Fuses &= vbCrLf & "AF_HighFuseBits = " & Microsoft.VisualBasic.Right("0" & Hex(AT_FHighBit_New), 2)
        cmt_Fuses &= vbCrLf & "AF_ExtFuseBits = " & Microsoft.VisualBasic.Right("0" & Hex(AT_FExtBit_New), 2)
        cmt_Fuses &= vbCrLf & "FF_LockBits = " & Microsoft.VisualBasic.Right("0" & Hex(AT_LBit_Flash), 2)
        cmt_Fuses &= vbCrLf & "FF_FuseBits = " & Microsoft.VisualBasic.Right("0" & Hex(AT_FLowBit_Flash), 2)
        cmt_Fuses &= vbCrLf & "FF_HighFuseBits = " & Microsoft.VisualBasic.Right("0" & Hex(AT_FHighBit_Flash), 2)
        cmt_Fuses &= vbCrLf & "FF_ExtFuseBits = " & Microsoft.VisualBasic.Right("0" & Hex(AT_FExtBit_Flash), 2)
        cmt_Fuses &= vbCrLf & "Speed = " & AT_Speed.ToString
        cmt_Fuses &= vbCrLf & "IOMask = " & Microsoft.VisualBasic.Right("0" & Hex(FT_IOMask), 2)
        cmt_Fuses &= vbCrLf & "TplName = " & FT232R.TplEntry.TplName
        cmt_Fuses &= vbCrLf & "FT232RBeschreibung.org = " & FT232R.OrginalFTEEPROM.Description
        cmt_Fuses &= vbCrLf & "FT232RBeschreibung.prog = " & FT232R.TplEntry.FT232RBeschreibung
        cmt_Fuses &= vbCrLf & "FT232RSeriennummer = " & FT232R.TplEntry.FT232RSeriennummer
        cmt_Fuses &= vbCrLf & "MISO = " & FT232R.TplEntry.MISO
        cmt_Fuses &= vbCrLf & "MOSI = " & FT232R.TplEntry.MOSI
        cmt_Fuses &= vbCrLf & "SCK = " & FT232R.TplEntry.SCK
        cmt_Fuses &= vbCrLf & "Reset = " & FT232R.TplEntry.Reset
        cmt_Fuses &= vbCrLf & "VCC = " & FT232R.TplEntry.VCC
        cmt_Fuses &= vbCrLf & "CLK6 = " & FT232R.TplEntry.CLK6
        cmt_Fuses &= vbCrLf & "CLK12 = " & FT232R.TplEntry.CLK12
        cmt_Fuses &= vbCrLf & "Reconfig = " & FT232R.TplEntry.Reconfig.ToString & vbCrLf
        My.Computer.FileSystem.WriteAllText(PathName & ".fuses", cmt_Fuses, False)
    End Sub

    ''' <summary>
    ''' Blocking wait that shows progress in tenths of a second. The loop runs from 0 to zentel
    ''' inclusive, so Warte(12) sleeps 13 times 100 ms and Warte(0) still sleeps 100 ms.
    ''' </summary>
    Public Sub Warte(ByVal zentel As Byte)
        Dim Lw As Integer
        Fortschritt.Value = 0
        Fortschritt.Maximum = zentel
        For Lw = 0 To zentel
            Fortschritt.Value = Lw
            System.Threading.Thread.Sleep(100)
        Next
    End Sub

    ''' <summary>
    ''' Manual open at the secure speed. On success it shows the chip controls and disables
    ''' re-selection until AVRLinesOff runs.
    ''' </summary>
    Private Sub AVR_open_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AVR_open.Click
        FT_Device.InTransferSize(FT_USBBuffer)
        FT_SetBaudRate(AT_SecSpeed)
        If AT_OpenDevice() = False Then Exit Sub

        AVR_Fuses.Visible = True
        AVREras.Visible = True
        AVRLinesOff.Visible = True
        Button1.Enabled = False
        AVR_open.Visible = False
        InfoBox.AppendText(vbCrLf & AVR.Name & " ist geöffnet !!!")
        InfoBox.ScrollToCaret()
        Fortschritt.Value = 0

    End Sub

    ''' <summary>
    ''' A dialog that leaves AT_Speed at 0 restores the secure speed and keeps the read and load
    ''' controls hidden.
    ''' </summary>
    Private Sub AVR_Fuses_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AVR_Fuses.Click
        FuseMap.ShowDialog()
        If AT_Speed = 0 Then
            AT_Speed = AT_SecSpeed
        Else
            AVR_EEPROMread.Visible = True
            AVR_FLASHread.Visible = True
            FLASH_open.Visible = True
            EEPROM_open.Visible = True
        End If
    End Sub

    Private Sub AVREras_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AVREras.Click
        AT_Erase()
        InfoBox.AppendText(vbCrLf & AVR.Name & " ist gelöscht !!!")
        InfoBox.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Fills the flash buffer from the chip and offers to write it back or save it to a file.
    ''' </summary>
    Private Sub AVR_FLASHread_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AVR_FLASHread.Click
        AT_ReadFlash()
        FLASHData.Text = "FLASH-Puffer: Gefüllt mit Daten aus dem " & AVR.Name
        FLASHData.Visible = True
        AVR_FLASHwrite.Visible = True
        FLASHBufWrite.Visible = True
    End Sub

    Private Sub AVR_EEPROMread_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AVR_EEPROMread.Click
        AT_ReadEEPROM()
        EEPROMData.Text = "EEPROM-Puffer: Gefüllt mit Daten aus dem " & AVR.Name
        EEPROMData.Visible = True
        AVR_EEPROMwrite.Visible = True
        EEPROMBufWrite.Visible = True
    End Sub

    Private Sub AVR_FLASHwrite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AVR_FLASHwrite.Click
        AT_WriteFlash(AVR.FLASHBuffer)
    End Sub
    ''' <summary>
    ''' Writes the current EEPROM buffer, whether it came from the chip or from a file.
    ''' </summary>
    Private Sub AVR_EEPROMwrite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AVR_EEPROMwrite.Click
        AT_WriteEEPROM(AVR.EEPROMBuffer)
    End Sub

    ''' <summary>
    ''' Loads a flash hex file into the buffer. A read failure hides the write and save controls,
    ''' since the buffer can no longer be trusted to match a file.
    ''' </summary>
    Private Sub FLASH_open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FLASH_open.Click
        Dim x As Integer
        OpenIntel.Title = "Öffne FLASH-File"
        OpenIntel.DefaultExt = "hex"
        OpenIntel.Filter = "FLASH-Dateien (*.hex)|*.hex"
        OpenIntel.FileName = ""
        OpenIntel.ShowDialog()
        If OpenIntel.FileName <> "" Then
            InfoBox.AppendText(vbCrLf & "FLASH-Daten einlesen !")
            InfoBox.Refresh()
            If Intel_ReadWord(OpenIntel.FileName, AVR.FLASHBuffer) = False Then
                FLASHData.Text = ""
                FLASHData.Visible = False
                AVR_FLASHwrite.Visible = False
                FLASHBufWrite.Visible = False
                MsgBox("Fehlerhaftes FLASH-File !")
                Exit Sub
            Else
                InfoBox.AppendText(" --> OK !")
                FLASHData.Text = "FLASH-Puffer: " & OpenIntel.FileName
                FLASHData.Visible = True
                AVR_FLASHwrite.Visible = True
                FLASHBufWrite.Visible = True
                ' The settings are saved beside the chosen file under the same base name. For
                ' example, C:\x\a.hex produces C:\x\a.fuses.
                x = InStrRev(OpenIntel.FileName, ".") - 1
                WriteFuses(Microsoft.VisualBasic.Left(OpenIntel.FileName, x))
            End If
        End If
    End Sub

    Private Sub EEPROM_open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EEPROM_open.Click
        OpenIntel.Title = "Öffne EEPROM-File"
        OpenIntel.DefaultExt = "eep"
        OpenIntel.Filter = "FLASH-Dateien (*.eep)|*.eep"
        OpenIntel.FileName = ""
        OpenIntel.ShowDialog()
        If OpenIntel.FileName <> "" Then
            InfoBox.AppendText(vbCrLf & "EEPROM-Daten einlesen !")
            InfoBox.Refresh()
            If Intel_ReadByte(OpenIntel.FileName, AVR.EEPROMBuffer) = False Then
                MsgBox("Fehlerhaftes EEPROM-File !")
                Exit Sub
            End If
            InfoBox.AppendText(" --> OK !")
            EEPROMData.Text = "EEPROM-Puffer: " & OpenIntel.FileName
            EEPROMData.Visible = True
            AVR_EEPROMwrite.Visible = True
            EEPROMBufWrite.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Saves the flash buffer as a word-oriented hex file, with the chip name proposed as the file
    ''' name.
    ''' </summary>
    Private Sub FLASHBufWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FLASHBufWrite.Click
        SaveIntel.Title = "Sichere FLASH-File"
        SaveIntel.DefaultExt = "hex"
        SaveIntel.Filter = "FLASH-Dateien (*.hex)|*.hex"
        SaveIntel.FileName = AVR.Name
        SaveIntel.ShowDialog()
        If SaveIntel.FileName <> "" Then
            InfoBox.AppendText(vbCrLf & "FLASH-Daten Speichern !")
            InfoBox.Refresh()
            Intel_WriteWord(SaveIntel.FileName, AVR.FLASHBuffer)
        End If
    End Sub

    ''' <summary>
    ''' Saves the EEPROM buffer as a byte-oriented file, with the chip name proposed as the file
    ''' name.
    ''' </summary>
    Private Sub EEPROMBufWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EEPROMBufWrite.Click
        SaveIntel.Title = "Sichere EEPROM-File"
        SaveIntel.DefaultExt = "eep"
        SaveIntel.Filter = "FLASH-Dateien (*.eep)|*.eep"
        SaveIntel.FileName = AVR.Name
        SaveIntel.ShowDialog()
        If SaveIntel.FileName <> "" Then
            InfoBox.AppendText(vbCrLf & "EEPROM-Daten Speichern !")
            InfoBox.Refresh()
            Intel_WriteByte(SaveIntel.FileName, AVR.EEPROMBuffer)
        End If
    End Sub

    ''' <summary>
    ''' Releases the chip: hides the chip controls, restores reprogrammed fuses and switches the
    ''' lines off. Clearing FT_FuseReprog keeps FormClosed from restoring the fuses a second time.
    ''' </summary>
    Private Sub AVRLinesOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AVRLinesOff.Click
        AVR_Fuses.Visible = False
        AVREras.Visible = False
        FLASH_open.Visible = False
        EEPROM_open.Visible = False
        AVR_EEPROMread.Visible = False
        AVR_FLASHread.Visible = False
        FLASHData.Visible = False
        AVR_FLASHwrite.Visible = False
        FLASHBufWrite.Visible = False
        EEPROMData.Visible = False
        AVR_EEPROMwrite.Visible = False
        EEPROMBufWrite.Visible = False
        AVRLinesOff.Visible = False
        AVR_open.Visible = True
        If FT_FuseReprog = True Then
            InfoBox.AppendText(vbCrLf & "Fuses zurücksetzen falls nötig !")
            FuseMap.SetNewFuse()
            FT_FuseReprog = False
        End If
        AT_AllOff()
        ' Returns to the secure speed so the next open starts slowly again.
        AT_Speed = AT_SecSpeed
        InfoBox.AppendText(vbCrLf & AVR.Name & " ist geschlossen und freigeschaltet !!!")
        InfoBox.ScrollToCaret()
        Button1.Enabled = True
    End Sub

    ''' <summary>
    ''' Compares the project's device name with the connected chip's name, ignoring case. A chip
    ''' name without parentheses must match exactly. A name with a parenthesised part matches both
    ''' without it and with its contents inlined: ATMEGA8(L) gives prefix length 7, ) at 10 and
    ''' suffix length 0, so ATMEGA8 and ATMEGA8L both match.
    ''' </summary>
    Private Function CheckDev(ByVal SollName As String, ByVal IstName As String) As Boolean
        Dim Suffix As Integer
        Dim IstNamePraefixLen As Integer
        Dim IstNameSuffixLen As Integer

        SollName = UCase(SollName)
        IstName = UCase(IstName)

        IstNamePraefixLen = InStr(IstName, "(") - 1
        Suffix = InStr(IstName, ")")
        IstNameSuffixLen = Len(IstName) - Suffix
        CheckDev = False
        If IstName = SollName And IstNamePraefixLen = -1 Then
            CheckDev = True
        ElseIf IstNamePraefixLen <> -1 Then
            If Microsoft.VisualBasic.Left(IstName, IstNamePraefixLen) + Microsoft.VisualBasic.Right(IstName, IstNameSuffixLen) = SollName Then CheckDev = True
            If Microsoft.VisualBasic.Left(IstName, IstNamePraefixLen) + Mid(IstName, IstNamePraefixLen + 2, Suffix - IstNamePraefixLen - 2) + Microsoft.VisualBasic.Right(IstName, IstNameSuffixLen) = SollName Then CheckDev = True
        End If
    End Function

    ''' <summary>
    ''' Runs the pin test from the ISP module.
    ''' </summary>
    Private Sub FT_Test_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FT_Test.Click
        ATMEL_ISP.FT_Test()
    End Sub

    ''' <summary>
    ''' Opens the address in the system's default handler.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        System.Diagnostics.Process.Start("http://www.vendor.example")
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        System.Diagnostics.Process.Start("http://www.vendor.example/download/AVR_FTDI_ISP-Prog.zip")
    End Sub
End Class
