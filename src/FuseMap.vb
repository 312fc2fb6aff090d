''' <summary>
''' Provides a dialog for editing a chip's lock, low, high and extended fuse bytes as 32 check
''' boxes, where a checked box stands for a 0 bit, and for writing those bytes to the chip. Three
''' sets of shared byte variables drive it: the *_Last bytes hold the values taken as current, the
''' *_Flash bytes are what FuseOK writes through SetFlashFuse, and the *_New bytes are what
''' FuseFinal stores for SetNewFuse. Check boxes can be filled from the preset lists UFF1 to UFF6
''' through UFF2Fuses, and every box change feeds the four bytes to AT_Fuses2UFF. A write queues
''' commands with AT_Add_Command, sends them in one AT_CommandEx batch, reads the flagged bytes back
''' and compares them with *_Last. SetFlashFuse then restarts the chip and checks that it answers,
''' first at AT_SecSpeed and then at the speed typed in ComboBox1.
''' </summary>
Public Class FuseMap
    Private Sub FuseMap_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The Flash bytes start equal to Last, so SetFlashFuse queues no write for a byte until
        ' FuseFlash has taken a different value from the boxes.
        AT_LBit_Flash = AT_LBit_Last
        AT_FLowBit_Flash = AT_FLowBit_Last
        AT_FHighBit_Flash = AT_FHighBit_Last
        AT_FExtBit_Flash = AT_FExtBit_Last

        ' If all four New bytes are 0, they are read as never set and copied from Last. Otherwise
        ' New keeps whatever it already holds, for example from an earlier FuseFinal press.
        If AT_LBit_New = 0 And AT_FLowBit_New = 0 And AT_FHighBit_New = 0 And AT_FExtBit_New = 0 Then

            AT_LBit_New = AT_LBit_Last
            AT_FLowBit_New = AT_FLowBit_Last
            AT_FHighBit_New = AT_FHighBit_Last
            AT_FExtBit_New = AT_FExtBit_Last

        End If


        ' Hex does not pad, so a byte of &H0F shows as F and the label can read like "FF F D9 FF";
        ' the four fields are separated only by spaces.
        LabelFinal.Text = Hex(AT_LBit_New) & " " & Hex(AT_FLowBit_New) & " " & Hex(AT_FHighBit_New) & " " & Hex(AT_FExtBit_New)
        LabelFlashing.Text = Hex(AT_LBit_Flash) & " " & Hex(AT_FLowBit_Flash) & " " & Hex(AT_FHighBit_Flash) & " " & Hex(AT_FExtBit_Flash)

        ' Both calls take the Last bytes, not New or Flash, so the boxes and preset lists open on
        ' the values last taken as current.
        AT_SetFuseChecks(AT_LBit_Last, AT_FLowBit_Last, AT_FHighBit_Last, AT_FExtBit_Last)
        AT_Fuses2UFF(AT_LBit_Last, AT_FLowBit_Last, AT_FHighBit_Last, AT_FExtBit_Last)

        ' Gray marks the Flash label as still equal to Last; FuseFlash turns it dark red once it
        ' has taken values from the boxes.
        LabelFlashing.ForeColor = Color.DarkGray
        LabelFinal.ForeColor = Color.Black

    End Sub

    ''' <summary>
    ''' Writes the Flash bytes and acts on SetFlashFuse's result. On 0 it keeps the typed speed and
    ''' closes. On 2 it hides the main window's read, write and erase controls, leaves AVR_open
    ''' visible, sets the speed to 0 and closes. On 1 it falls through, so the dialog stays open.
    ''' </summary>
    Private Sub FuseOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FuseOK.Click

        ' ComboBox1.Text is a string that VB converts for the numeric compare, so text that is not
        ' a number raises a conversion error here. Below 500 the user must confirm the slow speed,
        ' and Cancel returns before anything is sent.
        If ComboBox1.Text < 500 Then
            If MsgBox("Es ist eine sehr niedrige Programmiergeschwindigkeit gewählt" & ControlChars.CrLf _
                      & "Soll diese verwendet werden ?", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then

                Exit Sub

            End If
        End If


        Select Case SetFlashFuse()
            Case 0
                ' After an earlier press returned 1, ComboBox1 already holds AT_SecSpeed, so that
                ' lowered speed is what gets stored here.
                AT_Speed = ComboBox1.Text
                Me.Close()
            Case 2
                AVR_FTDI.AVR_Fuses.Visible = False
                AVR_FTDI.AVREras.Visible = False
                AVR_FTDI.FLASH_open.Visible = False
                AVR_FTDI.EEPROM_open.Visible = False
                AVR_FTDI.AVR_EEPROMread.Visible = False
                AVR_FTDI.AVR_FLASHread.Visible = False
                AVR_FTDI.FLASHData.Visible = False
                AVR_FTDI.AVR_FLASHwrite.Visible = False
                AVR_FTDI.FLASHBufWrite.Visible = False
                AVR_FTDI.EEPROMData.Visible = False
                AVR_FTDI.AVR_EEPROMwrite.Visible = False
                AVR_FTDI.EEPROMBufWrite.Visible = False
                AVR_FTDI.AVRLinesOff.Visible = False
                AVR_FTDI.AVR_open.Visible = True
                ' A speed of 0 goes together with the hidden controls. It marks that no working
                ' speed is known after the chip stopped answering.
                AT_Speed = 0
                Me.Close()

        End Select

        ' Runs on every result, including after Me.Close, because Close does not leave this
        ' method; only the Cancel branch above skips it.
        AVR_FTDI.Fortschritt.Value = 0

    End Sub

    Private Sub FuseReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FuseReset.Click

        AT_Read2FuseMap()

    End Sub

    ''' <summary>
    ''' Turns the 32 boxes into the New bytes, with a checked box meaning a 0 bit and an unchecked
    ''' box a 1 bit. For example, with only LBit0 and LBit1 checked, AT_LBit_New =
    ''' &amp;H4+&amp;H8+&amp;H10+&amp;H20+&amp;H40+&amp;H80 = &amp;HFC. Nothing is sent to the chip
    ''' here.
    ''' </summary>
    Private Sub FuseFinal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FuseFinal.Click


        AT_LBit_New = &H0
        If LBit0.Checked = False Then AT_LBit_New += &H1
        If LBit1.Checked = False Then AT_LBit_New += &H2
        If LBit2.Checked = False Then AT_LBit_New += &H4
        If LBit3.Checked = False Then AT_LBit_New += &H8
        If LBit4.Checked = False Then AT_LBit_New += &H10
        If LBit5.Checked = False Then AT_LBit_New += &H20
        If LBit6.Checked = False Then AT_LBit_New += &H40
        If LBit7.Checked = False Then AT_LBit_New += &H80

        AT_FLowBit_New = &H0
        If FLowBit0.Checked = False Then AT_FLowBit_New += &H1
        If FLowBit1.Checked = False Then AT_FLowBit_New += &H2
        If FLowBit2.Checked = False Then AT_FLowBit_New += &H4
        If FLowBit3.Checked = False Then AT_FLowBit_New += &H8
        If FLowBit4.Checked = False Then AT_FLowBit_New += &H10
        If FLowBit5.Checked = False Then AT_FLowBit_New += &H20
        If FLowBit6.Checked = False Then AT_FLowBit_New += &H40
        If FLowBit7.Checked = False Then AT_FLowBit_New += &H80

        AT_FHighBit_New = &H0
        If FHighBit0.Checked = False Then AT_FHighBit_New += &H1
        If FHighBit1.Checked = False Then AT_FHighBit_New += &H2
        If FHighBit2.Checked = False Then AT_FHighBit_New += &H4
        If FHighBit3.Checked = False Then AT_FHighBit_New += &H8
        If FHighBit4.Checked = False Then AT_FHighBit_New += &H10
        If FHighBit5.Checked = False Then AT_FHighBit_New += &H20
        If FHighBit6.Checked = False Then AT_FHighBit_New += &H40
        If FHighBit7.Checked = False Then AT_FHighBit_New += &H80

        AT_FExtBit_New = &H0
        If FExtBit0.Checked = False Then AT_FExtBit_New += &H1
        If FExtBit1.Checked = False Then AT_FExtBit_New += &H2
        If FExtBit2.Checked = False Then AT_FExtBit_New += &H4
        If FExtBit3.Checked = False Then AT_FExtBit_New += &H8
        If FExtBit4.Checked = False Then AT_FExtBit_New += &H10
        If FExtBit5.Checked = False Then AT_FExtBit_New += &H20
        If FExtBit6.Checked = False Then AT_FExtBit_New += &H40
        If FExtBit7.Checked = False Then AT_FExtBit_New += &H80

        ' Dark red marks New as taken from the boxes rather than copied from Last at load time.
        LabelFinal.Text = Hex(AT_LBit_New) & " " & Hex(AT_FLowBit_New) & " " & Hex(AT_FHighBit_New) & " " & Hex(AT_FExtBit_New)
        LabelFinal.ForeColor = Color.DarkRed


    End Sub

    ''' <summary>
    ''' Uses the same checked-means-0 encoding as FuseFinal_Click, but fills the Flash bytes that
    ''' FuseOK writes through SetFlashFuse.
    ''' </summary>
    Private Sub FuseFlash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FuseFlash.Click

        AT_LBit_Flash = &H0
        If LBit0.Checked = False Then AT_LBit_Flash += &H1
        If LBit1.Checked = False Then AT_LBit_Flash += &H2
        If LBit2.Checked = False Then AT_LBit_Flash += &H4
        If LBit3.Checked = False Then AT_LBit_Flash += &H8
        If LBit4.Checked = False Then AT_LBit_Flash += &H10
        If LBit5.Checked = False Then AT_LBit_Flash += &H20
        If LBit6.Checked = False Then AT_LBit_Flash += &H40
        If LBit7.Checked = False Then AT_LBit_Flash += &H80

        AT_FLowBit_Flash = &H0
        If FLowBit0.Checked = False Then AT_FLowBit_Flash += &H1
        If FLowBit1.Checked = False Then AT_FLowBit_Flash += &H2
        If FLowBit2.Checked = False Then AT_FLowBit_Flash += &H4
        If FLowBit3.Checked = False Then AT_FLowBit_Flash += &H8
        If FLowBit4.Checked = False Then AT_FLowBit_Flash += &H10
        If FLowBit5.Checked = False Then AT_FLowBit_Flash += &H20
        If FLowBit6.Checked = False Then AT_FLowBit_Flash += &H40
        If FLowBit7.Checked = False Then AT_FLowBit_Flash += &H80

        AT_FHighBit_Flash = &H0
        If FHighBit0.Checked = False Then AT_FHighBit_Flash += &H1
        If FHighBit1.Checked = False Then AT_FHighBit_Flash += &H2
        If FHighBit2.Checked = False Then AT_FHighBit_Flash += &H4
        If FHighBit3.Checked = False Then AT_FHighBit_Flash += &H8
        If FHighBit4.Checked = False Then AT_FHighBit_Flash += &H10
        If FHighBit5.Checked = False Then AT_FHighBit_Flash += &H20
        If FHighBit6.Checked = False Then AT_FHighBit_Flash += &H40
        If FHighBit7.Checked = False Then AT_FHighBit_Flash += &H80

        AT_FExtBit_Flash = &H0
        If FExtBit0.Checked = False Then AT_FExtBit_Flash += &H1
        If FExtBit1.Checked = False Then AT_FExtBit_Flash += &H2
        If FExtBit2.Checked = False Then AT_FExtBit_Flash += &H4
        If FExtBit3.Checked = False Then AT_FExtBit_Flash += &H8
        If FExtBit4.Checked = False Then AT_FExtBit_Flash += &H10
        If FExtBit5.Checked = False Then AT_FExtBit_Flash += &H20
        If FExtBit6.Checked = False Then AT_FExtBit_Flash += &H40
        If FExtBit7.Checked = False Then AT_FExtBit_Flash += &H80

        ' The Flash label uses the same unpadded hex fields as the New label.
        LabelFlashing.Text = Hex(AT_LBit_Flash) & " " & Hex(AT_FLowBit_Flash) & " " & Hex(AT_FHighBit_Flash) & " " & Hex(AT_FExtBit_Flash)
        LabelFlashing.ForeColor = Color.DarkRed

        ' FT_FuseReprog is set on every press, whether or not any byte now differs from Last.
        FT_FuseReprog = True

    End Sub

    ''' <summary>
    ''' Shown fires after Load, so the speed box shows the shared AT_Speed each time the dialog
    ''' opens.
    ''' </summary>
    Private Sub FuseMap_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ComboBox1.Text = AT_Speed

    End Sub

    ''' <summary>
    ''' Writes each New byte that differs from its Last byte, reads the flagged bytes back in the
    ''' same batch and compares them again. Unlike SetFlashFuse, it neither restarts the chip nor
    ''' tests the speed. Every path returns 0, because Exit Function in the mismatch branches
    ''' returns the default Byte value, which is also 0.
    ''' </summary>
    Public Function SetNewFuse() As Byte
        Dim FCount As UInt16
        Dim Retval As Byte

        Retval = 0

        ' FCount counts the queued entries. AT_Add_Command and AT_SCKPause receive it, and the
        ' FCount > 0 test below shows whether anything was queued at all.
        FCount = 0

        ' # ---------------- New Byte into Lock-Bits -----------------------------------------------------
        If AT_LBit_New <> AT_LBit_Last Then
            'Send Fuse-Command 
            AT_Add_Command(AT_Write_Lock_bits + AT_LBit_New, FCount)
            ' Wait
            AT_SCKPause(64, FCount)
        End If
        ' # ----------------------------------------------------------------------------------------------

        ' # ---------------- New Byte into Fuse-Bits (Low-Byte)  ----------------------------------------
        If AT_FLowBit_New <> AT_FLowBit_Last Then
            'Send Fuse-Command 
            AT_Add_Command(AT_Write_Fuse_bits + AT_FLowBit_New, FCount)
            ' Wait
            AT_SCKPause(64, FCount)
        End If
        ' # ----------------------------------------------------------------------------------------------

        ' # ---------------- New Byte into Fuse-Bits (High-Byte) ----------------------------------------
        If AT_FHighBit_New <> AT_FHighBit_Last Then
            'Send Fuse-Command
            AT_Add_Command(AT_Write_Fuse_High_bits + AT_FHighBit_New, FCount)
            ' Wait
            AT_SCKPause(64, FCount)
        End If
        ' # ----------------------------------------------------------------------------------------------

        ' # ---------------- New Byte into Fuse-Bits (Ext-Byte) -----------------------------------------
        If AT_FExtBit_New <> AT_FExtBit_Last Then
            'Send Fuse-Command
            AT_Add_Command(AT_Write_Extended_Fuse_Bits + AT_FExtBit_New, FCount)
            ' Wait
            AT_SCKPause(64, FCount)
        End If
        ' # ----------------------------------------------------------------------------------------------

        ' # ---------------- Read Lock and Fuse-Bits ----------------------------------------------------
        Dim FuseCount2Read As UInt16
        ' FuseCount2Read keeps the count reached after the write entries, so parsing of the
        ' replies starts at the first read entry rather than at the writes.
        FuseCount2Read = FCount
        ' If no byte differs, FCount stays 0 and nothing is sent or read. All four checks at the
        ' end then pass, because New equals Last.
        If FCount > 0 Then
            ' Only bytes whose AVR.Flag entry is non-empty are read. The reads are queued in the
            ' order low, high, extended, lock, and the AT_Get_Next calls below must take the
            ' replies in that same order.
            If AVR.Flag(AT_FLowBit0) <> "" Then AT_Add_Command(AT_Read_Fuse_bits, FCount)
            If AVR.Flag(AT_FHighBit0) <> "" Then AT_Add_Command(AT_Read_Fuse_High_bits, FCount)
            If AVR.Flag(AT_FExtBit0) <> "" Then AT_Add_Command(AT_Read_Extended_Fuse_Bits, FCount)
            If AVR.Flag(AT_LBit0) <> "" Then AT_Add_Command(AT_Read_Lock_bits, FCount)

            'Baudrate verringern, wichtig !!
            If AT_Speed > AT_4500microSecSpeed Then
                ' Writes and reads run at AT_4500microSecSpeed at most. The call after this block
                ' restores AT_Speed, even when nothing was sent.
                FT_SetBaudRate(AT_4500microSecSpeed)
            End If

            ' ##### ICSP-Befehl an Interface senden //// Senden und Ergebnis lesen #####
            AT_CommandEx(FCount)
            ' ############################################################################

            If AVR.Flag(AT_FLowBit0) <> "" Then AT_Get_Next_AsFLowByte(FuseCount2Read)

            If AVR.Flag(AT_FHighBit0) <> "" Then AT_Get_Next_AsFHighByte(FuseCount2Read)

            If AVR.Flag(AT_FExtBit0) <> "" Then AT_Get_Next_AsFExtByte(FuseCount2Read)

            If AVR.Flag(AT_LBit0) <> "" Then AT_Get_Next_AsLockByte(FuseCount2Read)

        End If
        ' # -------------------------------------------------------------------------------------------

        'Baudrate erhöhen !!
        FT_SetBaudRate(AT_Speed)

        ' These compare New against Last after the readback. Only the first mismatch, checked in
        ' the order lock, low, high, extended, is reported before the function leaves.
        If AT_LBit_New <> AT_LBit_Last Then MsgBox("! Fehler - Lock-Bits nicht programmierbar !") : Exit Function
        If AT_FLowBit_New <> AT_FLowBit_Last Then MsgBox("! Fehler - Fuse-Bits nicht programmierbar !") : Exit Function
        If AT_FHighBit_New <> AT_FHighBit_Last Then MsgBox("! Fehler - HighFuse-Bits nicht programmierbar !") : Exit Function
        If AT_FExtBit_New <> AT_FExtBit_Last Then MsgBox("! Fehler - ExtendedFuse-Bits nicht programmierbar !") : Exit Function

        Return Retval

    End Function

    ''' <summary>
    ''' Like SetNewFuse, but it writes the Flash bytes and then checks that the chip still answers.
    ''' Returns 0 when the readback matches. Returns 1 when a byte read back differently after the
    ''' write, or at the speed chosen in ComboBox1 while the chip still answers at AT_SecSpeed.
    ''' Returns 2 when the chip did not answer and the lines were switched off. FuseOK_Click closes
    ''' the dialog on 0 and 2 and keeps it open on 1.
    ''' </summary>
    Public Function SetFlashFuse() As Byte
        Dim FCount As UInt16
        Dim Retval As Byte

        Retval = 0

        FCount = 0

        ' # ---------------- New Byte into Lock-Bits -----------------------------------------------------
        If AT_LBit_Flash <> AT_LBit_Last Then
            'Send Fuse-Command 
            AT_Add_Command(AT_Write_Lock_bits + AT_LBit_Flash, FCount)
            ' Wait
            AT_SCKPause(64, FCount)
        End If
        ' # ----------------------------------------------------------------------------------------------

        ' # ---------------- New Byte into Fuse-Bits (Low-Byte)  ----------------------------------------
        If AT_FLowBit_Flash <> AT_FLowBit_Last Then
            'Send Fuse-Command 
            AT_Add_Command(AT_Write_Fuse_bits + AT_FLowBit_Flash, FCount)
            ' Wait
            AT_SCKPause(64, FCount)
        End If
        ' # ----------------------------------------------------------------------------------------------

        ' # ---------------- New Byte into Fuse-Bits (High-Byte) ----------------------------------------
        If AT_FHighBit_Flash <> AT_FHighBit_Last Then
            'Send Fuse-Command
            AT_Add_Command(AT_Write_Fuse_High_bits + AT_FHighBit_Flash, FCount)
            ' Wait
            AT_SCKPause(64, FCount)
        End If
        ' # ----------------------------------------------------------------------------------------------

        ' # ---------------- New Byte into Fuse-Bits (Ext-Byte) -----------------------------------------
        If AT_FExtBit_Flash <> AT_FExtBit_Last Then
            'Send Fuse-Command
            AT_Add_Command(AT_Write_Extended_Fuse_Bits + AT_FExtBit_Flash, FCount)
            ' Wait
            AT_SCKPause(64, FCount)
        End If
        ' # ----------------------------------------------------------------------------------------------

        ' # ---------------- Read Lock and Fuse-Bits ----------------------------------------------------
        Dim FuseCount2Read As UInt16
        ' The same split as in SetNewFuse: the replies are parsed from the first read entry, after
        ' the write entries.
        FuseCount2Read = FCount

        ' If no byte changed, nothing is written or read here. The function still goes on to the
        ' restart and both speed checks, as on a second OK press.
        If FCount > 0 Then
            ' If no byte is flagged, FCount still holds the write entries, so the batch is sent
            ' with no readback to compare.
            If AVR.Flag(AT_FLowBit0) <> "" Then AT_Add_Command(AT_Read_Fuse_bits, FCount)
            If AVR.Flag(AT_FHighBit0) <> "" Then AT_Add_Command(AT_Read_Fuse_High_bits, FCount)
            If AVR.Flag(AT_FExtBit0) <> "" Then AT_Add_Command(AT_Read_Extended_Fuse_Bits, FCount)
            If AVR.Flag(AT_LBit0) <> "" Then AT_Add_Command(AT_Read_Lock_bits, FCount)

            'Baudrate verringern, wichtig !!
            If AT_Speed > AT_4500microSecSpeed Then
                ' The same cap as in SetNewFuse. Afterwards the speed is set to AT_SecSpeed
                ' instead of being restored to AT_Speed.
                FT_SetBaudRate(AT_4500microSecSpeed)
            End If

            ' ##### ICSP-Befehl an Interface senden //// Senden und Ergebnis lesen #####
            AT_CommandEx(FCount)
            ' ############################################################################

            If AVR.Flag(AT_FLowBit0) <> "" Then AT_Get_Next_AsFLowByte(FuseCount2Read)

            If AVR.Flag(AT_FHighBit0) <> "" Then AT_Get_Next_AsFHighByte(FuseCount2Read)

            If AVR.Flag(AT_FExtBit0) <> "" Then AT_Get_Next_AsFExtByte(FuseCount2Read)

            If AVR.Flag(AT_LBit0) <> "" Then AT_Get_Next_AsLockByte(FuseCount2Read)

        End If
        ' # -------------------------------------------------------------------------------------------

        'Baudrate verringern, wichtig !!
        FT_SetBaudRate(AT_SecSpeed)

        ' The baud rate is AT_SecSpeed at this point, and it stays so when a mismatch returns 1
        ' here.
        If AT_LBit_Flash <> AT_LBit_Last Then MsgBox("! Fehler - Lock-Bits nicht programmierbar !") : Return 1
        ' Any mismatch ends the function here with 1, before the power cycle and the speed test.
        If AT_FLowBit_Flash <> AT_FLowBit_Last Then MsgBox("! Fehler - Fuse-Bits nicht programmierbar !") : Return 1
        If AT_FHighBit_Flash <> AT_FHighBit_Last Then MsgBox("! Fehler - HighFuse-Bits nicht programmierbar !") : Return 1
        If AT_FExtBit_Flash <> AT_FExtBit_Last Then MsgBox("! Fehler - ExtendedFuse-Bits nicht programmierbar !") : Return 1

        ' Check if device is reacting in slower tact
        AT_AllOff()
        ' The chip is switched off, released from reset and powered again, with 100 ms pauses
        ' between steps, so the check below runs against a freshly started chip.
        Threading.Thread.Sleep(100)
        AT_Reset_exit()
        Threading.Thread.Sleep(100)
        AT_Power_on()
        Threading.Thread.Sleep(100)

        ' Both counters restart at 0, so this batch holds only the programming-enable entry and
        ' its reply is parsed from the start.
        FCount = 0
        FuseCount2Read = FCount

        ' The answer passes when the second-lowest byte of the returned integer reads 53 in hex.
        ' For example, Hex gives "AC5312", Right(…, 4) gives "5312" and Left(…, 2) gives "53". Hex
        ' does not pad, so for a value below &H1000 the test reads the leading digits of a shorter
        ' string.
        AT_Add_Command(AT_Programming_Enable, FCount)
        ' ##### ICSP-Befehl an Interface senden //// Senden und Ergebnis lesen #####
        AT_CommandEx(FCount)
        ' ############################################################################

        If Strings.Left(Strings.Right(Hex(AT_Get_Next_Integer(FuseCount2Read)), 4), 2) <> "53" Then
            ' No answer at AT_SecSpeed: the lines are switched off and 2 is returned, which makes
            ' FuseOK_Click hide the main window's controls and close.
            AT_AllOff()

            Retval = 2
            MsgBox("Panic !!!")
        Else
            ' The chip answered at AT_SecSpeed. Next, test whether it also reads back correctly at
            ' the speed chosen in ComboBox1.
            FT_SetBaudRate(ComboBox1.Text)

            ' This batch holds reads only, so both counters start at 0 and the replies are parsed
            ' from the first read.
            FCount = 0
            FuseCount2Read = FCount

            ' These are the same flagged reads, in the same order, as after the write, so the Last
            ' bytes are taken again at the typed speed.
            If AVR.Flag(AT_FLowBit0) <> "" Then AT_Add_Command(AT_Read_Fuse_bits, FCount)
            If AVR.Flag(AT_FHighBit0) <> "" Then AT_Add_Command(AT_Read_Fuse_High_bits, FCount)
            If AVR.Flag(AT_FExtBit0) <> "" Then AT_Add_Command(AT_Read_Extended_Fuse_Bits, FCount)
            If AVR.Flag(AT_LBit0) <> "" Then AT_Add_Command(AT_Read_Lock_bits, FCount)


            ' ##### ICSP-Befehl an Interface senden //// Senden und Ergebnis lesen #####
            AT_CommandEx(FCount)
            ' ############################################################################

            If AVR.Flag(AT_FLowBit0) <> "" Then AT_Get_Next_AsFLowByte(FuseCount2Read)

            If AVR.Flag(AT_FHighBit0) <> "" Then AT_Get_Next_AsFHighByte(FuseCount2Read)

            If AVR.Flag(AT_FExtBit0) <> "" Then AT_Get_Next_AsFExtByte(FuseCount2Read)

            If AVR.Flag(AT_LBit0) <> "" Then AT_Get_Next_AsLockByte(FuseCount2Read)

            ' A mismatch at the chosen speed is taken to mean the chip is too slow for it.
            If AT_LBit_Flash <> AT_LBit_Last Then Retval = 1
            If AT_FLowBit_Flash <> AT_FLowBit_Last Then Retval = 1
            If AT_FHighBit_Flash <> AT_FHighBit_Last Then Retval = 1
            If AT_FExtBit_Flash <> AT_FExtBit_Last Then Retval = 1

            ' On a mismatch, the speed falls back to AT_SecSpeed in both AT_Speed and the box, and
            ' the chip is restarted and checked once more. If it answers, Retval stays 1 and the
            ' dialog stays open, so a second OK press runs SetFlashFuse again from the start at
            ' the lowered speed.
            If Retval = 1 Then
                AT_AllOff()
                MsgBox("Fehler Beim Öffnen - verlangsame Tackt !")
                AT_Speed = AT_SecSpeed
                ' The box receives the number as text; a later result of 0 makes FuseOK_Click copy
                ' it back into AT_Speed.
                ComboBox1.Text = AT_Speed

                FT_SetBaudRate(AT_SecSpeed)
                Threading.Thread.Sleep(100)
                AT_Reset_exit()
                Threading.Thread.Sleep(100)
                AT_Power_on()
                Threading.Thread.Sleep(100)

                FCount = 0
                FuseCount2Read = FCount

                AT_Add_Command(AT_Programming_Enable, FCount)
                ' ##### ICSP-Befehl an Interface senden //// Senden und Ergebnis lesen #####
                AT_CommandEx(FCount)
                ' ############################################################################

                If Strings.Left(Strings.Right(Hex(AT_Get_Next_Integer(FuseCount2Read)), 4), 2) <> "53" Then
                    ' This has the same outcome as the first failed check: the lines are switched
                    ' off and 2 replaces the 1 set above.
                    AT_AllOff()

                    Retval = 2
                    MsgBox("Panic !!!")
                End If


            End If
        End If

        ' Retval is 0 only when the chip answered and every flagged byte read back equal at the
        ' typed speed.
        Return Retval

    End Function

    ''' <summary>
    ''' Handles all 32 boxes. It rebuilds the four bytes locally with the checked-means-0 encoding,
    ''' leaves New and Flash untouched, and passes the bytes to AT_Fuses2UFF. Setting Checked in
    ''' code, as UFF2Fuses does, also raises this event for each box whose state actually changes.
    ''' </summary>
    Private Sub LBit0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBit0.CheckedChanged, LBit1.CheckedChanged, LBit2.CheckedChanged, LBit3.CheckedChanged, LBit4.CheckedChanged, LBit5.CheckedChanged, LBit6.CheckedChanged, LBit7.CheckedChanged, _
        FLowBit0.CheckedChanged, FLowBit1.CheckedChanged, FLowBit2.CheckedChanged, FLowBit3.CheckedChanged, FLowBit4.CheckedChanged, FLowBit5.CheckedChanged, FLowBit6.CheckedChanged, FLowBit7.CheckedChanged, FHighBit0.CheckedChanged, FHighBit1.CheckedChanged, FHighBit2.CheckedChanged, FHighBit3.CheckedChanged, FHighBit4.CheckedChanged, FHighBit5.CheckedChanged, FHighBit6.CheckedChanged, FHighBit7.CheckedChanged, FExtBit0.CheckedChanged, FExtBit1.CheckedChanged, FExtBit2.CheckedChanged, FExtBit3.CheckedChanged, FExtBit4.CheckedChanged, FExtBit5.CheckedChanged, FExtBit6.CheckedChanged, FExtBit7.CheckedChanged

        Dim LB As Byte
        Dim FL As Byte
        Dim FH As Byte
        Dim FX As Byte

        ' While AT_CheckChangeStop is True, box changes do not reach AT_Fuses2UFF.
        If AT_CheckChangeStop = True Then Exit Sub


        ' For example, with every lock box unchecked except LBit7, LB becomes &H7F.
        LB = &H0
        If LBit0.Checked = False Then LB = LB + &H1
        If LBit1.Checked = False Then LB = LB + &H2
        If LBit2.Checked = False Then LB = LB + &H4
        If LBit3.Checked = False Then LB = LB + &H8
        If LBit4.Checked = False Then LB = LB + &H10
        If LBit5.Checked = False Then LB = LB + &H20
        If LBit6.Checked = False Then LB = LB + &H40
        If LBit7.Checked = False Then LB = LB + &H80

        FL = &H0
        If FLowBit0.Checked = False Then FL = FL + &H1
        If FLowBit1.Checked = False Then FL = FL + &H2
        If FLowBit2.Checked = False Then FL = FL + &H4
        If FLowBit3.Checked = False Then FL = FL + &H8
        If FLowBit4.Checked = False Then FL = FL + &H10
        If FLowBit5.Checked = False Then FL = FL + &H20
        If FLowBit6.Checked = False Then FL = FL + &H40
        If FLowBit7.Checked = False Then FL = FL + &H80

        FH = &H0
        If FHighBit0.Checked = False Then FH = FH + &H1
        If FHighBit1.Checked = False Then FH = FH + &H2
        If FHighBit2.Checked = False Then FH = FH + &H4
        If FHighBit3.Checked = False Then FH = FH + &H8
        If FHighBit4.Checked = False Then FH = FH + &H10
        If FHighBit5.Checked = False Then FH = FH + &H20
        If FHighBit6.Checked = False Then FH = FH + &H40
        If FHighBit7.Checked = False Then FH = FH + &H80

        FX = &H0
        If FExtBit0.Checked = False Then FX = FX + &H1
        If FExtBit1.Checked = False Then FX = FX + &H2
        If FExtBit2.Checked = False Then FX = FX + &H4
        If FExtBit3.Checked = False Then FX = FX + &H8
        If FExtBit4.Checked = False Then FX = FX + &H10
        If FExtBit5.Checked = False Then FX = FX + &H20
        If FExtBit6.Checked = False Then FX = FX + &H40
        If FExtBit7.Checked = False Then FX = FX + &H80


        ' The bytes are passed as they stand at this moment, so a batch of box changes makes one
        ' call per changed box.
        AT_Fuses2UFF(LB, FL, FH, FX)


    End Sub

    ''' <summary>
    ''' Applies one preset entry to the boxes. For each byte, a 0 in the mask marks a bit the preset
    ''' sets: a data bit of 0 checks the box and a 1 unchecks it, the inverse of the encoding in
    ''' FuseFinal_Click. Bits with a mask bit of 1 keep their current state. For example, LBMask
    ''' &amp;HFC with LBData &amp;H01 touches only LBit0, which is unchecked, and LBit1, which is
    ''' checked.
    ''' </summary>
    Private Sub UFF2Fuses(ByVal temp As UFFSt)

        If (temp.LBMask And &H1) = 0 Then
            If (temp.LBData And &H1) = 0 Then
                LBit0.Checked = True
            Else
                LBit0.Checked = False
            End If
        End If
        If (temp.LBMask And &H2) = 0 Then
            If (temp.LBData And &H2) = 0 Then
                LBit1.Checked = True
            Else
                LBit1.Checked = False
            End If
        End If
        If (temp.LBMask And &H4) = 0 Then
            If (temp.LBData And &H4) = 0 Then
                LBit2.Checked = True
            Else
                LBit2.Checked = False
            End If
        End If
        If (temp.LBMask And &H8) = 0 Then
            If (temp.LBData And &H8) = 0 Then
                LBit3.Checked = True
            Else
                LBit3.Checked = False
            End If
        End If
        If (temp.LBMask And &H10) = 0 Then
            If (temp.LBData And &H10) = 0 Then
                LBit4.Checked = True
            Else
                LBit4.Checked = False
            End If
        End If
        If (temp.LBMask And &H20) = 0 Then
            If (temp.LBData And &H20) = 0 Then
                LBit5.Checked = True
            Else
                LBit5.Checked = False
            End If
        End If
        If (temp.LBMask And &H40) = 0 Then
            If (temp.LBData And &H40) = 0 Then
                LBit6.Checked = True
            Else
                LBit6.Checked = False
            End If
        End If
        If (temp.LBMask And &H80) = 0 Then
            If (temp.LBData And &H80) = 0 Then
                LBit7.Checked = True
            Else
                LBit7.Checked = False
            End If
        End If


        ' The low fuse byte follows the same mask-then-data rule, using FLMask and FLData.
        If (temp.FLMask And &H1) = 0 Then
            If (temp.FLData And &H1) = 0 Then
                FLowBit0.Checked = True
            Else
                FLowBit0.Checked = False
            End If
        End If
        If (temp.FLMask And &H2) = 0 Then
            If (temp.FLData And &H2) = 0 Then
                FLowBit1.Checked = True
            Else
                FLowBit1.Checked = False
            End If
        End If
        If (temp.FLMask And &H4) = 0 Then
            If (temp.FLData And &H4) = 0 Then
                FLowBit2.Checked = True
            Else
                FLowBit2.Checked = False
            End If
        End If
        If (temp.FLMask And &H8) = 0 Then
            If (temp.FLData And &H8) = 0 Then
                FLowBit3.Checked = True
            Else
                FLowBit3.Checked = False
            End If
        End If
        If (temp.FLMask And &H10) = 0 Then
            If (temp.FLData And &H10) = 0 Then
                FLowBit4.Checked = True
            Else
                FLowBit4.Checked = False
            End If
        End If
        If (temp.FLMask And &H20) = 0 Then
            If (temp.FLData And &H20) = 0 Then
                FLowBit5.Checked = True
            Else
                FLowBit5.Checked = False
            End If
        End If
        If (temp.FLMask And &H40) = 0 Then
            If (temp.FLData And &H40) = 0 Then
                FLowBit6.Checked = True
            Else
                FLowBit6.Checked = False
            End If
        End If
        If (temp.FLMask And &H80) = 0 Then
            If (temp.FLData And &H80) = 0 Then
                FLowBit7.Checked = True
            Else
                FLowBit7.Checked = False
            End If
        End If


        ' The high fuse byte follows the same rule, using FHMask and FHData.
        If (temp.FHMask And &H1) = 0 Then
            If (temp.FHData And &H1) = 0 Then
                FHighBit0.Checked = True
            Else
                FHighBit0.Checked = False
            End If
        End If
        If (temp.FHMask And &H2) = 0 Then
            If (temp.FHData And &H2) = 0 Then
                FHighBit1.Checked = True
            Else
                FHighBit1.Checked = False
            End If
        End If
        If (temp.FHMask And &H4) = 0 Then
            If (temp.FHData And &H4) = 0 Then
                FHighBit2.Checked = True
            Else
                FHighBit2.Checked = False
            End If
        End If
        If (temp.FHMask And &H8) = 0 Then
            If (temp.FHData And &H8) = 0 Then
                FHighBit3.Checked = True
            Else
                FHighBit3.Checked = False
            End If
        End If
        If (temp.FHMask And &H10) = 0 Then
            If (temp.FHData And &H10) = 0 Then
                FHighBit4.Checked = True
            Else
                FHighBit4.Checked = False
            End If
        End If
        If (temp.FHMask And &H20) = 0 Then
            If (temp.FHData And &H20) = 0 Then
                FHighBit5.Checked = True
            Else
                FHighBit5.Checked = False
            End If
        End If
        If (temp.FHMask And &H40) = 0 Then
            If (temp.FHData And &H40) = 0 Then
                FHighBit6.Checked = True
            Else
                FHighBit6.Checked = False
            End If
        End If
        If (temp.FHMask And &H80) = 0 Then
            If (temp.FHData And &H80) = 0 Then
                FHighBit7.Checked = True
            Else
                FHighBit7.Checked = False
            End If
        End If

        ' The extended fuse byte follows the same rule, using FXMask and FXData.
        If (temp.FXMask And &H1) = 0 Then
            If (temp.FXData And &H1) = 0 Then
                FExtBit0.Checked = True
            Else
                FExtBit0.Checked = False
            End If
        End If
        If (temp.FXMask And &H2) = 0 Then
            If (temp.FXData And &H2) = 0 Then
                FExtBit1.Checked = True
            Else
                FExtBit1.Checked = False
            End If
        End If
        If (temp.FXMask And &H4) = 0 Then
            If (temp.FXData And &H4) = 0 Then
                FExtBit2.Checked = True
            Else
                FExtBit2.Checked = False
            End If
        End If
        If (temp.FXMask And &H8) = 0 Then
            If (temp.FXData And &H8) = 0 Then
                FExtBit3.Checked = True
            Else
                FExtBit3.Checked = False
            End If
        End If
        If (temp.FXMask And &H10) = 0 Then
            If (temp.FXData And &H10) = 0 Then
                FExtBit4.Checked = True
            Else
                FExtBit4.Checked = False
            End If
        End If
        If (temp.FXMask And &H20) = 0 Then
            If (temp.FXData And &H20) = 0 Then
                FExtBit5.Checked = True
            Else
                FExtBit5.Checked = False
            End If
        End If
        If (temp.FXMask And &H40) = 0 Then
            If (temp.FXData And &H40) = 0 Then
                FExtBit6.Checked = True
            Else
                FExtBit6.Checked = False
            End If
        End If
        If (temp.FXMask And &H80) = 0 Then
            If (temp.FXData And &H80) = 0 Then
                FExtBit7.Checked = True
            Else
                FExtBit7.Checked = False
            End If
        End If


    End Sub

    ''' <summary>
    ''' Applies every UFFArray entry of list 1 (UFFDD = 1) whose ItemCountDD equals the selected
    ''' index. Several matches are applied in array order, so a later entry overrides bits that an
    ''' earlier one set. A SelectedIndex of -1 means no selection and changes nothing.
    ''' </summary>
    Private Sub UFF1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UFF1.SelectedIndexChanged

        Dim temp As UFFSt

        If UFF1.SelectedIndex <> -1 Then

            For i As Integer = 0 To (UFFArray.Count() - 1)
                temp = CType(UFFArray.Item(i), UFFSt)

                ' And does not short-circuit here, so both comparisons run, but the result is the
                ' same as with AndAlso.
                If temp.UFFDD = 1 And temp.ItemCountDD = UFF1.SelectedIndex Then

                    UFF2Fuses(temp)

                End If

            Next i

        End If

    End Sub

    ''' <summary>
    ''' This is the same lookup as for UFF1, matching entries with UFFDD = 2 against this list's
    ''' selected index.
    ''' </summary>
    Private Sub UFF2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UFF2.SelectedIndexChanged

        Dim temp As UFFSt

        If UFF2.SelectedIndex <> -1 Then

            For i As Integer = 0 To (UFFArray.Count() - 1)
                temp = CType(UFFArray.Item(i), UFFSt)

                If temp.UFFDD = 2 And temp.ItemCountDD = UFF2.SelectedIndex Then

                    UFF2Fuses(temp)

                End If

            Next i

        End If

    End Sub

    ''' <summary>
    ''' This is the same lookup, for entries with UFFDD = 3.
    ''' </summary>
    Private Sub UFF3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UFF3.SelectedIndexChanged

        Dim temp As UFFSt

        If UFF3.SelectedIndex <> -1 Then

            For i As Integer = 0 To (UFFArray.Count() - 1)
                temp = CType(UFFArray.Item(i), UFFSt)

                If temp.UFFDD = 3 And temp.ItemCountDD = UFF3.SelectedIndex Then

                    UFF2Fuses(temp)

                End If

            Next i

        End If

    End Sub

    ''' <summary>
    ''' This is the same lookup, for entries with UFFDD = 4.
    ''' </summary>
    Private Sub UFF4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UFF4.SelectedIndexChanged

        Dim temp As UFFSt

        If UFF4.SelectedIndex <> -1 Then

            For i As Integer = 0 To (UFFArray.Count() - 1)
                temp = CType(UFFArray.Item(i), UFFSt)

                If temp.UFFDD = 4 And temp.ItemCountDD = UFF4.SelectedIndex Then

                    UFF2Fuses(temp)

                End If

            Next i

        End If

    End Sub

    ''' <summary>
    ''' This is the same lookup, for entries with UFFDD = 5.
    ''' </summary>
    Private Sub UFF5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UFF5.SelectedIndexChanged

        Dim temp As UFFSt

        If UFF5.SelectedIndex <> -1 Then

            For i As Integer = 0 To (UFFArray.Count() - 1)
                temp = CType(UFFArray.Item(i), UFFSt)

                If temp.UFFDD = 5 And temp.ItemCountDD = UFF5.SelectedIndex Then

                    UFF2Fuses(temp)

                End If

            Next i

        End If

    End Sub

    ''' <summary>
    ''' This is the same lookup, for entries with UFFDD = 6. The whole array is scanned on each
    ''' selection, so the cost grows with the total number of entries in all lists.
    ''' </summary>
    Private Sub UFF6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UFF6.SelectedIndexChanged

        Dim temp As UFFSt

        If UFF6.SelectedIndex <> -1 Then

            For i As Integer = 0 To (UFFArray.Count() - 1)
                temp = CType(UFFArray.Item(i), UFFSt)

                If temp.UFFDD = 6 And temp.ItemCountDD = UFF6.SelectedIndex Then

                    UFF2Fuses(temp)

                End If

            Next i

        End If

    End Sub

End Class
