' Gives the main form its gamma, brightness, scan-direction and flash-programming actions, each
' sent over SerialPort1 and routed by the product string DUT. Each handler opens the port only if
' it is closed, then picks a register number or routine for that product. The register text boxes
' in txtBoxArray and txtBoxGammaArray show the values read back. The form-level flag
' AccessingSerialPort stops one transfer from starting while another is mid-way, because the
' DoEvents calls in these loops let new UI events run. For flash, ReadFlash first needs the
' bootloader connection; eraseFlash clears the blocks and reloads the Btldr pages at 0 and &H40;
' writeProgram then sends the pages of mem from &HC0 up.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the nine gamma registers into txtBoxGammaArray(0..8); for REV2 and 3D the loop runs
    ''' but reads nothing.
    ''' </summary>
    Private Sub btnGammaRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGammaRead.Click
        If IsProductSelected() = False Then Exit Sub
        DisableBtns()
        If (SerialPort1.IsOpen = False) Then
            SerialPort1.Open()
        End If
        ' The Sleep and DoEvents at the end of each pass let the form repaint between serial
        ' transfers.
        For i = 0 To 8
            Select Case DUT
                Case "REV2"

                Case "3D"

                Case "VGA"
                    If i = 0 Then
                        ' The extra register read happens only once per click, before the first
                        ' gamma register is read, and its result is thrown away.
                        ReadRegister(i) ' Dummy Read
                    End If
                    txtBoxGammaArray(i).Text = ReadGammaRegister(i)

                Case "SXGA"
                    If i = 0 Then
                        ReadRegisterSXGA(i) ' Dummy Read
                    End If
                    txtBoxGammaArray(i).Text = ReadGammaRegisterSXGA(i)

                Case "WUXGA"
                    If i = 0 Then
                        ReadRegister(i) ' Dummy Read
                    End If
                    txtBoxGammaArray(i).Text = ReadGammaRegister(i)
                    ' ReadSystemGamma is inside the loop, so for WUXGA, SXGA096, XGA and DSVGA it
                    ' runs on every pass, nine times per click.
                    ReadSystemGamma()
                Case "SXGA096"
                    If i = 0 Then
                        ReadRegister(i) ' Dummy Read
                    End If
                    txtBoxGammaArray(i).Text = ReadGammaRegister(i)
                    ReadSystemGamma()
                Case "XGA"
                    If i = 0 Then
                        ReadRegister(i) ' Dummy Read
                    End If
                    txtBoxGammaArray(i).Text = ReadGammaRegister(i)
                    ReadSystemGamma()
                Case "DSVGA"
                    If i = 0 Then
                        ReadRegister(i) ' Dummy Read
                    End If
                    txtBoxGammaArray(i).Text = ReadGammaRegister(i)
                    ReadSystemGamma()
            End Select
            System.Threading.Thread.Sleep(1)
            System.Windows.Forms.Application.DoEvents()
        Next
        EnableBtns()
    End Sub
    ''' <summary>
    ''' Writes the nine gamma text boxes back to the device; nothing is sent for REV2, 3D, VGA or
    ''' XGA because they have no write case here.
    ''' </summary>
    Private Sub btnGammaWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGammaWrite.Click
        If IsProductSelected() = False Then Exit Sub
        DisableBtns()
        If (SerialPort1.IsOpen = False) Then
            SerialPort1.Open()
        End If
        Dim txtBoxGammaArrayMSB As Byte
        For i = 0 To 8
            ' Splits the box value into high and low bytes for WriteGammaRegister; for example
            ' 1000 gives MSB Fix(1000 / 256) = 3 and LSB 1000 - 768 = 232. Both are Byte, so a
            ' value outside 0 to 65535 raises an overflow before anything is written.
            txtBoxGammaArrayMSB = Fix(Val(txtBoxGammaArray(i).Text) / 256)

            Dim txtBoxGammaArrayLSB As Byte = Val(txtBoxGammaArray(i).Text) - txtBoxGammaArrayMSB * 256

            Select Case DUT
                Case "REV2"

                Case "3D"

                Case "VGA"

                Case "SXGA"
                    ' SXGA takes the whole value in one argument, so the MSB and LSB computed
                    ' above are not used for it.
                    WriteGammaRegisterSXGA(i, Val(txtBoxGammaArray(i).Text))

                Case "WUXGA"
                    ' After the ninth register (i = 8) these products get a 100 ms wait before the
                    ' buttons are enabled again.
                    WriteGammaRegister(i, txtBoxGammaArrayMSB, txtBoxGammaArrayLSB)
                    If i = 8 Then
                        System.Threading.Thread.Sleep(100) ' Give it a longer time to settle
                    End If
                Case "SXGA096"
                    WriteGammaRegister(i, txtBoxGammaArrayMSB, txtBoxGammaArrayLSB)
                    If i = 8 Then
                        System.Threading.Thread.Sleep(100) ' Give it a longer time to settle
                    End If
                Case "DSVGA"
                    WriteGammaRegister(i, txtBoxGammaArrayMSB, txtBoxGammaArrayLSB)
                    If i = 8 Then
                        System.Threading.Thread.Sleep(100) ' Give it a longer time to settle
                    End If

            End Select
            System.Threading.Thread.Sleep(1)
            System.Windows.Forms.Application.DoEvents()
        Next
        EnableBtns()
    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this one does not check IsProductSelected before it opens the
    ''' port.
    ''' </summary>
    Private Sub btnSetSystemGamma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetSystemGamma.Click
        DisableBtns()
        If SerialPort1.IsOpen = False Then
            SerialPort1.Open()
        End If
        WriteSystemGamma()
        ' Calls the LUT update handler directly, so the new system gamma is followed at once by a
        ' LUT refresh; the sender passed is 0.
        btnUpdateLUT_Click(0, Nothing)
        EnableBtns()
    End Sub

    ''' <summary>
    ''' Only REV2 and 3D react; for every other DUT a selected product still does nothing.
    ''' </summary>
    Private Sub btnPCVideo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If IsProductSelected() = False Then Exit Sub
        If DUT = "REV2" Or DUT = "3D" Then SetSVGAPCVideo()
    End Sub

    ''' <summary>
    ''' Sets the BRT2 register from the scroll bar; each DUT keeps BRT2 one register above its BRT1
    ''' register (for example 16 and 15 for VGA).
    ''' </summary>
    Private Sub scrlBRT2_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles scrlBRT2.Scroll
        ' Dragging (ThumbTrack) and the final EndScroll are ignored, so one write is made per
        ' arrow click, page click or thumb release rather than one for every drag step.
        If e.Type = System.Windows.Forms.ScrollEventType.EndScroll Then Exit Sub
        If e.Type = System.Windows.Forms.ScrollEventType.ThumbTrack Then Exit Sub
        ' DoEvents inside another serial transfer can raise this event again; the flag makes that
        ' nested call return instead of starting a second transfer on the same port.
        If AccessingSerialPort = True Then Exit Sub ' This is to stop the application from hanging
        If IsProductSelected() = False Then Exit Sub
        Dim RegVal As Integer = e.NewValue
        AccessingSerialPort = True ' This is to stop the application from hanging
        Select Case DUT
            Case "REV2"
                ' REV2 and 3D use the reversed scale: a scroll value of 55 is sent as 255 - 55 =
                ' 200, and txtBRT2 then shows the 200.
                RegVal = 255 - RegVal
                SetVBHSVGA(RegVal)
            Case "3D"
                RegVal = 255 - RegVal
                SetVBHSVGA(RegVal)
            Case "VGA"
                ' Each write is read back into the matching register text box, so the grid shows
                ' what the device holds and not only what was sent.
                WriteRegister(16, RegVal)
                txtBoxArray(16).Text = ReadRegister(16)
            Case "SXGA"
                WriteRegisterSXGA(16, RegVal)
                System.Windows.Forms.Application.DoEvents()
                ' SXGA waits 100 ms between the write and the read-back, with DoEvents before and
                ' after so the form keeps repainting.
                System.Threading.Thread.Sleep(100)
                txtBoxArray(16).Text = ReadRegisterSXGA(16)
                System.Windows.Forms.Application.DoEvents()
            Case "WUXGA"
                WriteRegister(20, RegVal)
                txtBoxArray(20).Text = ReadRegister(20)
            Case "XGA"
                WriteRegister(27, RegVal)
                txtBoxArray(27).Text = ReadRegister(27)
            Case "SXGA096"
                WriteRegister(19, RegVal)
                txtBoxArray(19).Text = ReadRegister(19)
            Case "DSVGA"
                WriteRegister(21, RegVal)
                txtBoxArray(21).Text = ReadRegister(21)
        End Select
        txtBRT2.Text = RegVal
        AccessingSerialPort = False ' This is to stop the application from hanging
    End Sub
    ''' <summary>
    ''' Sets the BRT1 register from the scroll bar, with the same event filtering and port guard as
    ''' scrlBRT2_Scroll; REV2 and 3D pass the value unreversed.
    ''' </summary>
    Private Sub scrlBRT1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles scrlBRT1.Scroll
        If e.Type = System.Windows.Forms.ScrollEventType.EndScroll Then Exit Sub
        If e.Type = System.Windows.Forms.ScrollEventType.ThumbTrack Then Exit Sub
        If AccessingSerialPort = True Then Exit Sub ' This is to stop the application from hanging
        If IsProductSelected() = False Then Exit Sub
        Dim RegVal As Integer = e.NewValue
        AccessingSerialPort = True ' This is to stop the application from hanging
        Select Case DUT
            Case "REV2"
                SetVCOMSVGA(RegVal)
            Case "3D"
                SetVCOMSVGA(RegVal)
            Case "VGA"
                WriteRegister(15, RegVal)
                txtBoxArray(15).Text = ReadRegister(15)
            Case "SXGA"
                WriteRegisterSXGA(15, RegVal)
                System.Windows.Forms.Application.DoEvents()
                ' SXGA waits 60 ms here, shorter than the 100 ms used for BRT2.
                System.Threading.Thread.Sleep(60)
                txtBoxArray(15).Text = ReadRegisterSXGA(15)
                System.Windows.Forms.Application.DoEvents()
            Case "WUXGA"
                WriteRegister(19, RegVal)
                txtBoxArray(19).Text = ReadRegister(19)
            Case "XGA"
                WriteRegister(26, RegVal)
                txtBoxArray(26).Text = ReadRegister(26)
            Case "SXGA096"
                WriteRegister(18, RegVal)
                txtBoxArray(18).Text = ReadRegister(18)
            Case "DSVGA"
                WriteRegister(20, RegVal)
                txtBoxArray(20).Text = ReadRegister(20)
        End Select
        txtBRT1.Text = RegVal
        AccessingSerialPort = False ' This is to stop the application from hanging
    End Sub
    ''' <summary>
    ''' Reads both brightness registers and moves the scroll bars and text boxes to match, so the
    ''' sliders start from the device's values.
    ''' </summary>
    Private Sub btnReadBRT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadBRT.Click
        If AccessingSerialPort = True Then Exit Sub ' This is to stop the application from hanging
        If IsProductSelected() = False Then Exit Sub
        Dim RegHexVal2 As String = ""
        Dim RegHexVal1 As String = ""
        Dim RegVal1 As Integer
        Dim RegVal2 As Integer
        AccessingSerialPort = True ' This is to stop the application from hanging
        Select Case DUT
            Case "REV2"
                ' ReadBRTSVGA returns the pair in the opposite order to the sliders, so its second
                ' hex value feeds RegVal1 and its first feeds RegVal2.
                ReadBRTSVGA(RegHexVal1, RegHexVal2)
                RegVal1 = Hex2Dec(RegHexVal2)
                RegVal2 = Hex2Dec(RegHexVal1)
            Case "3D"
                ReadBRTSVGA(RegHexVal1, RegHexVal2)
                RegVal1 = Hex2Dec(RegHexVal2)
                RegVal2 = Hex2Dec(RegHexVal1)
            Case "VGA"
                txtBoxArray(15).Text = ReadRegister(15)
                txtBoxArray(16).Text = ReadRegister(16)
                RegVal1 = Hex2Dec(txtBoxArray(15).Text)
                RegVal2 = Hex2Dec(txtBoxArray(16).Text)
            Case "SXGA"
                txtBoxArray(15).Text = ReadRegisterSXGA(15)
                txtBoxArray(16).Text = ReadRegisterSXGA(16)
                System.Windows.Forms.Application.DoEvents()
                RegVal1 = Hex2Dec(txtBoxArray(15).Text)
                RegVal2 = Hex2Dec(txtBoxArray(16).Text)
                System.Windows.Forms.Application.DoEvents()
            Case "WUXGA"
                txtBoxArray(19).Text = ReadRegister(19)
                txtBoxArray(20).Text = ReadRegister(20)
                RegVal1 = Hex2Dec(txtBoxArray(19).Text)
                RegVal2 = Hex2Dec(txtBoxArray(20).Text)
            Case "SXGA096"
                txtBoxArray(19).Text = ReadRegister(19)
                txtBoxArray(20).Text = ReadRegister(20)
                RegVal1 = Hex2Dec(txtBoxArray(19).Text)
                RegVal2 = Hex2Dec(txtBoxArray(20).Text)
            Case "XGA"
                txtBoxArray(26).Text = ReadRegister(26)
                txtBoxArray(27).Text = ReadRegister(27)
                RegVal1 = Hex2Dec(txtBoxArray(26).Text)
                RegVal2 = Hex2Dec(txtBoxArray(27).Text)
            Case "DSVGA"
                txtBoxArray(20).Text = ReadRegister(20)
                txtBoxArray(21).Text = ReadRegister(21)
                RegVal1 = Hex2Dec(txtBoxArray(20).Text)
                RegVal2 = Hex2Dec(txtBoxArray(21).Text)
        End Select
        ' Only values from 0 to 254 are taken; if either is 255 or negative, neither slider nor
        ' text box is changed. The flag is still set at this point, so any Scroll handler reached
        ' while the values are set returns at once.
        If (RegVal1 < 255 And RegVal1 >= 0 And RegVal2 < 255 And RegVal2 >= 0) Then
            scrlBRT1.Value = RegVal1
            If DUT = "REV2" Or DUT = "3D" Then
                ' Undoes the REV2/3D reversal for the slider: a register value of 200 puts
                ' scrlBRT2 at 55, while txtBRT2 shows the raw 200.
                scrlBRT2.Value = 255 - RegVal2
            Else
                scrlBRT2.Value = RegVal2
            End If
            txtBRT1.Text = RegVal1
            txtBRT2.Text = RegVal2
        End If
        AccessingSerialPort = False ' This is to stop the application from hanging
    End Sub
    ''' <summary>
    ''' Toggles the form-level ScanDirection between 0 and 1 and writes the matching scan setting.
    ''' Regl only receives each write's return value, and i stays 0, so every result goes into
    ''' Regl(0).
    ''' </summary>
    Private Sub btnFlip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If IsProductSelected() = False Then Exit Sub
        DisableBtns()
        Dim i As Integer
        Dim Regl(DUTRegistersCount) As String
        i = 0
        ' From 0 the first set is written ("03" on register 2, or registers 10 then 9 for REV2 and
        ' 3D); from any other value the second set is written and ScanDirection goes back to 0.
        If ScanDirection = 0 Then
            ScanDirection = 1
            Select Case DUT
                Case "REV2"
                    ' For REV2 and 3D register 10 is written before register 9, and the two differ
                    ' only in the register 10 value.
                    Regl(i) = WriteRegisterSVGA(10, Hex2Dec("1C"))
                    Regl(i) = WriteRegisterSVGA(9, Hex2Dec("60"))
                Case "3D"
                    Regl(i) = WriteRegisterSVGA(10, Hex2Dec("1A"))
                    Regl(i) = WriteRegisterSVGA(9, Hex2Dec("60"))
                Case "VGA"
                    Regl(i) = WriteRegister(2, Hex2Dec("03"))
                Case "SXGA"
                    Regl(i) = WriteRegisterSXGA(2, Hex2Dec("03"))
                Case "WUXGA"
                    Regl(i) = WriteRegister(2, Hex2Dec("03"))
                Case "XGA"
                    Regl(i) = WriteRegister(2, Hex2Dec("03"))
                Case "SXGA096"
                    Regl(i) = WriteRegister(2, Hex2Dec("03"))
                Case "DSVGA"
                    Regl(i) = WriteRegister(2, Hex2Dec("03"))
            End Select
        Else
            ScanDirection = 0
            Select Case DUT
                Case "REV2"
                    Regl(i) = WriteRegisterSVGA(10, Hex2Dec("14"))
                    Regl(i) = WriteRegisterSVGA(9, Hex2Dec("40"))
                Case "3D"
                    Regl(i) = WriteRegisterSVGA(10, Hex2Dec("12"))
                    Regl(i) = WriteRegisterSVGA(9, Hex2Dec("40"))
                Case "VGA"
                    Regl(i) = WriteRegister(2, Hex2Dec("00"))
                Case "SXGA"
                    Regl(i) = WriteRegisterSXGA(2, Hex2Dec("00"))
                Case "WUXGA"
                    Regl(i) = WriteRegister(2, Hex2Dec("00"))
                Case "XGA"
                    Regl(i) = WriteRegister(2, Hex2Dec("00"))
                Case "SXGA096"
                    Regl(i) = WriteRegister(2, Hex2Dec("00"))
                Case "DSVGA"
                    Regl(i) = WriteRegister(2, Hex2Dec("00"))
            End Select
        End If
        System.Threading.Thread.Sleep(1)
        System.Windows.Forms.Application.DoEvents()
        EnableBtns()
    End Sub
    ''' <summary>
    ''' Gives other code read access to the selected product string.
    ''' </summary>
    Public Function GetDUT() As String
        Return DUT
    End Function
    ''' <summary>
    ''' Creates the application startup folder if it is absent; if it exists nothing is done.
    ''' </summary>
    Private Sub CreateDefaultsFolder()
        Dim folderPath As String = ""
        Dim mydir As System.IO.DirectoryInfo
        folderPath = Application.StartupPath & "\"
        mydir = New System.IO.DirectoryInfo(folderPath)
        If mydir.Exists Then Exit Sub
        mydir.Create()
    End Sub
    ''' <summary>
    ''' Loads the saved register values for the current DUT from "&lt;DUT&gt;.txt" in the startup
    ''' folder into the 48 register boxes.
    ''' </summary>
    Private Sub btnOpenDefaultsFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenFile.Click
        Dim Filepath As String = ""
        Filepath = Application.StartupPath & "\" & DUT & ".txt"
        If System.IO.File.Exists(Filepath) = False Then
            MessageBox.Show("Defaults file does not exist. Save to file for a custom set of default values.")
            ' With no saved file, the built-in defaults are loaded through the Defaults button
            ' handler instead.
            btnDefaults_Click(Nothing, Nothing)
            Exit Sub
        End If
        Dim allData As String = ""
        OpenDefaultsFile(Filepath, allData)
        ' The file is split on carriage return only; each piece after the first begins with the
        ' line feed of the CRLF, and Trim removes it.
        Dim oneDataLine() As String = allData.Split(ChrW(13)) ' Return
        ' Only the first 48 pieces are used, so the file must hold at least 48 lines or indexing
        ' fails; the txtSoftMesg text saved after them is not reloaded here.
        For i = 0 To 47
            txtBoxArray(i).Text = oneDataLine(i).Trim
            System.Threading.Thread.Sleep(1)
            System.Windows.Forms.Application.DoEvents()
        Next
    End Sub
    ''' <summary>
    ''' Saves the 48 register boxes for the current DUT to "&lt;DUT&gt;.txt", the same file
    ''' btnOpenDefaultsFile_Click loads, after a Yes/No confirmation.
    ''' </summary>
    Private Sub btnWriteDefaultsFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWriteFile.Click
        Dim result As DialogResult = MessageBox.Show("Are you sure about changing default registers?", "Important Question", MessageBoxButtons.YesNo)
        If result = DialogResult.No Then
            Exit Sub
        End If
        Dim Filepath As String = ""
        Filepath = Application.StartupPath & "\" & DUT & ".txt"
        Dim allData As String = ""
        ' The 48 register values come first, each ended by CRLF, so that loading reads them from
        ' the first line; the text of txtSoftMesg follows them.
        For i = 0 To 47
            allData = allData & txtBoxArray(i).Text & ControlChars.NewLine
            System.Threading.Thread.Sleep(1)
            System.Windows.Forms.Application.DoEvents()
        Next i
        SaveDefaultsFile(Filepath, allData & txtSoftMesg.Text)
    End Sub
    ''' <summary>
    ''' Sets up the port chosen in the combo box at the baud rate of the current DUT: 38400 for
    ''' SXGA, 9600 for all others.
    ''' </summary>
    Private Sub cmbPort_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPort.SelectedIndexChanged
        If DUT = "SXGA" Then
            SerialPortInit(cmbPort.Text, "38400")
        Else
            SerialPortInit(cmbPort.Text, "9600")
        End If
        ' The port is left closed so that the next handler opens it with the new settings. The
        ' baud rate is chosen only here, so the product should be selected before the port.
        If SerialPort1.IsOpen Then SerialPort1.Close()
        EnableBtns()
    End Sub
    ''' <summary>
    ''' Sends a four-byte address command: 0, the address high byte, the address low byte, then
    ''' &amp;H40. For I = 300 the high byte is Fix(300 / 256) = 1, the low byte is 300 - 256 = 44,
    ''' and the bytes are 00 01 2C 40.
    ''' </summary>
    Private Sub setAddress(ByVal I As Long)
        Dim Address As String
        Dim addressBits6_7 As Byte
        Dim addressBits8_15 As Byte
        Dim addressBits0_5 As Byte
        'Build the String from Hexadecimal
        Dim OutPacket(1) As Byte
        Address = Hex$(I) : Do While Len(Address) < 6 : Address = "0" & Address : Loop

        With SerialPort1
            addressBits6_7 = &H0
            SerialPort1.DiscardOutBuffer()
            SerialPort1.DiscardInBuffer()
            If I > 255 Then   'If address is > 255
                addressBits8_15 = Fix(I / 256)
                I -= (addressBits8_15 * 256)

            Else
                addressBits8_15 = 0
            End If

            If I > 0 Then
                addressBits0_5 = I
            Else
                addressBits0_5 = 0
            End If

            ' Both transmit buffers are cleared before the four single-byte writes, so no stale
            ' bytes mix with this command.
            OutPacket(0) = addressBits6_7
            SerialPort1.Write(OutPacket, 0, 1)
            OutPacket(0) = addressBits8_15
            SerialPort1.Write(OutPacket, 0, 1)
            OutPacket(0) = addressBits0_5
            SerialPort1.Write(OutPacket, 0, 1)
            OutPacket(0) = &H40
            SerialPort1.Write(OutPacket, 0, 1)

            Msgs.Text = "Address: " & Address
        End With
    End Sub
    ''' <summary>
    ''' Sends read requests to the bootloader for the addresses from MEM_START to MEM_END in steps
    ''' of 64; nothing is read back here.
    ''' </summary>
    Private Sub ReadFlash()
        Dim Address As String
        Dim Success As Boolean
        Dim I As Long

        Dim tempByte As Byte
        Dim addressBits16_23 As Byte   ' addressBits16_22 in Bootloader docs.
        Dim addressBits8_15 As Byte
        Dim addressBits0_7 As Byte
        Dim OutBuffer(3) As Byte  ' higher order address, lower order address, comand (read)

        If SerialPort1.IsOpen = False Then
            SerialPort1.Open()
        End If
        ' Stops with a message unless ConnectToBootloader reports success, because the requests
        ' below are only for the bootloader.
        Success = ConnectToBootloader()
        System.Windows.Forms.Application.DoEvents()
        If Not Success Then
            MsgBox("You must be connected to the bootloader first")
            Exit Sub
        End If

        ' MEM_START and MEM_END are shared form fields; eraseFlash and writeProgram set their own
        ' values, so each of these routines sets them before use.
        MEM_START = 0
        MEM_END = 256


        SerialPort1.DiscardInBuffer()
        ' With 0 to 256 in steps of 64 this sends five requests, at 0, 64, 128, 192 and 256. With
        ' MEM_END at 256 the branch above 65535 is never taken.
        For I = MEM_START To MEM_END Step 64

            With SerialPort1
                Address = Hex$(I) : Do While Len(Address) < 6 : Address = "0" & Address : Loop

                addressBits16_23 = &H0
                addressBits8_15 = &H0
                addressBits0_7 = &H0
                If I > 65535 Then
                    I -= 65535
                    addressBits16_23 = &H1
                ElseIf I > 255 Then   'If address is > 255
                    ' For I = 256 this gives a high byte of 1 and a low byte of 0, so the packet
                    ' is 00 01 00 00.
                    addressBits8_15 = Fix(I / 256)
                    tempByte = I - (addressBits8_15 * 256)
                    addressBits0_7 = tempByte
                Else
                    addressBits0_7 = I
                End If

                ' Each request is the three address bytes followed by 0, with 200 ms of waiting
                ' per address.
                OutBuffer(0) = addressBits16_23
                OutBuffer(1) = addressBits8_15
                OutBuffer(2) = addressBits0_7
                OutBuffer(3) = 0

                SerialPort1.Write(OutBuffer, 0, 4)
                System.Threading.Thread.Sleep(100) ' delay
                Msgs.Text = "Address: " & Address & vbCrLf
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(100) ' delay
            End With

        Next


    End Sub

    ''' <summary>
    ''' Erases flash in 1024-byte blocks, then puts the device into bootloader-EEPROM mode and
    ''' writes the two 64-byte Btldr pages at 0 and &amp;H40.
    ''' </summary>
    Private Sub eraseFlash()
        Dim Address As String
        Dim I As Long
        Dim rPtr As String
        Dim LoBits As Long
        Dim InBuffer(1) As Byte
        Dim addressBits16_23 As Byte   ' addressBits16_23 in Bootloader docs.
        Dim addressBits8_15 As Byte
        Dim addressBits0_7 As Byte
        Dim OutBuffer(3) As Byte  ' higher order address, lower order address, comand (read)


        MEM_START = 0
        MEM_END = 126976

        SerialPort1.DiscardInBuffer()

        addressBits16_23 = 0
        Dim J As Integer
        For I = MEM_START To (MEM_END - 1024) Step 1024
            With SerialPort1
                Address = Hex$(I) : Do While Len(Address) < 6 : Address = "0" & Address : Loop


                addressBits8_15 = 0
                addressBits0_7 = 0

                If I > 65535 Then

                    addressBits16_23 = &H19
                    LoBits = I - 65536
                    addressBits8_15 = Fix(LoBits / 1024)
                    addressBits0_7 = LoBits - (addressBits8_15 * 1024)

                ElseIf I > 1023 Then   'If address is > 1023
                    addressBits8_15 = Fix(I / 1024)
                    LoBits = I - (addressBits8_15 * 1024)
                    addressBits0_7 = LoBits
                Else
                    addressBits0_7 = I
                End If

                ' The erase packet is &H40, the block number, the low byte and 0; addressBits16_23
                ' is not part of this packet.
                OutBuffer(0) = &H40     'Composite Block SINGLE_ERASE
                OutBuffer(1) = addressBits8_15
                OutBuffer(2) = addressBits0_7
                OutBuffer(3) = 0
                System.Threading.Thread.Sleep(60)
                SerialPort1.Write(OutBuffer, 0, 4)
                System.Threading.Thread.Sleep(300)
                ' After 300 ms the first byte, &H40, is sent again on its own before the 100 ms
                ' wait and the next block.
                SerialPort1.Write(OutBuffer, 0, 1)
                Msgs.Text = "Erasing 1024 bytes at Address: " & Address & vbCrLf
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(100) ' delay

            End With


        Next    'for erasing 126K

        ' The one-second pause and the cleared buffers let the mode change settle, and drop any
        ' leftover erase replies before the bootloader pages are written.
        SetEEPROMbtldr()
        System.Threading.Thread.Sleep(1000)
        SerialPort1.DiscardOutBuffer()
        SerialPort1.DiscardInBuffer()

        ' Runs twice, for I = 0 and I = &H40, so Btldr must hold at least &H80 bytes.
        For I = &H0 To &H40 Step &H40
            With SerialPort1
                rPtr = Nothing
                Address = Hex$(I) : Do While Len(Address) < 6 : Address = "0" & Address : Loop

                If I > 255 Then
                    addressBits8_15 = Fix(I / 256)
                    LoBits = I - (addressBits8_15 * 256)
                    addressBits0_7 = LoBits
                Else
                    addressBits8_15 = 0
                    addressBits0_7 = I
                End If

                OutBuffer(0) = 0
                OutBuffer(1) = addressBits8_15
                OutBuffer(2) = addressBits0_7
                OutBuffer(3) = &H40     'write

                ' The header is 0, high byte, low byte, then &H40 as the write command; it is
                ' followed by the 64 data bytes of the page.
                SerialPort1.Write(OutBuffer, 0, 4)

                System.Threading.Thread.Sleep(160) ' delay
                Msgs.Text = "loading Bootloader at Address: " & Address & vbCrLf
                For J = 0 To &H3F
                    InBuffer(0) = Btldr(I + J)
                    SerialPort1.Write(InBuffer, 0, 1)
                Next
                System.Windows.Forms.Application.DoEvents()

                System.Threading.Thread.Sleep(60) ' delay

                ' Polls until any reply arrives: a reply starting with "K" adds "Write OK" to the
                ' status, and one starting with "N" adds "Write Failed". The loop has no time
                ' limit, so with no reply it keeps polling.
                While (rPtr = "")
                    System.Windows.Forms.Application.DoEvents()
                    rPtr = SerialPort1.ReadExisting()
                    If InStr(rPtr, "K") = 1 Then
                        Msgs.Text = Msgs.Text & "   Write OK"
                    ElseIf InStr(rPtr, "N") = 1 Then
                        Msgs.Text = Msgs.Text & "Write Failed" & vbCrLf
                    End If
                    System.Windows.Forms.Application.DoEvents()
                End While


                System.Threading.Thread.Sleep(60) ' delay

            End With

        Next

    End Sub

    ''' <summary>
    ''' Writes the program image in mem to flash one 64-byte page at a time, using the same header,
    ''' data and reply exchange as the bootloader pages in eraseFlash.
    ''' </summary>
    Private Sub writeProgram()
        Dim Address As String
        Dim PageHasData As Boolean
        Dim I As Long
        Dim J As Integer
        Dim rPtr As String
        Dim tempByte As Byte
        Dim InBuffer(1) As Byte
        Dim addressBits16_23 As Byte  ' addressBits16_22 in Bootloader docs
        Dim addressBits8_15 As Byte
        Dim addressBits0_7 As Byte
        Dim OutBuffer(3) As Byte  ' higher order address, lower order address, comand (read)


        MEM_START = &HC0
        MEM_END = &H7FFF


        rPtr = Nothing
        SerialPort1.DiscardInBuffer()
        addressBits16_23 = 0
        ' Pages start at &HC0, so the bootloader pages that eraseFlash loads at 0 and &H40 are not
        ' overwritten. With the upper bound &H7FFF - &H40 the last page is &H7F80, and mem is read
        ' up to index &H7FBF, so mem must be at least that long.
        For I = MEM_START To MEM_END - &H40 Step &H40

            ' A page whose 64 bytes are all 255 is skipped, so only pages holding at least one
            ' other byte are sent; of the 508 possible pages, only those go over the port.
            PageHasData = False
            For J = 0 To &H3F

                If mem(I + J) <> 255 Then

                    PageHasData = True
                    Exit For

                End If
            Next

            If PageHasData Then
                With SerialPort1

                    SerialPort1.DiscardOutBuffer()
                    System.Threading.Thread.Sleep(60) ' delay
                    rPtr = Nothing
                    InBuffer(0) = 0
                    Address = Hex$(I) : Do While Len(Address) < 6 : Address = "0" & Address : Loop

                    addressBits8_15 = &H0
                    addressBits0_7 = &H0

                    If I > 65535 Then

                        addressBits16_23 = &H19
                        tempByte = I - 65536
                        addressBits8_15 = Fix(tempByte / 256)
                        addressBits0_7 = tempByte - (addressBits8_15 * 256)

                    ElseIf I > 255 Then   'If address is > 255
                        addressBits8_15 = Fix(I / 256)
                        tempByte = I - (addressBits8_15 * 256)
                        addressBits0_7 = tempByte
                    Else
                        addressBits0_7 = I
                    End If

                    OutBuffer(0) = addressBits16_23
                    OutBuffer(1) = addressBits8_15
                    OutBuffer(2) = addressBits0_7
                    OutBuffer(3) = &H40

                    SerialPort1.Write(OutBuffer, 0, 4)

                    System.Threading.Thread.Sleep(160) ' delay
                    Msgs.Text = "Loading NEW code at Address: " & Address & vbCrLf
                    ' The 64 data bytes go out one byte per Write call, straight after the 160 ms
                    ' pause that follows the header.
                    For J = 0 To &H3F

                        InBuffer(0) = mem(I + J)
                        SerialPort1.Write(InBuffer, 0, 1)


                    Next

                    System.Windows.Forms.Application.DoEvents()

                    System.Threading.Thread.Sleep(60) ' delay

                    ' rPtr was reset to Nothing for this page, so polling starts again and waits
                    ' for this page's own "K" or "N" reply.
                    While (rPtr = "")
                        System.Windows.Forms.Application.DoEvents()
                        rPtr = SerialPort1.ReadExisting()
                        If InStr(rPtr, "K") = 1 Then
                            Msgs.Text = Msgs.Text & "   Write OK"
                        ElseIf InStr(rPtr, "N") = 1 Then
                            Msgs.Text = Msgs.Text & "Write Failed" & vbCrLf
                        End If
                        System.Windows.Forms.Application.DoEvents()
                    End While


                    ' Waits 200 ms after each page's reply before the next page with data is sent.
                    System.Threading.Thread.Sleep(200) ' delay

                End With
            End If


        Next


    End Sub

End Class
