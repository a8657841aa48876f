' Reads and writes device registers, gamma values and EEPROM over SerialPort1, and programs an
' EEPROM block from the form's text boxes. Each framed helper claims the shared
' SerialTransmissionFlag and sets ExpectedByteCount. It then sends a nine-byte frame, clears
' RxString and _100msCounter, and loops on DoEvents until RxString holds "0A 0D" or the counter
' passes its limit, then slices the answer out of fixed character offsets. A function called while
' the flag is set returns "" at once, and on timeout it returns the text of
' CheckSerialResponseTime, which also releases the flag. btnEEPROMWrite_Click instead streams
' short commands paced only by sleeps and reads no reply, while Button2_Click repeats a read,
' write-back and gamma-read cycle for as long as TestTheI2C stays True.
Option Explicit On

Imports System.IO.Ports
Imports System.Threading

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the identity and calibration block to the EEPROM one byte at a time. For each address
    ''' it sends &amp;H48 with the address, &amp;H4A with the byte, then a one-byte closing command,
    ''' sleeping and pumping events between sends. No reply is read, so the sleeps alone pace the
    ''' device. The addresses covered are 0 to 38, 86 to 134 and 136 to 139, and each byte sent is
    ''' also appended to txtSoftMesg.
    ''' </summary>
    Private Sub btnEEPROMWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEEPROMWrite.Click
        Dim EEPROMAddress As Byte
        Dim GammaIndex As Byte
        ' Only the first one or two bytes of Buffer are ever sent; each command overwrites them.
        Dim Buffer(9) As Byte

        If SerialPort1.IsOpen = False Then
            SerialPort1.Open()
        End If

        ' Clearing both buffers drops bytes left over from earlier exchanges before the sequence
        ' starts.
        SerialPort1.DiscardInBuffer()
        SerialPort1.DiscardOutBuffer()
        ' DisableBtns is paired with EnableBtns on both exits of this handler, the early one after
        ' the length check and the normal one at the end.
        DisableBtns()
        GammaIndex = 0

        ' Upper-casing here means the serial, lot and wafer characters are sent as capitals, and a
        ' lot typed as "l7pa3" still matches the "L" test further down.
        txtNumSerial.Text = UCase(txtNumSerial.Text)
        txtNumLot.Text = UCase(txtNumLot.Text)
        txtNumWafer.Text = UCase(txtNumWafer.Text)

        txtSoftMesg.Text = txtSoftMesg.Text & "Select EEPROM Address " & vbCrLf

        ' The pair of one-byte commands is sent twice, carrying no address or value, before the
        ' serial number is checked.
        For EEPROMAddress = 0 To 1
            Buffer(0) = &H65
            SerialPort1.Write(Buffer, 0, 1)
            System.Windows.Forms.Application.DoEvents()
            Buffer(0) = &H4D
            SerialPort1.Write(Buffer, 0, 1)
            System.Windows.Forms.Application.DoEvents()
        Next

        ' A serial text of any length other than five stops here, after the pair of commands but
        ' before any address is written; txtSoftMesg is replaced rather than appended to.
        If txtNumSerial.TextLength <> 5 Then
            txtSoftMesg.Text = "Serial Number NOT 5 characters long. " & vbCrLf
            EnableBtns()
            Exit Sub
        End If

        'Write the 5 bytes of Serial
        For EEPROMAddress = 0 To 4
            ' Serial characters go to addresses 0 to 4, character n+1 to address n, with 10 ms
            ' pauses where the later blocks use 60 ms.
            Buffer(0) = &H48
            Buffer(1) = EEPROMAddress
            SerialPort1.Write(Buffer, 0, 2)
            System.Threading.Thread.Sleep(10)
            System.Windows.Forms.Application.DoEvents()
            Buffer(0) = &H4A
            ' For a serial of "A12B9", address 0 gets Asc("A") = 65 and address 4 gets Asc("9") =
            ' 57.
            Buffer(1) = Asc(Mid$(txtNumSerial.Text, EEPROMAddress + 1, 1))
            SerialPort1.Write(Buffer, 0, 2)
            System.Threading.Thread.Sleep(10)
            System.Windows.Forms.Application.DoEvents()
            ' Chr turns the byte back into its character for the log.
            txtSoftMesg.Text = txtSoftMesg.Text & Chr(Buffer(1)) & ",  " & vbCrLf
            Buffer(0) = &H77
            SerialPort1.Write(Buffer, 0, 1)
            System.Threading.Thread.Sleep(10)
            System.Windows.Forms.Application.DoEvents()

        Next

        'Write the Lookup Table 0r 28 Bytes
        For EEPROMAddress = 5 To 28
            ' Addresses 5 to 28 are 24 bytes taken from txtBoxArray(0) to txtBoxArray(23) by the
            ' offset EEPROMAddress - 5. Each box's text is converted by Hex2Dec, and the result
            ' must be 0 to 255 to fit Buffer's Byte.
            Buffer(0) = &H48
            Buffer(1) = EEPROMAddress
            SerialPort1.Write(Buffer, 0, 2)
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(60)
            Buffer(0) = &H4A
            Buffer(1) = Hex2Dec(txtBoxArray(EEPROMAddress - 5).Text)
            SerialPort1.Write(Buffer, 0, 2)
            System.Threading.Thread.Sleep(60)
            System.Windows.Forms.Application.DoEvents()
            Buffer(0) = &H77
            SerialPort1.Write(Buffer, 0, 1)
            System.Threading.Thread.Sleep(60)
            System.Windows.Forms.Application.DoEvents()
            ' These lines log the byte as a number, not as a character.
            txtSoftMesg.Text = txtSoftMesg.Text & Buffer(1) & ",  " & vbCrLf
        Next

        'Write the Lot Number ( L7PA3 / LYF32
        For EEPROMAddress = 29 To 34
            ' Addresses 29 to 34 hold six lot characters. This block closes each byte with &H57
            ' instead of the &H77 used for serial and table bytes, and the wafer and 86 to 100
            ' blocks do the same.
            Buffer(0) = &H48
            Buffer(1) = EEPROMAddress
            SerialPort1.Write(Buffer, 0, 2)
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(60)
            Buffer(0) = &H4A
            ' A lot number starting with "L" is written from its third character (29 - 26 = 3) to
            ' its eighth; any other is written from its first to its sixth. Characters past the
            ' end of the text are written as spaces.
            If Mid$(txtNumLot.Text, 1, 1) = "L" Then
                ' For a lot text "L7PA3", address 29 gets "P", 30 gets "A", 31 gets "3", and 32 to
                ' 34 get spaces. For "ABC123", addresses 29 to 34 get "A" through "3".
                Buffer(1) = Asc(Mid$(txtNumLot.Text, EEPROMAddress - 26, 1) & " ")
            Else
                Buffer(1) = Asc(Mid$(txtNumLot.Text, EEPROMAddress - 28, 1) & " ")
            End If
            SerialPort1.Write(Buffer, 0, 2)
            System.Threading.Thread.Sleep(60)
            System.Windows.Forms.Application.DoEvents()
            Buffer(0) = &H57
            SerialPort1.Write(Buffer, 0, 1)
            System.Threading.Thread.Sleep(60)
            System.Windows.Forms.Application.DoEvents()
            txtSoftMesg.Text = txtSoftMesg.Text & Chr(Buffer(1)) & ",  " & vbCrLf

        Next

        'Write the Wafer Number ( 26, 25, 20, 19 , A
        For EEPROMAddress = 35 To 38
            ' Addresses 35 to 38 hold the wafer characters, so a wafer text "26" gives "2", "6"
            ' and two spaces.
            Buffer(0) = &H48
            Buffer(1) = EEPROMAddress
            SerialPort1.Write(Buffer, 0, 2)
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(60)
            Buffer(0) = &H4A
            ' Addresses 35 to 38 take characters 1 to 4; a shorter wafer text is padded with
            ' spaces.
            Buffer(1) = Asc(Mid$(txtNumWafer.Text, EEPROMAddress - 34, 1) & " ")
            SerialPort1.Write(Buffer, 0, 2)
            System.Threading.Thread.Sleep(60)
            System.Windows.Forms.Application.DoEvents()
            Buffer(0) = &H57
            SerialPort1.Write(Buffer, 0, 1)
            System.Threading.Thread.Sleep(60)
            System.Windows.Forms.Application.DoEvents()
            txtSoftMesg.Text = txtSoftMesg.Text & Chr(Buffer(1)) & ",  " & vbCrLf
        Next

        For EEPROMAddress = 86 To 100
            ' Addresses 86 to 100 pick txtBoxFPGAArray entries by EEPROMAddress Mod 6, so the six
            ' boxes repeat in turn. Address 86 reads box 2, 90 reads box 0, 95 reads box 5 and 100
            ' reads box 4.
            Buffer(0) = &H48
            Buffer(1) = EEPROMAddress
            SerialPort1.Write(Buffer, 0, 2)
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(60)
            Buffer(0) = &H4A
            Buffer(1) = Hex2Dec(txtBoxFPGAArray(EEPROMAddress Mod 6).Text)
            SerialPort1.Write(Buffer, 0, 2)
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(60)
            Buffer(0) = &H57
            SerialPort1.Write(Buffer, 0, 1)
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(60)
            txtSoftMesg.Text = txtSoftMesg.Text & Buffer(1) & ",  " & vbCrLf
        Next

        For EEPROMAddress = 101 To 116
            ' Addresses 101 to 116 continue the same Mod 6 cycle but close with &H77: 101 reads
            ' box 5, 102 reads box 0 and 116 reads box 2.
            Buffer(0) = &H48
            Buffer(1) = EEPROMAddress
            SerialPort1.Write(Buffer, 0, 2)
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(60)
            Buffer(0) = &H4A
            Buffer(1) = Hex2Dec(txtBoxFPGAArray(EEPROMAddress Mod 6).Text)
            SerialPort1.Write(Buffer, 0, 2)
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(60)
            Buffer(0) = &H77
            SerialPort1.Write(Buffer, 0, 1)
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(60)
            txtSoftMesg.Text = txtSoftMesg.Text & Buffer(1) & ",  " & vbCrLf
        Next

        GammaIndex = 0
        ' This runs nine passes, from 117 to 133, with GammaIndex going 0 to 8 over the nine
        ' gamma boxes. Each value takes two addresses: the high byte at EEPROMAddress, the low
        ' byte at the next.
        For EEPROMAddress = 117 To 134 Step 2
            Buffer(0) = &H48
            Buffer(1) = EEPROMAddress
            SerialPort1.Write(Buffer, 0, 2)
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(60)
            Buffer(0) = &H4A
            ' High byte: a gamma text of "1000" gives Fix(1000 / 256) = 3. A value of 65536 or
            ' more gives a high byte above 255, which Buffer cannot hold.
            Buffer(1) = Fix(Val(txtBoxGammaArray(GammaIndex).Text) / 256)
            SerialPort1.Write(Buffer, 0, 2)
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(60)
            ' The high byte is logged before its closing command, the low byte after its own.
            txtSoftMesg.Text = txtSoftMesg.Text & Buffer(1) & ",  " & vbCrLf


            Buffer(0) = &H77
            SerialPort1.Write(Buffer, 0, 1)
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(60)

            Buffer(0) = &H48
            Buffer(1) = EEPROMAddress + 1
            SerialPort1.Write(Buffer, 0, 2)
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(10)
            Buffer(0) = &H4A
            ' Mod on the Double keeps any fraction, so "1000.7" gives 232.7 and Fix makes it 232;
            ' a whole 1000 gives 232 as well.
            Buffer(1) = Fix(Val(txtBoxGammaArray(GammaIndex).Text) Mod 256)
            SerialPort1.Write(Buffer, 0, 2)
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(60)
            ' GammaIndex advances once per pass, only after both the high and low byte have read
            ' the same box.
            GammaIndex = GammaIndex + 1

            Buffer(0) = &H77
            SerialPort1.Write(Buffer, 0, 1)
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(60)
            txtSoftMesg.Text = txtSoftMesg.Text & Buffer(1) & ",  " & vbCrLf
        Next

        ' A longer pause comes before the date bytes at addresses 136 to 139; the gamma pairs end
        ' at address 134 and address 135 is not written.
        System.Threading.Thread.Sleep(100)
        System.Windows.Forms.Application.DoEvents()

        Buffer(0) = &H48
        Buffer(1) = 136
        SerialPort1.Write(Buffer, 0, 2)
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(60)
        Buffer(0) = &H4A
        ' The date is stored as numbers: month, day, then the year's first and last two digits.
        Buffer(1) = DateAndTime.Month(Today)
        SerialPort1.Write(Buffer, 0, 2)
        System.Threading.Thread.Sleep(60)
        System.Windows.Forms.Application.DoEvents()
        txtSoftMesg.Text = txtSoftMesg.Text & Buffer(1) & ",  " & vbCrLf


        Buffer(0) = &H77
        SerialPort1.Write(Buffer, 0, 1)
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(60)

        Buffer(0) = &H48
        Buffer(1) = 137
        SerialPort1.Write(Buffer, 0, 2)
        System.Threading.Thread.Sleep(60)
        System.Windows.Forms.Application.DoEvents()
        Buffer(0) = &H4A
        Buffer(1) = DateAndTime.Day(Today)
        SerialPort1.Write(Buffer, 0, 2)
        System.Threading.Thread.Sleep(60)
        System.Windows.Forms.Application.DoEvents()
        txtSoftMesg.Text = txtSoftMesg.Text & Buffer(1) & ",  " & vbCrLf

        Buffer(0) = &H77
        SerialPort1.Write(Buffer, 0, 1)
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(60)

        Buffer(0) = &H48
        Buffer(1) = 138
        SerialPort1.Write(Buffer, 0, 2)
        System.Threading.Thread.Sleep(60)
        System.Windows.Forms.Application.DoEvents()
        Buffer(0) = &H4A
        ' Left and Right each take two digits of the year's text: 2008 is stored as 20 and 8.
        Buffer(1) = CInt(Strings.Left(DateAndTime.Year(Today), 2))
        SerialPort1.Write(Buffer, 0, 2)
        System.Threading.Thread.Sleep(60)
        System.Windows.Forms.Application.DoEvents()
        txtSoftMesg.Text = txtSoftMesg.Text & Buffer(1) & ",  " & vbCrLf


        Buffer(0) = &H77
        SerialPort1.Write(Buffer, 0, 1)
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(60)

        Buffer(0) = &H48
        Buffer(1) = 139
        SerialPort1.Write(Buffer, 0, 2)
        System.Threading.Thread.Sleep(60)
        System.Windows.Forms.Application.DoEvents()
        Buffer(0) = &H4A
        Buffer(1) = CInt(Strings.Right(DateAndTime.Year(Today), 2))
        SerialPort1.Write(Buffer, 0, 2)
        System.Threading.Thread.Sleep(60)
        System.Windows.Forms.Application.DoEvents()
        txtSoftMesg.Text = txtSoftMesg.Text & Buffer(1) & ",  " & vbCrLf


        Buffer(0) = &H77
        SerialPort1.Write(Buffer, 0, 1)
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(60)
        System.Windows.Forms.Application.DoEvents()


        ' Reached only when every block has been sent; the length check above has its own
        ' EnableBtns.
        EnableBtns()
    End Sub

    ''' <summary>
    ''' Turns a wait that ended on _100msCounter into result text and releases
    ''' SerialTransmissionFlag in both branches. Every caller in this class invokes it only after
    ''' the counter has passed 2 (or 20), so from them it returns "FF"; "00" comes only when the
    ''' counter is 2 or less.
    ''' </summary>
    Private Function CheckSerialResponseTime() As String
        If _100msCounter > 2 Then
            SerialTransmissionFlag = False
            CheckSerialResponseTime = "FF"
        Else
            SerialTransmissionFlag = False
            CheckSerialResponseTime = "00"
        End If
    End Function

    ''' <summary>
    ''' Toggles TestTheI2C and runs a cycle that repeats while it stays True. Each pass reads
    ''' registers 0 to 47 into txtBoxArray, runs btnReadBRT_Click and writes every box back. It then
    ''' reads the nine gamma values, sends a two-byte command and waits for its reply, showing the
    ''' pass count. When the toggle leaves TestTheI2C False, one pass still runs before Loop Until
    ''' ends it.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim index As Integer
        Dim counter As Integer

        ' counter counts completed passes and is shown in txtSoftMesg at the end of each one.
        counter = 0

        If TestTheI2C = False Then
            TestTheI2C = True
        Else
            TestTheI2C = False
        End If

        ' Because the loop pumps events, a second click on Button2 can run this handler inside the
        ' running one. That inner run flips TestTheI2C to False and makes its own single pass, and
        ' on return the outer Loop Until ends.
        EnableBtns()

        Do  'This do loop was added to try to figure out Value 1 or false intermittent failures

            ' Each early Exit Sub leaves TestTheI2C as it is, so after an exit while it is True
            ' the next click turns it False and makes a single pass.
            If IsProductSelected() = False Then
                Exit Sub
            End If

            txtBoxArray(0).Text = ""

            If SerialPort1.IsOpen = False Then
                SerialPort1.Open()
            End If

            For index = 0 To 47
                ' Register 0 is read twice and the first answer is overwritten; every other index
                ' is read once.
                If index = 0 Then
                    txtBoxArray(index).Text = ReadRegisterSXGA(index)
                End If
                txtBoxArray(index).Text = ReadRegisterSXGA(index)
                txtBoxChangeBackColor(index)

                ' Tested after each read. On the first index, boxes 1 and 2 still hold whatever
                ' they showed before this pass.
                If txtBoxArray(0).Text = "FF" And txtBoxArray(1).Text = "FF" And txtBoxArray(2).Text = "FF" Then
                    MessageBox.Show("Serial communication or device Issue, Confirm a good device is plugged in, then Check cables")
                    EnableBtns()
                    Exit Sub
                End If
                Thread.Sleep(1)
                System.Windows.Forms.Application.DoEvents()
            Next
            ' Called directly with Nothing for both sender and event args.
            btnReadBRT_Click(Nothing, Nothing)

            If IsProductSelected() = False Then
                Exit Sub
            End If

            ' Indexes 0 to 47 are filled with each write's reply text, so DUTRegistersCount must
            ' be at least 47.
            Dim ReadInValue(DUTRegistersCount) As String

            If SerialPort1.IsOpen = False Then
                SerialPort1.Open()
            End If
            ' Only the output buffer is cleared here; input still waiting is left in place.
            SerialPort1.DiscardOutBuffer()

            For index = 0 To 47
                txtBoxArray(index).Text = UCase(txtBoxArray(index).Text)
                ' Each box is upper-cased, converted by Hex2Dec and written back to the register
                ' of the same index, then its back colour is refreshed.
                ReadInValue(index) = WriteRegisterSXGA(index, Hex2Dec(txtBoxArray(index).Text))
                txtBoxChangeBackColor(index)
                Thread.Sleep(10)
                System.Windows.Forms.Application.DoEvents()
            Next

            For index = 0 To 8
                ' As in the first read loop, register 0 is read once more before gamma index 0,
                ' and that answer is not kept.
                If index = 0 Then
                    ReadRegisterSXGA(index)
                End If
                txtBoxGammaArray(index).Text = ReadGammaRegisterSXGA(index)
                Thread.Sleep(1)
                System.Windows.Forms.Application.DoEvents()
            Next

            ' If SerialTransmissionFlag is still set here, the whole handler ends, repeat loop
            ' included.
            If SerialTransmissionFlag Then
                Exit Sub
            End If

            If IsProductSelected() = False Then
                Exit Sub
            End If

            ' This closing request claims the flag directly rather than through a helper. It sends
            ' &H55 and the value of linear, expects one byte, and waits until RxString holds "0A
            ' 0D" or _100msCounter passes 22. Both endings continue the same way and the reply is
            ' not examined.
            SerialTransmissionFlag = True
            ExpectedByteCount = 1
            If SerialPort1.IsOpen = False Then
                SerialPort1.Open()
            End If
            Dim Buffer1(9) As Byte
            Buffer1(0) = &H55
            Buffer1(1) = linear
            SerialPort1.Write(Buffer1, 0, 2)
            System.Windows.Forms.Application.DoEvents()

            RxString = ""
            _100msCounter = 0

            Do Until (RxString.Contains("0A 0D"))
                System.Windows.Forms.Application.DoEvents()
                If _100msCounter > 22 Then
                    Exit Do
                End If
            Loop

            ' Released on both the reply path and the timeout path.
            SerialTransmissionFlag = False
            counter = counter + 1
            ' Replaces the log text on each pass, so only the latest count shows.
            txtSoftMesg.Text = "COUNT  = " & counter.ToString() & vbCrLf
            EnableBtns()

        Loop Until (TestTheI2C = False)

    End Sub

    ''' <summary>
    ''' Sends a nine-byte read frame made of three leading bytes, RegAddr, two zero bytes, a fixed
    ''' byte, then &amp;HA and &amp;HD. It returns the two reply characters at offsets 6 and 7 of
    ''' RxString, the third group when the text is laid out like "0A 0D". It returns "" when busy or
    ''' when RegAddr is outside 0 to 255, the range Buffer's Byte can hold.
    ''' </summary>
    Private Function ReadRegister(ByVal RegAddr As Integer) As String
        'Read Value From SXGA Graphic chip Via USB serial Port
        Dim ReadInString() As Char

        If SerialTransmissionFlag Then
            ReadRegister = ""
            Exit Function
        End If
        If RegAddr > 255 Or RegAddr < 0 Then
            ReadRegister = ""
            Exit Function
        End If
        ' The flag is claimed before the port is opened, and both the reply path and the timeout
        ' path release it.
        SerialTransmissionFlag = True
        If SerialPort1.IsOpen = False Then
            SerialPort1.Open()
        End If
        ExpectedByteCount = 7

        Dim Buffer(9) As Byte
        Buffer(0) = &H43
        Buffer(1) = &H52
        Buffer(2) = &H30
        Buffer(3) = RegAddr
        Buffer(4) = &H0
        Buffer(5) = &H0
        Buffer(6) = &H49
        Buffer(7) = &HA
        Buffer(8) = &HD
        SerialPort1.Write(Buffer, 0, 9)
        System.Windows.Forms.Application.DoEvents()

        ' Both are reset before the wait so that earlier text and elapsed count cannot end it.
        RxString = ""
        _100msCounter = 0

        Do Until (RxString.Contains("0A 0D"))
            System.Windows.Forms.Application.DoEvents()

            If _100msCounter > 2 Then
                ReadRegister = CheckSerialResponseTime()
                Exit Function
            End If

        Loop



        ' RxString must reach at least eight characters for this slice; the "0A 0D" marker alone
        ' is five.
        ReadInString = RxString.ToCharArray(6, 2)
        ReadRegister = New String(ReadInString)
        SerialTransmissionFlag = False

    End Function

    ''' <summary>
    ''' Same exchange, checks and result offsets as ReadRegister; the frame differs only in
    ''' Buffer(2) and Buffer(6).
    ''' </summary>
    Private Function ReadRegisterXGA(ByVal RegAddr As Integer) As String
        'Read Value From SXGA Graphic chip Via USB serial Port
        Dim ReadInString() As Char

        If SerialTransmissionFlag Then
            ReadRegisterXGA = ""
            Exit Function
        End If
        If RegAddr > 255 Or RegAddr < 0 Then
            ReadRegisterXGA = ""
            Exit Function
        End If
        SerialTransmissionFlag = True
        If SerialPort1.IsOpen = False Then
            SerialPort1.Open()
        End If
        ExpectedByteCount = 7
        Dim Buffer(9) As Byte
        Buffer(0) = &H43
        Buffer(1) = &H52
        Buffer(2) = &H31
        Buffer(3) = RegAddr
        Buffer(4) = &H0
        Buffer(5) = &H0
        Buffer(6) = &H53
        Buffer(7) = &HA
        Buffer(8) = &HD
        SerialPort1.Write(Buffer, 0, 9)
        System.Windows.Forms.Application.DoEvents()
        RxString = ""
        _100msCounter = 0

        Do Until (RxString.Contains("0A 0D"))
            System.Windows.Forms.Application.DoEvents()

            If _100msCounter > 2 Then
                ReadRegisterXGA = CheckSerialResponseTime()
                Exit Function
            End If

        Loop


        ReadInString = RxString.ToCharArray(6, 2)
        ReadRegisterXGA = New String(ReadInString)
        SerialTransmissionFlag = False

    End Function

    ''' <summary>
    ''' Same checks, wait and result offsets as ReadRegister, with different leading bytes and a
    ''' zero in Buffer(6).
    ''' </summary>
    Private Function ReadFPGARegister(ByVal RegAddr As Integer) As String
        'Read Value From SXGA Graphic chip Via USB serial Port
        Dim ReadInString() As Char
        Dim Buffer(9) As Byte
        If SerialTransmissionFlag Then
            ReadFPGARegister = ""
            Exit Function
        End If
        If RegAddr > 255 Or RegAddr < 0 Then
            ReadFPGARegister = ""
            Exit Function
        End If
        SerialTransmissionFlag = True
        ExpectedByteCount = 7
        If SerialPort1.IsOpen = False Then
            SerialPort1.Open()
        End If
        Buffer(0) = &H43
        Buffer(1) = &H47
        Buffer(2) = &H46
        Buffer(3) = RegAddr
        Buffer(4) = &H0
        Buffer(5) = &H0
        Buffer(6) = &H0
        Buffer(7) = &HA
        Buffer(8) = &HD
        SerialPort1.Write(Buffer, 0, 9)
        System.Windows.Forms.Application.DoEvents()
        RxString = ""
        _100msCounter = 0

        Do Until (RxString.Contains("0A 0D"))
            System.Windows.Forms.Application.DoEvents()

            If _100msCounter > 2 Then
                ReadFPGARegister = CheckSerialResponseTime()
                Exit Function
            End If
        Loop

        ReadInString = RxString.ToCharArray(6, 2)
        ReadFPGARegister = New String(ReadInString)
        SerialTransmissionFlag = False

    End Function

    ''' <summary>
    ''' Reads a two-byte gamma value. The reply group at offsets 6 and 7 is the low part and the
    ''' group at 9 and 10 the high part, and the sum is returned as decimal text. That differs from
    ''' the two hex characters the other readers return. A busy flag or bad address gives "", and a
    ''' timeout gives "FF".
    ''' </summary>
    Private Function ReadGammaRegister(ByVal RegAddr As Integer) As String
        'Read Value From SXGA Graphic chip Via USB serial Port
        Dim ReadInString() As Char
        Dim ReadInString2() As Char

        If SerialTransmissionFlag Then
            ReadGammaRegister = ""
            Exit Function
        End If

        If RegAddr > 255 Or RegAddr < 0 Then
            ReadGammaRegister = ""
            Exit Function
        End If

        SerialTransmissionFlag = True

        ExpectedByteCount = 7


        If SerialPort1.IsOpen = False Then
            SerialPort1.Open()
        End If

        Dim Buffer(9) As Byte
        Buffer(0) = &H43
        Buffer(1) = &H4E
        Buffer(2) = &H4F
        Buffer(3) = RegAddr
        Buffer(4) = &H0
        Buffer(5) = &H0
        Buffer(6) = &H0
        Buffer(7) = &HA
        Buffer(8) = &HD
        SerialPort1.Write(Buffer, 0, 9)
        System.Windows.Forms.Application.DoEvents()

        RxString = ""
        _100msCounter = 0

        Do Until (RxString.Contains("0A 0D"))
            System.Windows.Forms.Application.DoEvents()

            If _100msCounter > 2 Then
                ReadGammaRegister = CheckSerialResponseTime()
                Exit Function
            End If

        Loop

        ReDim ReadInString2(1)
        ReadInString = RxString.ToCharArray(6, 2)
        ReadInString2 = RxString.ToCharArray(9, 2)
        ' Replies "E8" and "03" give 232 + 3 * 256 = 1000, returned as "1000".
        ReadGammaRegister = Hex2Dec(New String(ReadInString)) + (Hex2Dec(New String(ReadInString2)) * &H100)
        SerialTransmissionFlag = False

    End Function

    ''' <summary>
    ''' Requests the system gamma with a frame that carries no address, then shows the reply byte
    ''' divided by 100, so a reply of "DC" (220) displays 2.2. On timeout it frees the flag itself
    ''' and leaves txtSystemGamma unchanged; when busy it does nothing.
    ''' </summary>
    Private Sub ReadSystemGamma()
        If SerialTransmissionFlag Then
            Exit Sub
        End If
        SerialTransmissionFlag = True
        ExpectedByteCount = 7
        If SerialPort1.IsOpen = False Then
            SerialPort1.Open()
        End If
        Dim Buffer(9) As Byte

        Buffer(0) = &H43
        Buffer(1) = &H73
        Buffer(2) = &H4F
        Buffer(3) = &H0
        Buffer(4) = &H0
        Buffer(5) = &H0
        Buffer(6) = &H0
        Buffer(7) = &HA
        Buffer(8) = &HD
        SerialPort1.Write(Buffer, 0, 9)
        System.Windows.Forms.Application.DoEvents()

        RxString = ""
        _100msCounter = 0

        Do Until (RxString.Contains("0A 0D"))
            System.Windows.Forms.Application.DoEvents()

            If _100msCounter > 2 Then

                SerialTransmissionFlag = False
                Exit Sub
            End If
        Loop

        Dim ReadInString() As Char = RxString.ToCharArray(6, 2)

        txtSystemGamma.Text = Hex2Dec(New String(ReadInString)) / 100
        SerialTransmissionFlag = False

    End Sub

    ''' <summary>
    ''' Sends the gamma as a bare two-byte command (&amp;H6E and the value) and waits for no reply,
    ''' so the flag is released right after the write.
    ''' </summary>
    Private Sub WriteSystemGamma()

        Dim GammaValue As Integer

        If SerialTransmissionFlag Then
            Exit Sub
        End If
        SerialTransmissionFlag = True
        ExpectedByteCount = 7

        If SerialPort1.IsOpen = False Then
            SerialPort1.Open()
        End If

        ' The gamma is sent in hundredths, so 2.2 becomes 220. Buffer(1) is a Byte, so a text
        ' outside 0 to 2.55 is not sent.
        GammaValue = Val(txtSystemGamma.Text) * 100
        ' Val reads a non-numeric text as 0, so such text sends 0 rather than being turned away;
        ' 2.6 gives 260 and nothing is sent.
        If GammaValue > 255 Or GammaValue < 0 Then
            SerialTransmissionFlag = False
            Exit Sub
        End If
        Dim Buffer(2) As Byte
        Buffer(0) = &H6E
        Buffer(1) = GammaValue
        SerialPort1.Write(Buffer, 0, 2)
        System.Windows.Forms.Application.DoEvents()

        SerialTransmissionFlag = False

    End Sub


    ''' <summary>
    ''' Uses ReadRegisterXGA's Buffer(2) with ReadRegister's Buffer(6), and waits until
    ''' _100msCounter passes 20 instead of 2. There is no range check here, so callers must keep
    ''' RegAddr from 0 to 255 for it to fit Buffer(3).
    ''' </summary>
    Private Function ReadOLEDEEPROM(ByVal RegAddr As Integer) As String
        'Read Value on EEPROM Via USB serial Port
        Dim ReadInString() As Char

        If SerialTransmissionFlag Then
            ReadOLEDEEPROM = ""
            Exit Function
        End If
        SerialTransmissionFlag = True
        ExpectedByteCount = 7
        If SerialPort1.IsOpen = False Then
            SerialPort1.Open()
        End If
        Dim Buffer(9) As Byte
        Buffer(0) = &H43
        Buffer(1) = &H52
        Buffer(2) = &H31
        Buffer(3) = RegAddr
        Buffer(4) = &H0
        Buffer(5) = &H0
        Buffer(6) = &H49
        Buffer(7) = &HA
        Buffer(8) = &HD
        SerialPort1.Write(Buffer, 0, 9)
        System.Windows.Forms.Application.DoEvents()

        RxString = ""
        _100msCounter = 0

        Do Until (RxString.Contains("0A 0D"))
            System.Windows.Forms.Application.DoEvents()

            If _100msCounter > 20 Then
                ReadOLEDEEPROM = CheckSerialResponseTime()
                Exit Function
            End If

        Loop

        ReadInString = RxString.ToCharArray(6, 2)
        ReadOLEDEEPROM = New String(ReadInString)
        SerialTransmissionFlag = False

    End Function

    ''' <summary>
    ''' Sends a 16-bit address as two commands: &amp;H48 with RegAddr Mod 256, then &amp;H39 with
    ''' RegAddr \ 256, so address 300 goes out as 44 then 1. RegAddr must be 0 to 65535 for both
    ''' parts to fit a Byte. The port is not opened here, so SerialPort1 must already be open. The
    ''' answer is the first two characters of RxString rather than offsets 6 and 7.
    ''' </summary>
    Private Function ReadOLEDEEPROMSXGA(ByVal RegAddr As Integer) As String
        'Read Value on EEPROM Via USB serial Port
        Dim ReadInString() As Char

        If SerialTransmissionFlag Then
            ReadOLEDEEPROMSXGA = ""
            Exit Function
        End If
        SerialTransmissionFlag = True
        ExpectedByteCount = 3

        Dim Buffer(2) As Byte

        Buffer(0) = &H48
        Buffer(1) = RegAddr Mod 256
        SerialPort1.Write(Buffer, 0, 2)
        System.Threading.Thread.Sleep(10)

        Buffer(0) = &H39
        Buffer(1) = RegAddr \ 256
        SerialPort1.Write(Buffer, 0, 2)

        System.Threading.Thread.Sleep(30)
        System.Windows.Forms.Application.DoEvents()

        RxString = ""
        _100msCounter = 0

        Do Until (RxString.Contains("0A 0D"))
            System.Windows.Forms.Application.DoEvents()

            If _100msCounter > 2 Then
                ReadOLEDEEPROMSXGA = CheckSerialResponseTime()
                Exit Function
            End If

        Loop

        ReadInString = RxString.ToCharArray(0, 2)
        ReadOLEDEEPROMSXGA = New String(ReadInString)
        SerialTransmissionFlag = False

    End Function


    ''' <summary>
    ''' Writes one byte, with RegAddr in Buffer(3) and data in Buffer(4); either outside 0 to 255
    ''' returns "" before anything is sent. The returned text comes from offsets 9 and 10, the
    ''' fourth reply group, where the readers use 6 and 7.
    ''' </summary>
    Private Function WriteRegister(ByVal RegAddr As Integer, ByVal data As Integer) As String
        Dim ReadInString() As Char
        If SerialTransmissionFlag Then
            WriteRegister = ""
            Exit Function
        End If

        If data > 255 Or data < 0 Then
            WriteRegister = ""
            Exit Function
        End If

        If RegAddr > 255 Or RegAddr < 0 Then
            WriteRegister = ""
            Exit Function
        End If


        SerialTransmissionFlag = True

        ExpectedByteCount = 7

        If SerialPort1.IsOpen = False Then
            SerialPort1.Open()
        End If

        Dim Buffer(9) As Byte
        Buffer(0) = &H43
        Buffer(1) = &H57
        Buffer(2) = &H4F
        Buffer(3) = RegAddr
        Buffer(4) = data
        Buffer(5) = &H0
        Buffer(6) = &H0
        Buffer(7) = &HA
        Buffer(8) = &HD
        SerialPort1.Write(Buffer, 0, 9)
        System.Windows.Forms.Application.DoEvents()

        RxString = ""
        _100msCounter = 0

        Do Until (RxString.Contains("0A 0D"))
            System.Windows.Forms.Application.DoEvents()

            ' This is the only wait loop in the class that also sleeps 10 ms per pass.
            System.Threading.Thread.Sleep(10)

            If _100msCounter > 2 Then
                WriteRegister = CheckSerialResponseTime()
                Exit Function
            End If
        Loop

        ReadInString = RxString.ToCharArray(9, 2)
        WriteRegister = New String(ReadInString)
        SerialTransmissionFlag = False

    End Function

    ''' <summary>
    ''' Same checks and frame layout as WriteRegister with different Buffer(2) and Buffer(6), and it
    ''' likewise returns the reply characters at offsets 9 and 10.
    ''' </summary>
    Private Function WriteRegisterXGA(ByVal RegAddr As Integer, ByVal data As Integer) As String
        Dim ReadInString() As Char
        If SerialTransmissionFlag Then
            WriteRegisterXGA = ""
            Exit Function
        End If
        If data > 255 Or data < 0 Then
            WriteRegisterXGA = ""
            Exit Function
        End If

        If RegAddr > 255 Or RegAddr < 0 Then
            WriteRegisterXGA = ""
            Exit Function
        End If

        SerialTransmissionFlag = True

        ExpectedByteCount = 7

        If SerialPort1.IsOpen = False Then
            SerialPort1.Open()
        End If
        Dim Buffer(9) As Byte
        Buffer(0) = &H43
        Buffer(1) = &H57
        Buffer(2) = &H31
        Buffer(3) = RegAddr
        Buffer(4) = data
        Buffer(5) = &H0
        Buffer(6) = &H53
        Buffer(7) = &HA
        Buffer(8) = &HD
        SerialPort1.Write(Buffer, 0, 9)
        System.Windows.Forms.Application.DoEvents()

        RxString = ""
        _100msCounter = 0

        Do Until (RxString.Contains("0A 0D"))
            System.Windows.Forms.Application.DoEvents()

            If _100msCounter > 2 Then
                WriteRegisterXGA = CheckSerialResponseTime()
                Exit Function
            End If

        Loop

        ReadInString = RxString.ToCharArray(9, 2)
        WriteRegisterXGA = New String(ReadInString)
        SerialTransmissionFlag = False

    End Function

    ''' <summary>
    ''' Same checks and frame layout as WriteRegister with different leading bytes, but it returns
    ''' the reply characters at offsets 6 and 7.
    ''' </summary>
    Private Function WriteFPGARegister(ByVal RegAddr As Integer, ByVal data As Integer) As String
        Dim ReadInString() As Char

        If SerialTransmissionFlag Then
            WriteFPGARegister = ""
            Exit Function
        End If

        If data > 255 Or data < 0 Then
            WriteFPGARegister = ""
            Exit Function
        End If

        If RegAddr > 255 Or RegAddr < 0 Then
            WriteFPGARegister = ""
            Exit Function
        End If

        SerialTransmissionFlag = True

        ExpectedByteCount = 7

        If SerialPort1.IsOpen = False Then
            SerialPort1.Open()
        End If

        Dim Buffer(9) As Byte
        Buffer(0) = &H43
        Buffer(1) = &H48
        Buffer(2) = &H4F
        Buffer(3) = RegAddr
        Buffer(4) = data
        Buffer(5) = &H0
        Buffer(6) = &H0
        Buffer(7) = &HA
        Buffer(8) = &HD
        SerialPort1.Write(Buffer, 0, 9)
        System.Windows.Forms.Application.DoEvents()

        RxString = ""
        _100msCounter = 0

        Do Until (RxString.Contains("0A 0D"))
            System.Windows.Forms.Application.DoEvents()

            If _100msCounter > 2 Then
                WriteFPGARegister = CheckSerialResponseTime()
                Exit Function
            End If

        Loop

        ReadInString = RxString.ToCharArray(6, 2)
        WriteFPGARegister = New String(ReadInString)
        SerialTransmissionFlag = False

    End Function

    ''' <summary>
    ''' Sends data1 in Buffer(4) and data2 in Buffer(5) for RegAddr and returns the reply characters
    ''' at offsets 6 and 7. Only the upper bound of data1 and data2 is tested, so callers must keep
    ''' both from 0 to 255 for them to fit the Byte buffer.
    ''' </summary>
    Private Function WriteGammaRegister(ByVal RegAddr As Integer, ByVal data1 As Integer, ByVal data2 As Integer) As String
        Dim ReadInString() As Char

        If SerialTransmissionFlag Then
            WriteGammaRegister = ""
            Exit Function
        End If

        If data1 > 255 Then
            WriteGammaRegister = ""
            Exit Function
        End If

        If data2 > 255 Then
            WriteGammaRegister = ""
            Exit Function
        End If

        If RegAddr > 255 Or RegAddr < 0 Then
            WriteGammaRegister = ""
            Exit Function
        End If

        SerialTransmissionFlag = True

        ExpectedByteCount = 7

        If SerialPort1.IsOpen = False Then
            SerialPort1.Open()
        End If

        Dim buffer(9) As Byte
        buffer(0) = &H43
        buffer(1) = &H4B
        buffer(2) = &H4F
        buffer(3) = RegAddr
        buffer(4) = data1
        buffer(5) = data2
        buffer(6) = &H0
        buffer(7) = &HA
        buffer(8) = &HD
        SerialPort1.Write(buffer, 0, 9)
        System.Windows.Forms.Application.DoEvents()

        RxString = ""
        _100msCounter = 0

        Do Until (RxString.Contains("0A 0D"))
            System.Windows.Forms.Application.DoEvents()

            If _100msCounter > 2 Then
                WriteGammaRegister = CheckSerialResponseTime()
                Exit Function
            End If

        Loop

        ReadInString = RxString.ToCharArray(6, 2)
        WriteGammaRegister = New String(ReadInString)
        SerialTransmissionFlag = False

    End Function

End Class
