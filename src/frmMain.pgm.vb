' Runs a bench tool over SerialPort1 that flashes firmware through a bootloader, reads and writes
' device registers, calibrates a temperature sensor, and dumps stored EEPROM data, A2D,
' firmware-version and VGN values. Programming must happen in order: LoadHexFile fills the shared
' mem image, ConnectToBootloader switches the port to 9600 baud and waits for an "A" handshake,
' and writeProgram then sends the image. Most register-level requests set ExpectedByteCount, clear
' RxString, zero _100msCounter, write one or two command bytes, then pump DoEvents until RxString
' holds the "0A 0D" terminator or the counter passes a limit. SerialTransmissionFlag marks a
' transfer in progress, and ReadFWVersion and ReadVGNRegister return "" while it is set.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Delegate Sub SetTextCallback(ByVal [text] As String)



    ''' <summary>
    ''' Steps run in a fixed order. A port must be chosen, the hex file must parse into mem, and the
    ''' bootloader must answer before writeProgram is called. Afterwards the port is reopened at
    ''' 38400 for normal register traffic.
    ''' </summary>
    Private Sub Program_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Program.Click
        Dim status As Boolean

        status = False

        ' An empty port name stops the handler before any dialog opens.
        If cmbPort.Text = "" Then MsgBox("Select a Comm Port First.") : Exit Sub

        With OpenFileDialog1
            .Title = "Hex file to load"
            .DefaultExt = ".hex"
            .Filter = "Hex (*.hex)|*.hex|All Files (*.*)|*.*"
        End With
        OpenFileDialog1.ShowDialog()
        If Len(OpenFileDialog1.FileName) = 0 Then Exit Sub
        ' Only the last four characters are checked, case-insensitively, so "FW.HEX" is accepted
        ' and "fw.hex.bak" is rejected.
        If LCase(Microsoft.VisualBasic.Right(OpenFileDialog1.FileName, 4)) <> ".hex" Then
            MsgBox("Invalid file")
            Exit Sub
        End If
        ProgramFileTextBox.Text = OpenFileDialog1.FileName
        ' LoadHexFile shows its own error box, so a False result just ends the handler silently.
        If Not LoadHexFile(OpenFileDialog1.FileName) Then Exit Sub

        If Not SerialPort1.IsOpen Then SerialPort1.Open()

        ' ConnectToBootloader closes the port that was just opened and reinitialises it at 9600
        ' baud, so the Open above only matters if it fails.
        status = ConnectToBootloader()
        Application.DoEvents()

        If Not status Then
            MsgBox("You must be connected to the bootloader first")
            Exit Sub
        End If

        writeProgram()
        Application.DoEvents()
        Msgs.Text = Msgs.Text & " Finished." & vbNewLine
        If SerialPort1.IsOpen Then
            SerialPort1.Close()
            SerialPortInit(cmbPort.Text, "38400")
        End If
    End Sub


    ''' <summary>
    ''' Sends "E" up to 20 times and returns True as soon as any reply text contains "A". One
    ''' attempt waits 30 + 30 ms and then up to 20 polls of about 60 ms each, so an attempt can take
    ''' about 1.26 s and a complete failure about 25 s.
    ''' </summary>
    Private Function ConnectToBootloader() As Boolean
        Dim Found As Boolean
        Dim position As Integer
        Dim s As String

        ' The port is closed first so it can be reinitialised at the bootloader's 9600 baud; on
        ' failure it is opened again at 38400.
        If SerialPort1.IsOpen Then SerialPort1.Close()

        s = ""
        Found = False
        Dim timeout As Single
        With SerialPort1
            ' Because the port was closed just above, this branch always runs, and every result of
            ' the function is set inside it.
            If Not SerialPort1.IsOpen Then
                Dim count As Integer
                ' The bootloader answers with single bytes, which the receive handler must leave
                ' for ReadExisting.
                ExpectedByteCount = 3
                SerialPortInit(cmbPort.Text, "9600")

                ConnectToBootloader = False
                For count = 1 To 20
                    Application.DoEvents()
                    .Write("E")
                    Threading.Thread.Sleep(30) 'anything under 12 and sometimes the test fails
                    Application.DoEvents()


                    'need to wait for data to return
                    timeout = 0
                    Threading.Thread.Sleep(30)
                    s = SerialPort1.ReadExisting
                    ' Only the first read of each attempt is appended to Msgs; the reads made
                    ' inside the polling loop are not logged.
                    Msgs.Text = Msgs.Text & s & ", "
                    Application.DoEvents()

                    ' timeout counts polls, so each attempt gives up after 20 polls without an "A"
                    ' and moves on to the next "E".
                    Do While InStr(s, "A") = 0 And timeout < 20
                        Threading.Thread.Sleep(30)
                        Application.DoEvents()
                        s = SerialPort1.ReadExisting
                        timeout += 1
                        Application.DoEvents()
                        Threading.Thread.Sleep(30)
                    Loop
                    Msgs.Text = Msgs.Text & count & vbTab

                    ' Find out if the "A" has been sent back
                    position = InStr(s, "A")
                    ' InStr is 1-based and returns 0 when "A" is absent, so any positive position
                    ' counts as a handshake.
                    If position > 0 Then
                        Found = True
                        ConnectToBootloader = True
                        Exit For
                    End If
                Next count

                If Not Found Then
                    SerialPort1.Close()
                    SerialPortInit(cmbPort.Text, "38400")
                    Msgs.Text = Msgs.Text & "Not Connected"

                    ConnectToBootloader = False
                    Exit Function

                Else
                    Msgs.Text = Msgs.Text & "Connected" & vbNewLine
                    ConnectToBootloader = True
                    Exit Function
                End If

            End If
        End With
    End Function

    ''' <summary>
    ''' The two 64-byte bootloader pages that eraseFlash writes back at 0 and &amp;H40.
    ''' </summary>
    Private Btldr(&H80) As Byte

    ''' <summary>
    ''' The bootloader image is not part of these files: it is taken from the start of the hex file
    ''' last loaded into mem by LoadHexFile.
    ''' </summary>
    Private Sub SetEEPROMbtldr()
        ' &H80 is the upper bound, not the length, so Btldr has 129 elements and 129 bytes are
        ' copied starting at mem(0).
        Array.Copy(mem, Btldr, Btldr.Length)
    End Sub

    ''' <summary>
    ''' Parses Intel HEX text records of the form ":LLAAAATT" followed by data into mem and returns
    ''' True. On any error it shows a message and returns the default False. Record checksums are
    ''' never read or verified.
    ''' </summary>
    Public Function LoadHexFile(ByVal name As String) As Boolean
        Dim record As String
        Dim filenum As Long
        Dim byteCount As Integer
        Dim address As Long
        Dim recordType As Byte
        Dim done, k, j As Long
        Dim extAddress As Long

        extAddress = 0

        ' mem(0) through mem(32766) are preset to &HFF, so bytes the file does not mention stay as
        ' &HFF in the image.
        For k = 0 To 32766
            mem(k) = &HFF
        Next

        ' FileError covers only FreeFile and FileOpen; once the file is open, every later error
        ' jumps to LoadError instead.
        On Error GoTo FileError

        filenum = FreeFile()
        FileOpen(filenum, name, OpenMode.Input)
        On Error GoTo FileError
        On Error GoTo LoadError

        done = 0
        ' Reading continues until end of file. done is set by an EOF record but never tested, so
        ' lines after it are still parsed.
        Do While Not (EOF(filenum))
            record = LineInput(filenum)

            ' LSet(record, 1) yields the first character padded to width 1, so an empty line
            ' becomes " " and is rejected.
            If LSet(record, 1) <> ":" Then
                GoTo LoadError
            End If

            record = Mid(record, 2)

            ' Get the byte count off the front
            byteCount = Hex2Dec(LSet(record, 2))
            record = Mid(record, 3)

            ' Get the 4 digit address
            address = Val("&h" & LSet(record, 4))
            record = Mid(record, 5)

            ' Figure out what kind of record this is
            recordType = Hex2Dec(LSet(record, 2))
            record = Mid(record, 3)

            Select Case recordType
                Case 0     'Data
                    ' Only the record's start address is tested. Any extension makes the sum at
                    ' least 65536, for example extAddress &H10000, so parsing stops there and the
                    ' function still returns True.
                    If extAddress + address >= 32760 Then
                        Exit Do
                    End If

                    For j = 1 To byteCount
                        ' Each data byte is two hex characters taken from the front of the record.
                        ' Whatever follows the last counted byte, including the checksum, is
                        ' ignored.
                        mem(extAddress + address) = Val("&h" & LSet(record, 2))
                        record = Mid(record, 3)
                        address = address + 1
                    Next j

                Case 1     'EOF
                    done = 1

                Case 2     'EA Segment 
                    ' A segment record multiplies its 4-digit value by 16; for example, "1000"
                    ' gives 4096 × 16 = 65536.
                    extAddress = Hex2Dec(Mid(record, 1, 4)) * 16

                Case 4     'EA Linear
                    If byteCount <> 2 Then GoTo LoadError
                    ' A linear record must carry exactly two data bytes. Its value becomes the
                    ' upper 16 bits of the address, so "0001" gives 65536. Record types other than
                    ' 0, 1, 2 and 4 fall through without any effect.
                    extAddress = Hex2Dec(Mid(record, 1, 4)) * 65536L
            End Select

        Loop

        FileClose(filenum)
        Return True

