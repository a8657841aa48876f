Imports VB = Microsoft.VisualBasic
Imports System.Threading


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the whole EEPROM image one byte at a time. Each byte takes three writes: &amp;H48
    ''' with the address, &amp;H4A with the data, then a one-byte command. Opens SerialPort1 if it
    ''' is closed and leaves it open.
    ''' </summary>
    Private Sub EEPROMWrite()
        Dim i As Byte, cont As Byte
        Dim Command(9) As Byte
        Dim GammaIndex As Byte

        'Open Serial Port
        If Not (SerialPort1.IsOpen = True) Then
            SerialPort1.Open()
        End If
        ' Drops leftover input and unsent output from an earlier operation before the first
        ' command goes out.
        SerialPort1.DiscardInBuffer()
        SerialPort1.DiscardOutBuffer()

        ' Application.DoEvents below handles queued window messages, clicks included, while this
        ' Sub is still running on the UI thread. Each Thread.Sleep freezes the form for its
        ' length.
        DisableBtns()
        GammaIndex = 0

        ' Uppercasing comes before the length check and the sends, so letters are stored as
        ' uppercase codes and the boxes show what was written.
        txtNumSerial.Text = UCase(txtNumSerial.Text)
        txtNumLot.Text = UCase(txtNumLot.Text)
        txtNumWafer.Text = UCase(txtNumWafer.Text)

        txtSoftMesg.Text = txtSoftMesg.Text & "Select EEPROM Address " & vbCrLf

        For cont = 0 To 1
            Command(0) = &H65 'Select EEPROM Back Ground
            SerialPort1.Write(Command, 0, 1)
            Application.DoEvents()
        Next

        Command(0) = &H4D 'Set Step to Increment
        SerialPort1.Write(Command, 0, 1)
        Application.DoEvents()

        Thread.Sleep(60)

        'Complete EEPROM Info ************************************************************************
        'To be used with a brand new MGP to write initial settings
        txtSoftMesg.Text = txtSoftMesg.Text & "Writing Serial Number. " & vbCrLf

        'Serial Number =======================================================================
        If txtNumSerial.TextLength <> 5 Then
            ' This check runs after &H65 and &H4D have already been sent. It replaces the log
            ' rather than appending, so the error is the only message shown.
            txtSoftMesg.Text = "Serial Number NOT 5 characters long. " & vbCrLf
            EnableBtns()
            Exit Sub
        End If

        For i = 0 To 4
            Command(0) = &H48    'Select Address to be written
            Command(1) = i
            SerialPort1.Write(Command, 0, 2)
            Thread.Sleep(160)
            Application.DoEvents()

            Command(0) = &H4A    'Select Data to be written
            Command(1) = Asc(Mid(txtNumSerial.Text, i + 1, 1))
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()

            Command(0) = &H77
            SerialPort1.Write(Command, 0, 1)
            Application.DoEvents()
        Next

        txtSoftMesg.Text = txtSoftMesg.Text & "Writing Registers. " & vbCrLf
        'Registers Values ===================================================================
        For i = 5 To 28 'Cycle from 5 to 29 ( 0 to 5 Serial #,  6 Start EEPROM + Registers size(23) 29 to 35 LOT # 35 to 38 Wafer #)
            Command(0) = &H48    'Select Address to be written
            Command(1) = i
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H4A    'Select Data to be written
            ' Address 5 takes box 0 and address 28 takes box 23, so txtBoxArray needs at least 24
            ' boxes.
            Command(1) = Hex2Dec(txtBoxArray(i - 5).Text)
            SerialPort1.Write(Command, 0, 2)
            Thread.Sleep(60)
            Application.DoEvents()

            Command(0) = &H77
            SerialPort1.Write(Command, 0, 1)
            Thread.Sleep(60)
            Application.DoEvents()
        Next

        txtSoftMesg.Text = txtSoftMesg.Text & "Writing LOT Number. " & vbCrLf

        'LOT Number ======================================================================
        For i = 29 To 34 'Cycle from 29 to 35 ( 0 to 5 Serial # 6 Start EEPROM)
            Command(0) = &H48    'Select Address to be written
            Command(1) = i
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H4A    'Select Data to be written
            ' Lot characters 1 to 6 go to addresses 29 to 34 (i - 28). A shorter lot is padded with
            ' spaces, and any characters beyond six are not sent.
            Command(1) = Asc(Mid(txtNumLot.Text, i - 28, 1) & " ")
            SerialPort1.Write(Command, 0, 2)
            Thread.Sleep(60)
            Application.DoEvents()

            ' Lot, wafer and VGN A bytes end with &H57. Serial, register, VGN B, gamma and date
            ' bytes end with &H77.
            Command(0) = &H57
            SerialPort1.Write(Command, 0, 1)
            Thread.Sleep(60)
            Application.DoEvents()
        Next

        txtSoftMesg.Text = txtSoftMesg.Text & "Writing Wafer Number. " & vbCrLf

        'Wafer Number ======================================================================
        For i = 35 To 38
            Command(0) = &H48    'Select Address to be written
            Command(1) = i
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H4A    'Select Data to be written
            ' Wafer characters 1 to 4 go to addresses 35 to 38; a shorter wafer is padded with
            ' spaces.
            Command(1) = Asc(Mid(txtNumWafer.Text, i - 34, 1) & " ")
            SerialPort1.Write(Command, 0, 2)
            Thread.Sleep(60)
            Application.DoEvents()

            Command(0) = &H57
            SerialPort1.Write(Command, 0, 1)
            Thread.Sleep(60)
            Application.DoEvents()
        Next

        'VGN A Values
        txtSoftMesg.Text = txtSoftMesg.Text & "Writing VGN Values. A" & vbCrLf

        For i = 86 To 100
            Command(0) = &H48    'Select Address to be written
            Command(1) = i
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H4A    'Select Data to be written
            ' The box index cycles with the address: 86 Mod 6 = 2, so address 86 takes box 2, 89
            ' takes box 5 and 90 takes box 0. txtBoxFPGAArray needs at least six boxes.
            Command(1) = Hex2Dec(txtBoxFPGAArray(i Mod 6).Text)
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H57
            SerialPort1.Write(Command, 0, 1)
            Application.DoEvents()
            Thread.Sleep(60)
        Next

        'VGN B Values
        txtSoftMesg.Text = txtSoftMesg.Text & "Writing VGN Values. B" & vbCrLf

        For i = 101 To 116
            Command(0) = &H48    'Select Address to be written
            Command(1) = i
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H4A    'Select Data to be written
            ' This block starts at 101 Mod 6 = 5, so address 101 takes box 5 and 102 takes box 0.
            Command(1) = Hex2Dec(txtBoxFPGAArray(i Mod 6).Text)
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H77
            SerialPort1.Write(Command, 0, 1)
            Application.DoEvents()
            Thread.Sleep(60)
        Next

        txtSoftMesg.Text = txtSoftMesg.Text & "Writing GAMMA Values. " & vbCrLf

        'GAMMA Values
        GammaIndex = 0
        ' Nine passes at addresses 117, 119 … 133, one for each gamma box 0 to 8 (GammaIndex). The
        ' high byte goes to address i and the low byte to i + 1.
        For i = 117 To 134 Step 2

            Command(0) = &H48    'Select Address to be written
            Command(1) = i
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H4A    'Select Data to be written
            ' Gamma boxes are read as decimal with Val, not as hex. Fix drops the fraction of the
            ' floating division: 1000 / 256 = 3.906 gives high byte 3. A value of 65536 or more
            ' gives a high byte above 255, and the Byte assignment overflows.
            Command(1) = Fix(Val(txtBoxGammaArray(GammaIndex).Text) / 256)
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H77
            SerialPort1.Write(Command, 0, 1)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H48    'Select Address to be written
            Command(1) = i + 1
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(10)

            Command(0) = &H4A    'Select Data to be written
            ' Low byte of the same value: 1000 Mod 256 = 232, and 3 * 256 + 232 = 1000.
            Command(1) = Fix(Val(txtBoxGammaArray(GammaIndex).Text) Mod 256)
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            GammaIndex = GammaIndex + 1

            Command(0) = &H77
            SerialPort1.Write(Command, 0, 1)
            Application.DoEvents()
            Thread.Sleep(60)

        Next

        Thread.Sleep(100)
        Application.DoEvents()

        'Date -----------------------------
        'MONTH
        Command(0) = &H48    'Select Address to be written
        Command(1) = &H88
        SerialPort1.Write(Command, 0, 2)
        Application.DoEvents()
        Thread.Sleep(60)

        Command(0) = &H4A    'Select Data to be written
        ' The month is sent as its number: December is 12.
        Command(1) = Month(Today)
        SerialPort1.Write(Command, 0, 2)
        Thread.Sleep(60)
        Application.DoEvents()

        Command(0) = &H77
        SerialPort1.Write(Command, 0, 1)
        Application.DoEvents()
        Thread.Sleep(60)

        'DAY
        Command(0) = &H48    'Select Address to be written
        Command(1) = &H89
        SerialPort1.Write(Command, 0, 2)
        Thread.Sleep(60)
        Application.DoEvents()

        Command(0) = &H4A    'Select Data to be written
        Command(1) = Microsoft.VisualBasic.Day(Today)
        SerialPort1.Write(Command, 0, 2)
        Thread.Sleep(60)
        Application.DoEvents()

        Command(0) = &H77
        SerialPort1.Write(Command, 0, 1)
        Application.DoEvents()
        Thread.Sleep(60)

        'YEAR 20
        Command(0) = &H48    'Select Address to be written
        Command(1) = &H8A
        SerialPort1.Write(Command, 0, 2)
        Thread.Sleep(60)
        Application.DoEvents()

        Command(0) = &H4A    'Select Data to be written
        Command(1) = CInt(Microsoft.VisualBasic.Left(CStr(Microsoft.VisualBasic.Year(Today)), 2))
        SerialPort1.Write(Command, 0, 2)
        Thread.Sleep(60)
        Application.DoEvents()

        Command(0) = &H77
        SerialPort1.Write(Command, 0, 1)
        Application.DoEvents()
        Thread.Sleep(60)

        'YEAR,08
        Command(0) = &H48    'Select Address to be written
        Command(1) = &H8B
        SerialPort1.Write(Command, 0, 2)
        Thread.Sleep(60)
        Application.DoEvents()

        Command(0) = &H4A    'Select Data to be written
        Command(1) = CInt(Microsoft.VisualBasic.Right(CStr(Microsoft.VisualBasic.Year(Today)), 2))
        SerialPort1.Write(Command, 0, 2)
        Thread.Sleep(60)
        Application.DoEvents()

        Command(0) = &H77
        SerialPort1.Write(Command, 0, 1)
        Application.DoEvents()
        Thread.Sleep(60)

        EnableBtns()

    End Sub

    ''' <summary>
    ''' Same address layout as EEPROMWrite, with these differences: it sends &amp;H4F before
    ''' &amp;H4D, sends &amp;H65 once, ends every byte with &amp;H38, does not discard the port
    ''' buffers and does not check the serial number length: a shorter one is padded with spaces.
    ''' </summary>
    Private Sub EEPROMWriteFlex()
        Dim i As Byte
        Dim Command(9) As Byte
        Dim strData As String
        Dim GammaIndex As Byte

        'Open Serial Port
        If Not (SerialPort1.IsOpen = True) Then
            SerialPort1.Open()
        End If

        DisableBtns()

        txtNumSerial.Text = UCase(txtNumSerial.Text)
        txtNumLot.Text = UCase(txtNumLot.Text)
        txtNumWafer.Text = UCase(txtNumWafer.Text)

        Command(0) = &H4F  'CONST_AUTO_INCREMENT_ADDR
        SerialPort1.Write(Command, 0, 1)
        Application.DoEvents()
        Thread.Sleep(60)

        Command(0) = &H4D 'Set Step to Increment
        SerialPort1.Write(Command, 0, 1)
        Application.DoEvents()
        Thread.Sleep(60)

        'Select EEPROM Address
        txtSoftMesg.Text = "Reset Pointer " & vbCrLf

        Command(0) = &H65 'Select EEPROM Back Ground
        SerialPort1.Write(Command, 0, 1)
        Application.DoEvents()
        Thread.Sleep(60)

        txtSoftMesg.Text = txtSoftMesg.Text & "Select EEPROM Address " & vbCrLf

        'Complete EEPROM Info ************************************************************************
        'To be used with a brand new MGP to write initial settings
        txtSoftMesg.Text = txtSoftMesg.Text & "Writing Serial Number. " & vbCrLf

        'Serial Number =======================================================================
        For i = 0 To 4
            Command(0) = &H48    'Select Address to be written
            Command(1) = i
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(30)

            Command(0) = &H4A    'Select Data to be written
            Command(1) = Asc(Mid(txtNumSerial.Text, i + 1, 1) & " ")
            SerialPort1.Write(Command, 0, 2)
            Thread.Sleep(30)
            Application.DoEvents()

            Command(0) = &H38
            SerialPort1.Write(Command, 0, 1)
            Thread.Sleep(30)
            Application.DoEvents()
            ' Logs the data byte in decimal: serial character "A" logs 65.
            strData = CStr(Command(1)) & vbCrLf
            txtSoftMesg.Text = txtSoftMesg.Text & strData
        Next

        txtSoftMesg.Text = txtSoftMesg.Text & "Writing Registers. " & vbCrLf
        'Registers Values ===================================================================
        For i = 5 To 28 'Cycle from 5 to 29 ( 0 to 5 Serial #,  6 Start EEPROM + Registers size(23) 29 to 35 LOT # 35 to 38 Wafer #)
            Command(0) = &H48    'Select Address to be written
            Command(1) = i
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H4A    'Select Data to be written
            Command(1) = Hex2Dec(txtBoxArray(i - 5).Text)
            SerialPort1.Write(Command, 0, 2)
            Thread.Sleep(60)
            Application.DoEvents()

            Command(0) = &H38
            SerialPort1.Write(Command, 0, 1)
            Thread.Sleep(60)
            Application.DoEvents()
            strData = CStr(Command(1)) & vbCrLf
            txtSoftMesg.Text = txtSoftMesg.Text & strData
        Next

        txtSoftMesg.Text = txtSoftMesg.Text & "Writing LOT Number. " & vbCrLf

        'LOT Number ======================================================================
        For i = 29 To 34 'Cycle from 29 to 35 ( 0 to 5 Serial # 6 Start EEPROM)
            Command(0) = &H48    'Select Address to be written
            Command(1) = i
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H4A    'Select Data to be written
            Command(1) = Asc(Mid(txtNumLot.Text, i - 28, 1) & " ")
            SerialPort1.Write(Command, 0, 2)
            Thread.Sleep(60)
            Application.DoEvents()

            Command(0) = &H38
            SerialPort1.Write(Command, 0, 1)
            Thread.Sleep(60)
            Application.DoEvents()
        Next

        txtSoftMesg.Text = txtSoftMesg.Text & "Writing Wafer Number. " & vbCrLf

        'Wafer Number ======================================================================
        For i = 35 To 38
            Command(0) = &H48    'Select Address to be written
            Command(1) = i
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H4A    'Select Data to be written
            Command(1) = Asc(Mid(txtNumWafer.Text, i - 34, 1) & " ")
            SerialPort1.Write(Command, 0, 2)
            Thread.Sleep(60)
            Application.DoEvents()

            Command(0) = &H38
            SerialPort1.Write(Command, 0, 1)
            Thread.Sleep(60)
            Application.DoEvents()
        Next

        'VGN A Values
        txtSoftMesg.Text = txtSoftMesg.Text & "Writing VGN Values. A" & vbCrLf

        For i = 86 To 100
            Command(0) = &H48    'Select Address to be written
            Command(1) = i
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H4A    'Select Data to be written
            Command(1) = Hex2Dec(txtBoxFPGAArray(i Mod 6).Text)
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H38
            SerialPort1.Write(Command, 0, 1)
            Application.DoEvents()
            Thread.Sleep(60)
        Next

        'VGN B Values
        txtSoftMesg.Text = txtSoftMesg.Text & "Writing VGN Values. B" & vbCrLf

        For i = 101 To 116
            Command(0) = &H48    'Select Address to be written
            Command(1) = i
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H4A    'Select Data to be written
            Command(1) = Hex2Dec(txtBoxFPGAArray(i Mod 6).Text)
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H38
            SerialPort1.Write(Command, 0, 1)
            Application.DoEvents()
            Thread.Sleep(60)
        Next

        txtSoftMesg.Text = txtSoftMesg.Text & "Writing GAMMA Values. " & vbCrLf

        'GAMMA Values
        GammaIndex = 0
        For i = 117 To 134 Step 2

            Command(0) = &H48    'Select Address to be written
            Command(1) = i
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H4A    'Select Data to be written
            Command(1) = Fix(Val(txtBoxGammaArray(GammaIndex).Text) / 256)
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            Command(0) = &H38
            SerialPort1.Write(Command, 0, 1)
            Application.DoEvents()
            Thread.Sleep(60)



            Command(0) = &H48    'Select Address to be written
            Command(1) = i + 1
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(10)

            Command(0) = &H4A    'Select Data to be written
            Command(1) = Fix(Val(txtBoxGammaArray(GammaIndex).Text) Mod 256)
            SerialPort1.Write(Command, 0, 2)
            Application.DoEvents()
            Thread.Sleep(60)

            GammaIndex = GammaIndex + 1

            Command(0) = &H38
            SerialPort1.Write(Command, 0, 1)
            Application.DoEvents()
            Thread.Sleep(60)
        Next

        Thread.Sleep(100)
        Application.DoEvents()

        'Date -----------------------------
        'MONTH
        Command(0) = &H48    'Select Address to be written
        Command(1) = &H88
        SerialPort1.Write(Command, 0, 2)
        Application.DoEvents()
        Thread.Sleep(60)

        Command(0) = &H4A    'Select Data to be written
        Command(1) = Month(Today)
        SerialPort1.Write(Command, 0, 2)
        Thread.Sleep(60)
        Application.DoEvents()

        Command(0) = &H38
        SerialPort1.Write(Command, 0, 1)
        Application.DoEvents()
        Thread.Sleep(60)

        'DAY
        Command(0) = &H48    'Select Address to be written
        Command(1) = &H89
        SerialPort1.Write(Command, 0, 2)
        Thread.Sleep(60)
        Application.DoEvents()

        Command(0) = &H4A    'Select Data to be written
        Command(1) = Microsoft.VisualBasic.Day(Today)
        SerialPort1.Write(Command, 0, 2)
        Thread.Sleep(60)
        Application.DoEvents()

        Command(0) = &H38
        SerialPort1.Write(Command, 0, 1)
        Application.DoEvents()
        Thread.Sleep(60)

        'YEAR 20
        Command(0) = &H48    'Select Address to be written
        Command(1) = &H8A
        SerialPort1.Write(Command, 0, 2)
        Thread.Sleep(60)
        Application.DoEvents()

        Command(0) = &H4A    'Select Data to be written
        Command(1) = CInt(Microsoft.VisualBasic.Left(CStr(Microsoft.VisualBasic.Year(Today)), 2))
        SerialPort1.Write(Command, 0, 2)
        Thread.Sleep(60)
        Application.DoEvents()

        Command(0) = &H38
        SerialPort1.Write(Command, 0, 1)
        Application.DoEvents()
        Thread.Sleep(60)

        'YEAR,08
        Command(0) = &H48    'Select Address to be written
        Command(1) = &H8B
        SerialPort1.Write(Command, 0, 2)
        Thread.Sleep(60)
        Application.DoEvents()

        Command(0) = &H4A    'Select Data to be written
        Command(1) = CInt(Microsoft.VisualBasic.Right(CStr(Microsoft.VisualBasic.Year(Today)), 2))
        SerialPort1.Write(Command, 0, 2)
        Thread.Sleep(60)
        Application.DoEvents()

        Command(0) = &H38
        SerialPort1.Write(Command, 0, 1)
        Application.DoEvents()
        Thread.Sleep(60)

        EnableBtns()

    End Sub

    ''' <summary>
    ''' Reads registers 0 to DUTRegistersCount into txtBoxArray, stopping with a message when boxes
    ''' 0, 1 and 2 all read "FF".
    ''' </summary>
    Private Sub btnReadRegisters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadRegisters.Click

        Dim int_Counter As Integer

        ' Checked before DisableBtns, so an early exit leaves the buttons as they were.
        If Not IsProductSelected() Then Exit Sub

        DisableBtns()

        'Reset Message
        txtBoxArray(0).Text = ""

        'Open Serial Port
        If Not (SerialPort1.IsOpen = True) Then
            SerialPort1.Open()
        End If

        ' DUTRegistersCount is the last index, not a count: the loop makes DUTRegistersCount + 1
        ' reads, and txtBoxArray needs that many boxes.
        For int_Counter = 0 To DUTRegistersCount
            'The first time to reset the pointer
            If int_Counter = 0 Then txtBoxArray(int_Counter).Text = ReadRegisterSXGA(int_Counter)
            txtBoxArray(int_Counter).Text = ReadRegisterSXGA(int_Counter)
            Call txtBoxChangeBackColor(int_Counter)

            'Check for Errors
            'If FF In three registers... Serial COMM ERROR ========
            If txtBoxArray(0).Text = "FF" And txtBoxArray(1).Text = "FF" And txtBoxArray(2).Text = "FF" Then
                MessageBox.Show("Serial communication or device Issue, Confirm a good device is plugged in, then Check cables")
                EnableBtns()
                ' The remaining boxes keep their previous values, and btnReadBRT_Click is not
                ' called.
                Exit Sub
            End If

            Thread.Sleep(1)
            Application.DoEvents()
        Next int_Counter

        ' Passes Nothing for sender and e, so that handler must not use them.
        btnReadBRT_Click(Nothing, Nothing)

        EnableBtns()

    End Sub

    ''' <summary>
    ''' Writes the text of each box in txtBoxArray, parsed as hex, to registers 0 to
    ''' DUTRegistersCount in order.
    ''' </summary>
    Private Sub btnWriteRegisters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWriteRegisters.Click

        Dim int_Counter As Integer
        Dim Value(DUTRegistersCount) As String

        ' Checked before DisableBtns, so an early exit leaves the buttons as they were.
        If Not IsProductSelected() Then Exit Sub

        DisableBtns()

        'Open Serial Port
        If Not (SerialPort1.IsOpen = True) Then
            SerialPort1.Open()
        End If
        ' Only the output buffer is cleared. Bytes already received stay in the input buffer.
        SerialPort1.DiscardOutBuffer()

        'Write VGN and Registers
        For int_Counter = 0 To DUTRegistersCount

            ' The box is uppercased before conversion, so it shows the text that Hex2Dec received.
            txtBoxArray(int_Counter).Text = UCase(txtBoxArray(int_Counter).Text)
            Value(int_Counter) = WriteRegisterSXGA(int_Counter, Hex2Dec(txtBoxArray(int_Counter).Text))
            txtBoxChangeBackColor(int_Counter)

            Thread.Sleep(10)
            Application.DoEvents()
        Next int_Counter

        EnableBtns()

    End Sub

End Class