' The file never opened on this path, so nothing is closed. Exit Function returns False.
FileError:
        MsgBox("Error opening '" & name & "' for input")
        Exit Function

' Execution falls off the end after the message, so the function returns False.
LoadError:
        FileClose(filenum)
        MsgBox("Error loading hex file")
    End Function


    ''' <summary>
    ''' Saves the background register, blanks the display, writes trip points chosen by the register
    ''' 0 value, writes every register box to the device, reads back the raw temperature, computes
    ''' an offset into register 18, reads back again and restores the background. The three fixed
    ''' sleeps add about 10 s.
    ''' </summary>
    Private Sub CalibrateBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalibrateBtn.Click
        Dim i As Integer
        Dim offsetHex As String
        Dim offsetDouble As Double
        Dim value As Integer
        Dim background As String

        If Not SerialPort1.IsOpen Then SerialPort1.Open()

        Call DisableBtns()


        ' The text is kept so that register 2 can be rewritten with its original value at the end.
        background = txtBoxArray(2).Text

        txtSoftMesg.Text = "Calibrating Temperature Sensor. Please Wait." & vbNewLine
        txtSoftMesg.Text = txtSoftMesg.Text & "Turning OFF Display." & vbNewLine

        txtBoxArray(0).Text = ReadRegisterSXGA(0)
        Application.DoEvents()
        ' A first read of "FF" gets exactly one retry.
        If txtBoxArray(0).Text = "FF" Then
            txtBoxArray(0).Text = ReadRegisterSXGA(0)
        End If

        'Set Background to BLACK
        txtBoxArray(2).Text = "20"
        txtBoxArray(19).Text = "10"

        'Set Temperature Trip Points
        If txtBoxArray(0).Text = "05" Then
            txtBoxArray(17).Text = "19"
            txtBoxArray(18).Text = "F0"
        Else
            txtBoxArray(17).Text = "13"
            txtBoxArray(18).Text = "00"
        End If

        Application.DoEvents()
        ' The boxes are written as registers 0 through DUTRegistersCount - 1, each converted from
        ' hex text.
        For i = 0 To DUTRegistersCount - 1
            WriteRegisterSXGA(i, Hex2Dec(txtBoxArray(i).Text))
        Next i
        Application.DoEvents()

        System.Threading.Thread.Sleep(4000)

        'Read All Registers

        For i = 1 To DUTRegistersCount
            ' This read-back loop covers 1 through DUTRegistersCount, one index higher at each end
            ' than the write loop, so box 0 keeps its earlier value.
            txtBoxArray(i).Text = ""
            txtBoxArray(i).Text = ReadRegisterSXGA(i)
        Next

        System.Threading.Thread.Sleep(3000)
        Application.DoEvents()
        txtSoftMesg.Text = txtSoftMesg.Text & "Reading Temperature Register." & vbNewLine

        ' The return value is discarded; the offset below uses whatever text txtBoxArray(20)
        ' already holds.
        ReadRegisterSXGA(20)
        Application.DoEvents()

        'Temperature Sensor Calibration
        If txtBoxArray(0).Text <> "05" Then
            value = Hex2Dec(txtBoxArray(20).Text)
            ' For example, at 25 degrees with a raw reading of 120, the offset is 45.5 + 109 - 120
            ' = 34.5. CInt rounds half to even, giving 34, which is "22" in hex.
            offsetDouble = 1.82 * CInt(txtCalibrationTemperature.Text) + 109 - value
        Else
            value = Hex2Dec(txtBoxArray(20).Text)
            offsetDouble = 1.82 * CInt(txtCalibrationTemperature.Text) + 227 - value
        End If

        txtSoftMesg.Text = "Calculating Temperature Offset Value." & vbNewLine
        offsetHex = Hex(CInt(offsetDouble))

        ' A single hex digit is padded to two characters; for example, 10 becomes "A" and then
        ' "0A".
        If Len(offsetHex) = 1 Then offsetHex = "0" & offsetHex
        txtBoxArray(18).Text = offsetHex
        Application.DoEvents()


        ' The register receives the numeric offset, not the padded text shown in the box.
        WriteRegisterSXGA(18, offsetDouble)
        Application.DoEvents()

        txtSoftMesg.Text = txtSoftMesg.Text & "Updating Temperature Registers." & vbNewLine

        System.Threading.Thread.Sleep(3000)

        For i = 1 To DUTRegistersCount
            txtBoxArray(i).Text = ""
            txtBoxArray(i).Text = ReadRegisterSXGA(i)
        Next

        If txtBoxArray(0).Text = "05" Then
            ' A raw value of 200 shows 152 on the "05" variant, and 200 × 0.549… - 60 ≈ 49.8 on
            ' the other variant.
            txtCurrentTemp.Text = Format(0.76 * Hex2Dec(txtBoxArray(20).Text), "##.##")
        Else
            txtCurrentTemp.Text = Format((0.5490196078431373 * Hex2Dec(txtBoxArray(20).Text)) - 60, "##.##")
        End If

        ' This restores the register 2 value saved before the display was blanked.
        WriteRegisterSXGA(2, Hex2Dec(background))
        txtSoftMesg.Text = "Temperature Sensor Calibration Complete." & vbNewLine
        Call EnableBtns()
    End Sub


    ''' <summary>
    ''' Reads registers 0 through DUTRegistersCount - 1 and converts register 20 to a temperature.
    ''' It neither opens the port nor disables buttons.
    ''' </summary>
    Private Sub cmdReadBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReadBtn.Click
        Dim i As Integer

        txtCurrentTemp.Text = ""

        'Read All Registers
        For i = 0 To DUTRegistersCount - 1
            txtBoxArray(i).Text = ReadRegisterSXGA(i)
        Next

        ' This uses the same two conversions as the end of the calibration handler.
        If txtBoxArray(0).Text = "05" Then
            txtCurrentTemp.Text = Format(0.76 * Hex2Dec(txtBoxArray(20).Text), "##.##")
        Else
            txtCurrentTemp.Text = Format((0.5490196078431373 * Hex2Dec(txtBoxArray(20).Text)) - 60, "##.##")
        End If

    End Sub

    ''' <summary>
    ''' Sends &amp;H51 and decodes a reply of the form "HH LL 0A 0D" as a 16-bit value.
    ''' </summary>
    Private Sub A2DReadbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles A2DReadbtn.Click
        SerialTransmissionFlag = True
        ExpectedByteCount = 4

        If Not SerialPort1.IsOpen Then SerialPort1.Open()

        Dim byteBuffer(1) As Byte
        Dim highbyte(1), lowbyte(1) As Char
        Dim x, y As String
        byteBuffer(0) = &H51

        RxString = ""
        _100msCounter = 0
        SerialPort1.Write(byteBuffer, 0, 1)

        Application.DoEvents()
        ' This wait ends when the reply terminator arrives, or with A2Ddata unchanged once the
        ' counter passes 2.
        Do Until RxString.Contains("0A 0D")
            Application.DoEvents()
            If _100msCounter > 2 Then
                SerialTransmissionFlag = False
                Exit Sub
            End If
        Loop

        ' The high byte is taken from characters 0–1 and the low byte from characters 3–4. For
        ' example, "01 2C 0A 0D" gives 44 + 1 × 256 = 300.
        highbyte = RxString.ToCharArray(0, 2)
        lowbyte = RxString.ToCharArray(3, 2)
        x = New String(highbyte)
        y = New String(lowbyte)

        A2Ddata.Text = Hex2Dec(y) + Hex2Dec(x) * 256
        SerialTransmissionFlag = False

    End Sub

    Private Sub LoadDefaultGamma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadDefaultGamma.Click
        ' The default table is selected by the name "SXGA" and then sent with SetLUT.
        SetDefaultLUT("SXGA")
        SetLUT()
    End Sub
    Private Sub EraseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EraseBtn.Click
        eraseFlash()
    End Sub


    ''' <summary>
    ''' Probes addresses 160 through 176. For each one it sends &amp;H39 with the address, then
    ''' &amp;H52, and logs any reply whose first byte is not "FF".
    ''' </summary>
    Private Sub TestI2C_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestI2C.Click
        Dim address As Integer

        SerialTransmissionFlag = True
        ExpectedByteCount = 4

        If Not SerialPort1.IsOpen Then SerialPort1.Open()

        Dim byteBuffer(2) As Byte

        For address = 160 To 176
            byteBuffer(0) = &H39
            ' The largest value, 176, still fits the Byte buffer.
            byteBuffer(1) = address
            SerialPort1.Write(byteBuffer, 0, 2)
            System.Threading.Thread.Sleep(5)
            Application.DoEvents()

            RxString = ""
            _100msCounter = 0
            byteBuffer(0) = &H52
            SerialPort1.Write(byteBuffer, 0, 1)
            Application.DoEvents()



            ' On a timeout the wait ends and the handler moves on to the next address instead of
            ' leaving the handler.
            Do Until RxString.Contains("0A 0D")
                Application.DoEvents()
                If _100msCounter > 2 Then
                    Exit Do
                End If
            Loop

            If RxString <> "" Then
                Dim lowbyte(1), highbyte(1) As Char
                Dim x, y As String
                lowbyte = RxString.ToCharArray(0, 2)
                highbyte = RxString.ToCharArray(3, 2)
                x = New String(lowbyte)
                y = New String(highbyte)
                If x <> "FF" Then
                    ' The address is shown in hex and decimal, for example "A0:160".
                    txtSoftMesg.Text = txtSoftMesg.Text + "ADDRESS:  " & Hex(address) & ":" & address & " DATA1:  " & x & " DATA2:  " & y & vbNewLine
                End If

            End If

        Next address


        SerialTransmissionFlag = False

    End Sub


    ''' <summary>
    ''' Sends &amp;H65 twice without waiting for any reply, clears the fields, and then reads 112
    ''' stored bytes. Each byte is fetched by sending &amp;H48 with the index and then &amp;H72. The
    ''' port is closed at the end.
    ''' </summary>
    Private Sub btnReadEEPROM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadEEPROM.Click

        Dim byteBuffer(9) As Byte
        Dim i As Integer

        If Not SerialPort1.IsOpen Then SerialPort1.Open()

        SerialPort1.DiscardInBuffer()
        SerialPort1.DiscardOutBuffer()

        DisableBtns()
        ExpectedByteCount = 3


        For i = 0 To 1
            byteBuffer(0) = &H65
            SerialPort1.Write(byteBuffer, 0, 1)
            System.Threading.Thread.Sleep(60)
        Next i

        For i = 0 To 23
            txtBoxArray(i).Text = ""
        Next i
        txtNumLot.Text = ""
        txtNumWafer.Text = ""
        txtNumSerial.Text = ""
        txtSoftMesg.Text = ""
        System.Threading.Thread.Sleep(60)

        'Prepare for reading stored data (22H)
        For i = 0 To 111
            byteBuffer(0) = &H48
            byteBuffer(1) = i
            SerialPort1.Write(byteBuffer, 0, 2)
            byteBuffer(0) = &H72
            SerialPort1.Write(byteBuffer, 0, 1)
            System.Threading.Thread.Sleep(30) 'anything under 12 and sometimes the test fails
            RxString = ""
            _100msCounter = 0
            Do While RxString.Contains("0A 0D") = False
                Application.DoEvents()
                ' A missing reply ends the read at this point; the port is closed and the buttons
                ' enabled below.
                If _100msCounter > 2 Then
                    Exit For
                End If
            Loop

            Dim lowbyte(1) As Char
            Dim x As String
            lowbyte = RxString.ToCharArray(0, 2)
            x = New String(lowbyte)
            ' Index ranges decide the destination: 0–4 serial text, 5–28 register boxes, 29–34
            ' lot, 35–38 wafer, 40–71 VGN, 72–89 gamma, then date, slope and intercept. Index 39
            ' and indexes 98–111 are logged raw.
            If (i < 5) Then
                ' Each byte becomes one character; for example, "41" gives 65, which is "A".
                txtNumSerial.Text = txtNumSerial.Text & Chr(Hex2Dec(x))
                Msgs.Text = Msgs.Text & i & "  SN: " & Chr(Hex2Dec(x)) & vbNewLine
            ElseIf (i < 29 And i > 4) Then
                ' Subtracting 5 maps indexes 5–28 onto boxes 0–23, which are the 24 boxes cleared
                ' above.
                txtBoxArray(i - 5).Text = x
                Msgs.Text = Msgs.Text & i & " : " & DefaultRegNames(i - 5) & " , " & x & vbNewLine
            ElseIf (i > 28 And i < 35) Then
                txtNumLot.Text = txtNumLot.Text & Chr(Hex2Dec(x))
                Msgs.Text = Msgs.Text & i & "  LOT: " & x & vbNewLine
            ElseIf (i > 34 And i < 39) Then
                txtNumWafer.Text = txtNumWafer.Text & Chr(Hex2Dec(x))
                Msgs.Text = Msgs.Text & i & "  WAFER: " & x & vbNewLine
            ElseIf (i > 39 And i < 72) Then
                Msgs.Text = Msgs.Text & i & "  VGN: " & x & vbNewLine
            ElseIf (i > 71 And i < 90) Then
                Msgs.Text = Msgs.Text & i & "  GAMMA: " & x & vbNewLine
            ElseIf (i = 90) Then
                Msgs.Text = Msgs.Text & i & "  MONTH: " & Hex2Dec(x) & vbNewLine
            ElseIf (i = 91) Then
                Msgs.Text = Msgs.Text & i & "  DAY: " & Hex2Dec(x) & vbNewLine
            ElseIf (i = 92 Or i = 93) Then
                Msgs.Text = Msgs.Text & i & "  YEAR: " & Hex2Dec(x) & vbNewLine
            ElseIf (i = 94 Or i = 95) Then
                Msgs.Text = Msgs.Text & i & "  SLOPE: " & Hex2Dec(x) & vbNewLine
            ElseIf (i = 96 Or i = 97) Then
                Msgs.Text = Msgs.Text & i & "  INTERCEPT: " & Hex2Dec(x) & vbNewLine
            Else
                Msgs.Text = Msgs.Text & i & ": " & x & vbNewLine
            End If
        Next i

        If SerialPort1.IsOpen Then
            SerialPort1.Close()
        End If

        Application.DoEvents()
        Call EnableBtns()

    End Sub

    Private Sub ReadFW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadFW.Click
        Call DisableBtns()
        ReadFWVersion()
        Call EnableBtns()
    End Sub

    ''' <summary>
    ''' Selects address 2 with &amp;H48, sends &amp;H45, and formats the first two reply characters
    ''' as a version. For example, "12 0A 0D" gives "1.2". This wait allows the counter to reach 12,
    ''' longer than the other requests.
    ''' </summary>
    Private Function ReadFWVersion() As String
        Dim lowbyte(1) As Char
        Dim version As String
        Dim byteBuffer(9) As Byte
        ' While another transfer holds the flag, this returns "" instead of interleaving with it.
        ' Every path that sets the flag clears it before returning.
        If SerialTransmissionFlag = True Then
            Return ""
        End If

        SerialTransmissionFlag = True


        ExpectedByteCount = 3
        txtFWversion.Text = ""

        If Not SerialPort1.IsOpen Then SerialPort1.Open()
        SerialPort1.DiscardOutBuffer()
        SerialPort1.DiscardInBuffer()

        byteBuffer(0) = &H48
        byteBuffer(1) = 2
        SerialPort1.Write(byteBuffer, 0, 2)

        Application.DoEvents()

        byteBuffer(0) = &H45
        SerialPort1.Write(byteBuffer, 0, 1)


        RxString = ""
        _100msCounter = 0
        Do While RxString.Contains("0A 0D") = False
            Application.DoEvents()
            If _100msCounter > 12 Then
                SerialTransmissionFlag = False
                Return ""
            End If
        Loop

        version = ""
        If RxString <> "" Then
            lowbyte = RxString.ToCharArray(0, 2)
            version = lowbyte(0) & "." & lowbyte(1)
        End If
        ReadFWVersion = version
        txtFWversion.Text = version

        SerialTransmissionFlag = False

    End Function

    Private Sub Linearbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linearbtn.Click

        ' Any nonzero value, not only 1, switches linear back to 0.
        If linear = 0 Then
            linear = 1
        Else
            linear = 0
        End If
    End Sub
    ''' <summary>
    ''' RegAddr is only range-checked and is not sent, since the request is the single byte
    ''' &amp;H41. The caller chooses which value is read by writing register 11 first.
    ''' </summary>
    Private Function ReadVGNRegister(ByVal RegAddr As Integer) As String

        Dim highbyte(1), lowbyte(1) As Char
        Dim x, y As String

        If SerialTransmissionFlag = True Then
            Return ""
        End If

        If RegAddr > 255 Or RegAddr < 0 Then
            ReadVGNRegister = ""
            Exit Function
        End If

        SerialTransmissionFlag = True
        ExpectedByteCount = 4

        If Not SerialPort1.IsOpen Then SerialPort1.Open()

        Dim byteBuffer(1) As Byte
        byteBuffer(0) = &H41
        RxString = ""
        _100msCounter = 0
        SerialPort1.Write(byteBuffer, 0, 1)
        Application.DoEvents()

        Do Until RxString.Contains("0A 0D")
            Application.DoEvents()
            If _100msCounter > 2 Then
                SerialTransmissionFlag = False
                Return ""
            End If
        Loop

        highbyte = RxString.ToCharArray(0, 2)

        lowbyte = RxString.ToCharArray(3, 2)

        x = New String(highbyte)
        y = New String(lowbyte)

        ' The numeric result is returned as text; for example, "03 E8" gives 1000, which becomes
        ' "1000".
        ReadVGNRegister = Hex2Dec(y) + Hex2Dec(x) * 256
        SerialTransmissionFlag = False

    End Function


    Private Sub btnVGNRead_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVGNRead.Click
        Dim i As Integer
        Dim s As String


        ' Nothing is sent unless IsProductSelected returns True.
        If IsProductSelected() = False Then Return

        Call DisableBtns()

        If Not SerialPort1.IsOpen Then SerialPort1.Open()


        txtBoxVGNArray(0).Text = "0"
        s = WriteRegisterSXGA(11, 15) ' turn off FEM

        For i = 0 To 7

            ' Register 11 is set to i + 8 for i = 0 to 7, after 15 was written once before the
            ' loop, so each pass selects one value before it is read.
            s = WriteRegisterSXGA(11, i + 8)  'enable FEM
            System.Threading.Thread.Sleep(100)
            Application.DoEvents()

            ' On the first pass the value is read twice, and only the second reading is kept.
            If i = 0 Then
                s = ReadVGNRegister(i)
                System.Threading.Thread.Sleep(100)
            End If

            s = ReadVGNRegister(i)
            ' Val turns the "" returned on a timeout or busy flag into 0.
            txtBoxVGNArray(i).Text = Val(s)
            System.Threading.Thread.Sleep(1)
            Application.DoEvents()
        Next i

        Call EnableBtns()
    End Sub

End Class
