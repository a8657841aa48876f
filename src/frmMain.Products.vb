' Drives a display device under test over SerialPort1 by sending single-character command bytes,
' and sets up the form for whichever product is selected. Every serial routine checks
' SerialTransmissionFlag, returns early if it is set, and sets it to 1 while it talks to the
' device, because the DoEvents calls inside these routines let other handlers run in the middle of
' an exchange. Reads clear RxString and _100msCounter, send their command, then pump events until
' RxString contains "0A 0D" or the counter, advanced by tmr100ms, passes a limit. Replies are text
' made of two-character fields three characters apart. The product buttons set DUT and call
' SetupProduct, and the FPGA read/write handlers choose routines by DUT.
Option Explicit On
Imports System.IO.Directory
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '---------------------------------------------------------------------------------------------------------------------------------
    ' Product Configuration
    '---------------------------------------------------------------------------------------------------------------------------------

    Private Sub SetVBHSVGA(ByVal VBH As Integer)            'This is an SVGA only product function.
        ' Returns without sending anything if another exchange is in progress, so bytes from two
        ' commands never interleave.
        If SerialTransmissionFlag Then Exit Sub
        SerialTransmissionFlag = 1
        Dim TXData(1) As Byte
        ' Each routine sets ExpectedByteCount before it transmits, and the value depends on the
        ' command: 3 here, 4 for the two-field reads, 29 for the full register dump.
        ExpectedByteCount = 3

        TXData(0) = Asc("U")                'VBH
        ' The command byte goes out alone, and the 40 ms pause separates it from the argument byte
        ' that follows.
        SerialPort1.Write(TXData, 0, 1)
        Threading.Thread.Sleep(40)
        ' Assigning the Integer to a Byte raises an OverflowException for values outside 0–255,
        ' because this routine has no range check of its own.
        TXData(0) = VBH
        SerialPort1.Write(TXData, 0, 1)
        Threading.Thread.Sleep(1)
        System.Windows.Forms.Application.DoEvents()
        ' No reply is read; the routine waits a fixed 100 ms and then frees the port for the next
        ' command.
        Threading.Thread.Sleep(100)
        SerialTransmissionFlag = 0
    End Sub

    ''' <summary>
    ''' Uses the same command-then-argument pattern as SetVBHSVGA, with "C" as the command byte.
    ''' </summary>
    Private Sub SetVCOMSVGA(ByVal VCOM As Integer)            'This is an SVGA only product function.
        If SerialTransmissionFlag Then Exit Sub
        SerialTransmissionFlag = 1
        Dim TXData(1) As Byte
        ExpectedByteCount = 3

        TXData(0) = Asc("C")          'VCOM
        SerialPort1.Write(TXData, 0, 1)
        Threading.Thread.Sleep(40)
        TXData(0) = VCOM
        SerialPort1.Write(TXData, 0, 1)
        Threading.Thread.Sleep(1)
        System.Windows.Forms.Application.DoEvents()
        Threading.Thread.Sleep(100)
        SerialTransmissionFlag = 0

    End Sub
    ''' <summary>
    ''' Sends only the command byte with no argument, then waits the same fixed delays as the
    ''' setters above.
    ''' </summary>
    Private Sub SetSVGAComposite()            'This is an SVGA only product function.
        If SerialTransmissionFlag Then Exit Sub
        SerialTransmissionFlag = 1
        Dim TXData(1) As Byte
        ExpectedByteCount = 3

        TXData(0) = Asc("c")          'composite video
        SerialPort1.Write(TXData, 0, 1)
        Threading.Thread.Sleep(40)
        System.Windows.Forms.Application.DoEvents()
        Threading.Thread.Sleep(100)
        SerialTransmissionFlag = 0

    End Sub
    ''' <summary>
    ''' Same single-byte pattern as SetSVGAComposite, with "p" as the command byte.
    ''' </summary>
    Private Sub SetSVGAPCVideo()            'This is an SVGA only product function.
        If SerialTransmissionFlag Then Exit Sub
        SerialTransmissionFlag = 1
        Dim TXData(1) As Byte
        ExpectedByteCount = 3

        TXData(0) = Asc("p")          'PC video
        SerialPort1.Write(TXData, 0, 1)
        Threading.Thread.Sleep(40)
        System.Windows.Forms.Application.DoEvents()
        Threading.Thread.Sleep(100)
        SerialTransmissionFlag = 0

    End Sub
    ''' <summary>
    ''' Returns both values through the ByRef parameters. On a timeout they are left exactly as the
    ''' caller passed them, so a caller cannot tell a timeout from unchanged values unless it
    ''' pre-fills them.
    ''' </summary>
    Private Sub ReadBRTSVGA(ByRef VBH As String, ByRef VCOM As String)            'This is an SVGA only product function.
        If SerialTransmissionFlag Then Exit Sub
        SerialTransmissionFlag = 1
        Dim TXData(1) As Byte
        Dim dummy() As Char
        ExpectedByteCount = 4

        ' Opens the port if it is closed; the other SVGA routines in this file write without this
        ' check.
        If SerialPort1.IsOpen = False Then SerialPort1.Open()
        TXData(0) = Asc("S")          'VBH and VCOM
        SerialPort1.Write(TXData, 0, 1)
        Threading.Thread.Sleep(1)

        System.Windows.Forms.Application.DoEvents()
        RxString = ""
        _100msCounter = 0
        ' Busy-waits while pumping messages. DoEvents is what lets tmr100ms tick, so without it
        ' _100msCounter would never advance and a missing reply would hang the loop.
        While (Not RxString.Contains("0A 0D"))
            System.Windows.Forms.Application.DoEvents()
            ' Gives up after the counter passes 35, that is, on its 36th tick since the reset
            ' above.
            If _100msCounter > 35 Then 'time out
                SerialTransmissionFlag = 0
                Exit Sub
            End If
        End While

        ' Takes the first field as VBH and the field starting at index 3 as VCOM. For a reply "1A
        ' 3F 0A 0D" this gives VBH "1A" and VCOM "3F". The terminator check guarantees at least
        ' five characters, so both substrings exist.
        dummy = RxString.ToCharArray(0, 2)
        VBH = New String(dummy)
        dummy = RxString.ToCharArray(3, 2)
        VCOM = New String(dummy)

        SerialTransmissionFlag = 0

    End Sub

    ''' <summary>
    ''' Returns the first two-character field of the reply. It returns an empty string if another
    ''' exchange is running or if the reply times out.
    ''' </summary>
    Private Function ReadVersionSVGA() As String            'This is an SVGA only product function.
        If SerialTransmissionFlag Then
            ReadVersionSVGA = ""
            Exit Function
        End If
        SerialTransmissionFlag = 1
        Dim TXData(1) As Byte
        Dim dummy() As Char
        ExpectedByteCount = 3

        TXData(0) = Asc("V")          'version
        SerialPort1.Write(TXData, 0, 1)

        System.Windows.Forms.Application.DoEvents()
        RxString = ""
        _100msCounter = 0
        While (Not RxString.Contains("0A 0D"))
            System.Windows.Forms.Application.DoEvents()
            If _100msCounter > 35 Then 'time out
                SerialTransmissionFlag = 0
                Return ""
            End If
        End While

        Dim s As String = ""

        If RxString <> "" Then
            dummy = RxString.ToCharArray(0, 2)
            s = New String(dummy)
        End If
        ReadVersionSVGA = s

        SerialTransmissionFlag = 0

    End Function

    ''' <summary>
    ''' Fills txtBoxArray(0) through txtBoxArray(DUTRegistersCount) from one reply. On a timeout
    ''' every box shows "XX" instead.
    ''' </summary>
    Private Sub ReadRegisterSVGA()            'This is an SVGA only product function.
        If SerialTransmissionFlag Then Exit Sub
        SerialTransmissionFlag = 1

        Dim TXData(1) As Byte

        ExpectedByteCount = 29
        Dim dummy() As Char
        Dim s As String
        Dim j As Integer
        Dim i, k As Integer

        TXData(0) = Asc("R")          'read register str
        SerialPort1.Write(TXData, 0, 1)


        System.Windows.Forms.Application.DoEvents()
        RxString = ""
        _100msCounter = 0
        While (Not RxString.Contains("0A 0D"))
            System.Windows.Forms.Application.DoEvents()
            If _100msCounter > 35 Then 'serial coms timed out
                ' The bound is inclusive, so DUTRegistersCount + 1 boxes are updated, and
                ' txtBoxArray must have at least that many elements.
                For i = 0 To DUTRegistersCount
                    txtBoxArray(i).Text = "XX"
                    Call txtBoxChangeBackColor(i)
                Next
                SerialTransmissionFlag = 0

                Exit Sub
            End If
        End While

        j = 0
        ' Field k starts at character 3*k, because j grows by 3. For k = 2, it reads characters 6
        ' and 7. The reply must hold DUTRegistersCount + 1 fields, or ToCharArray throws.
        For k = 0 To DUTRegistersCount
            dummy = RxString.ToCharArray(j, 2)
            s = New String(dummy)
            ' A field of "FF" is displayed as "00".
            If (s = "FF") Then s = "00"
            txtBoxArray(k).Text = s
            txtBoxChangeBackColor(k)
            j = j + 3
            System.Windows.Forms.Application.DoEvents()

        Next

        SerialTransmissionFlag = 0
    End Sub

    ''' <summary>
    ''' Writes one register with three commands, "G" for the address, "D" for the data and "W" for
    ''' the write, with no pauses between them. It awaits no reply and returns an empty string in
    ''' every case.
    ''' </summary>
    Private Function WriteRegisterSVGA(ByVal RegAddr As Integer, ByVal data As Integer) As String            'This is an SVGA only product function.
        If SerialTransmissionFlag Then
            WriteRegisterSVGA = ""
            Exit Function
        End If
        ' Out-of-range data or address values are rejected here before anything is sent, so the
        ' Byte assignments below cannot overflow.
        If data > 255 Or data < 0 Then
            WriteRegisterSVGA = ""
            Exit Function
        End If
        If RegAddr > 255 Or RegAddr < 0 Then
            WriteRegisterSVGA = ""
            Exit Function
        End If

        SerialTransmissionFlag = 1
        ' TXData has three elements, but each write sends at most the first two.
        Dim TXData(2) As Byte
        TXData(0) = Asc("G")          'write register address
        TXData(1) = RegAddr
        SerialPort1.Write(TXData, 0, 2)

        TXData(0) = Asc("D")          'write register data byte
        TXData(1) = data
        SerialPort1.Write(TXData, 0, 2)

        TXData(0) = Asc("W")          'write register
        SerialPort1.Write(TXData, 0, 1)

        System.Windows.Forms.Application.DoEvents()

        WriteRegisterSVGA = ""
        SerialTransmissionFlag = 0

    End Function

    ''' <summary>
    ''' Reads one register as its two-character reply field. Address 0 first gets an "O" command,
    ''' then the address is selected with "H" and read with "r".
    ''' </summary>
    Private Function ReadRegisterSXGA(ByVal RegAddr As Integer) As String
        If SerialTransmissionFlag Then
            ReadRegisterSXGA = ""
            Exit Function
        End If
        If RegAddr > 255 Or RegAddr < 0 Then
            ReadRegisterSXGA = ""
            Exit Function
        End If
        SerialTransmissionFlag = 1
        ExpectedByteCount = 3
        Dim dummy() As Char
        Dim TXData(2) As Byte
        ' Comparing the Boolean with 0 works because False converts to 0, so the port is opened
        ' only when it is closed.
        If SerialPort1.IsOpen = 0 Then SerialPort1.Open()
        If RegAddr = 0 Then
            TXData(0) = Asc("O")          'Select Active Reg Bank
            SerialPort1.Write(TXData, 0, 1)
            Threading.Thread.Sleep(10)
        End If
        TXData(0) = Asc("H")          'Select Active Register
        TXData(1) = RegAddr
        SerialPort1.Write(TXData, 0, 2)
        Threading.Thread.Sleep(10)
        TXData(0) = Asc("r")          'read register str
        SerialPort1.Write(TXData, 0, 1)


        System.Windows.Forms.Application.DoEvents()
        RxString = ""
        _100msCounter = 0
        While (Not RxString.Contains("0A 0D"))
            System.Windows.Forms.Application.DoEvents()
            ' The timeout limit here is only 3 ticks, much shorter than the 36 of the SVGA reads.
            ' The result then comes from CheckSerialResponseTime instead of the reply.
            If _100msCounter > 2 Then 'serial coms timed out
                ReadRegisterSXGA = CheckSerialResponseTime() 'returns "FF" after a timeout
                Exit Function
            End If
        End While

        dummy = RxString.ToCharArray(0, 2)
        ReadRegisterSXGA = New String(dummy)
        SerialTransmissionFlag = 0

    End Function

    ''' <summary>
    ''' Sends "F", "O", "H" plus the address, and "N", then combines the two reply fields into one
    ''' value: the first field times 256 plus the second. If Hex2Dec yields 3 and 255, the function
    ''' returns the text "1023".
    ''' </summary>
    Private Function ReadGammaRegisterSXGA(ByVal RegAddr As Integer) As String
        If SerialTransmissionFlag Then
            ReadGammaRegisterSXGA = ""
            Exit Function
        End If
        If RegAddr > 255 Or RegAddr < 0 Then
            ReadGammaRegisterSXGA = ""
            Exit Function
        End If
        SerialTransmissionFlag = 1
        ExpectedByteCount = 4
        Dim dummy1() As Char, dummy2() As Char
        Dim s1 As String, s2 As String
        Dim TXData(2) As Byte
        If SerialPort1.IsOpen = 0 Then SerialPort1.Open()

        TXData(0) = Asc("F")
        SerialPort1.Write(TXData, 0, 1)
        Threading.Thread.Sleep(1)

        TXData(0) = Asc("O")
        SerialPort1.Write(TXData, 0, 1)
        Threading.Thread.Sleep(1)

        TXData(0) = Asc("H")          'select register
        TXData(1) = RegAddr
        SerialPort1.Write(TXData, 0, 2)
        Threading.Thread.Sleep(1)

        TXData(0) = Asc("N")          'read gamma register
        SerialPort1.Write(TXData, 0, 1)

        System.Windows.Forms.Application.DoEvents()
        RxString = ""
        _100msCounter = 0
        While (Not RxString.Contains("0A 0D"))
            System.Windows.Forms.Application.DoEvents()
            If _100msCounter > 2 Then 'serial coms timed out
                ReadGammaRegisterSXGA = CheckSerialResponseTime() 'returns "FF" after a timeout
                Exit Function
            End If
        End While

        dummy1 = RxString.ToCharArray(0, 2)
        dummy2 = RxString.ToCharArray(3, 2)

        s1 = New String(dummy1)
        s2 = New String(dummy2)
        ' The numeric sum is converted to the String return type, so callers receive decimal
        ' digits, not the hex fields.
        ReadGammaRegisterSXGA = Hex2Dec(s1) * 256 + Hex2Dec(s2)
        SerialTransmissionFlag = 0
    End Function

    ''' <summary>
    ''' Sends "F" twice before selecting the register with "H" and reading it with "r". It returns
    ''' the first two-character reply field.
    ''' </summary>
    Private Function ReadFPGARegisterSXGA(ByVal RegAddr As Integer) As String
        If SerialTransmissionFlag Then
            ReadFPGARegisterSXGA = ""
            Exit Function
        End If
        If RegAddr > 255 Or RegAddr < 0 Then
            ReadFPGARegisterSXGA = ""
            Exit Function
        End If
        SerialTransmissionFlag = 1
        ExpectedByteCount = 3
        Dim dummy() As Char
        Dim TXData(1) As Byte
        TXData(0) = Asc("F")          'read FPGA register
        SerialPort1.Write(TXData, 0, 1)
        Threading.Thread.Sleep(1)
        TXData(0) = Asc("F")          'read FPGA register
        SerialPort1.Write(TXData, 0, 1)
        Threading.Thread.Sleep(1)
        TXData(0) = Asc("H")          'select register
        TXData(1) = RegAddr
        SerialPort1.Write(TXData, 0, 2)
        Threading.Thread.Sleep(1)
        TXData(0) = Asc("r")          'read register
        SerialPort1.Write(TXData, 0, 1)

        System.Windows.Forms.Application.DoEvents()
        RxString = ""
        _100msCounter = 0
        While (Not RxString.Contains("0A 0D"))
            System.Windows.Forms.Application.DoEvents()
            If _100msCounter > 2 Then 'serial coms timed out
                ReadFPGARegisterSXGA = CheckSerialResponseTime() 'returns "FF" after a timeout
                Exit Function
            End If
        End While

        dummy = RxString.ToCharArray(0, 2)
        ReadFPGARegisterSXGA = New String(dummy)
        SerialTransmissionFlag = 0

    End Function
    ''' <summary>
    ''' Address 0 and address 23 do not write data. Address 0 sends only "O", and address 23 sends
    ''' only "M", so the data argument is ignored for them after its range check. Every other
    ''' address gets "H" with the address, "J" with the data and then "W".
    ''' </summary>
    Private Function WriteRegisterSXGA(ByVal RegAddr As Integer, ByVal data As Integer) As String
        If SerialTransmissionFlag Then
            WriteRegisterSXGA = ""
            Exit Function
        End If
        If data > 255 Or data < 0 Then
            WriteRegisterSXGA = ""
            Exit Function
        End If
        If RegAddr > 255 Or RegAddr < 0 Then
            WriteRegisterSXGA = ""
            Exit Function
        End If
        SerialTransmissionFlag = 1
        ExpectedByteCount = 3
        Dim TXData(2) As Byte
        If SerialPort1.IsOpen = 0 Then SerialPort1.Open()
        If RegAddr = 0 Then
            TXData(0) = Asc("O")     'active reg bank
            SerialPort1.Write(TXData, 0, 1)
            Threading.Thread.Sleep(10)
            System.Windows.Forms.Application.DoEvents()
        ElseIf RegAddr = 23 Then
            TXData(0) = Asc("M")     'save as default
            SerialPort1.Write(TXData, 0, 1)
            Threading.Thread.Sleep(10)
        Else
            TXData(0) = Asc("H")          'write register address
            TXData(1) = RegAddr
            SerialPort1.Write(TXData, 0, 2)

            ' 5 ms pauses separate the three commands in the general write path.
            Threading.Thread.Sleep(5)
            System.Windows.Forms.Application.DoEvents()

            TXData(0) = Asc("J")          'write register data byte
            TXData(1) = data
            SerialPort1.Write(TXData, 0, 2)
            Threading.Thread.Sleep(5)
            System.Windows.Forms.Application.DoEvents()

            TXData(0) = Asc("W")          'write register
            SerialPort1.Write(TXData, 0, 1)

            Threading.Thread.Sleep(5)
            System.Windows.Forms.Application.DoEvents()
        End If
        System.Windows.Forms.Application.DoEvents()
        WriteRegisterSXGA = ""
        SerialTransmissionFlag = 0

    End Function
    ''' <summary>
    ''' Sends a gamma value split into two bytes after the "K" command. Only address 8 is followed
    ''' by an "L" command, so values for the other addresses are sent without it.
    ''' </summary>
    Private Function WriteGammaRegisterSXGA(ByVal RegAddr As Integer, ByVal data As Integer) As String
        If SerialTransmissionFlag Then
            WriteGammaRegisterSXGA = ""
            Exit Function
        End If
        ' Accepts 0 through 1024 inclusive; 1024 splits into a high byte of 4 and a low byte of 0.
        If data > 1024 Or data < 0 Then
            WriteGammaRegisterSXGA = ""
            Exit Function
        End If
        If RegAddr > 255 Or RegAddr < 0 Then
            WriteGammaRegisterSXGA = ""
            Exit Function
        End If
        SerialTransmissionFlag = 1
        ExpectedByteCount = 3
        Dim TXData(2) As Byte
        Dim highbyte, lowbyte As Byte
        If RegAddr = 0 Then
            TXData(0) = Asc("O")     'active reg bank
            SerialPort1.Write(TXData, 0, 1)
            Threading.Thread.Sleep(5)
        End If

        TXData(0) = Asc("H")          'write register address
        TXData(1) = RegAddr
        SerialPort1.Write(TXData, 0, 2)
        Threading.Thread.Sleep(5)

        ' data / 256 is floating-point division, and Fix truncates it. For data 1000, highbyte is
        ' Fix(3.906) = 3 and lowbyte is 1000 − 768 = 232.
        highbyte = Fix(data / 256)
        lowbyte = data - highbyte * 256
        TXData(0) = Asc("K")          ' gamma register data byte
        TXData(1) = highbyte
        TXData(2) = lowbyte
        ' All three elements of TXData are sent here: the command, then the high byte, then the
        ' low byte.
        SerialPort1.Write(TXData, 0, 3)
        Threading.Thread.Sleep(5)


        If RegAddr = 8 Then
            TXData(0) = Asc("L")          ' gamma write
            SerialPort1.Write(TXData, 0, 1)
            Threading.Thread.Sleep(5)
            System.Windows.Forms.Application.DoEvents()
        End If

        WriteGammaRegisterSXGA = ""
        SerialTransmissionFlag = 0

    End Function
#Region "Setup DUT"

    ''' <summary>
    ''' Sends the current value of linear to the device and disables the form's buttons for about
    ''' half a second while it does.
    ''' </summary>
    Private Sub btnUpdateLUT_Click(sender As Object, e As EventArgs) Handles btnUpdateLUT.Click
        If SerialTransmissionFlag Then Exit Sub
        ' Compares the Boolean with 0, so the handler stops when no product is selected.
        If IsProductSelected() = 0 Then Exit Sub

        SerialTransmissionFlag = 1
        Call DisableBtns()

        ExpectedByteCount = 1
        If SerialPort1.IsOpen = 0 Then SerialPort1.Open()

        Dim TXData(9) As Byte

        ' 85 is the character code of "U", the same command byte that SetVBHSVGA sends, here
        ' followed by linear as its argument.
        TXData(0) = 85
        TXData(1) = linear
        SerialPort1.Write(TXData, 0, 2)

        ' The fixed 500 ms wait replaces reading a reply, and the buttons stay disabled for that
        ' time.
        Threading.Thread.Sleep(500)
        System.Windows.Forms.Application.DoEvents()
        Call EnableBtns()

        SerialTransmissionFlag = 0
    End Sub

    ''' <summary>
    ''' Builds a nine-character string, "CRO" followed by Chr(5) and five Chr(0), and writes it in
    ''' one call. No reply is awaited, and this handler has no Handles clause.
    ''' </summary>
    Private Sub btnSendCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If SerialTransmissionFlag Then Exit Sub
        SerialTransmissionFlag = 1
        Dim RxCommandStr As String
        Dim RxBytes(8) As Char

        RxBytes(0) = "C"
        RxBytes(1) = "R"
        RxBytes(2) = "O"
        RxBytes(3) = Chr(5)
        RxBytes(4) = Chr(0)
        RxBytes(5) = Chr(0)
        RxBytes(6) = Chr(0)
        RxBytes(7) = Chr(0)
        RxBytes(8) = Chr(0)
        RxCommandStr = New String(RxBytes)
        SerialPort1.Write(RxCommandStr)
        SerialTransmissionFlag = 0
    End Sub
    ''' <summary>
    ''' Each product selector sets DUT, rebuilds the form with SetupProduct, refreshes the port
    ''' list, and asks for a port if cmbPort is still empty.
    ''' </summary>
    Private Sub btnProdWUXGA_Click(sender As Object, e As EventArgs) Handles btnProdWUXGA.Click
        DUT = "WUXGA"

        SetupProduct()
        PollAvailableSerialPorts()
        If cmbPort.Text = "" Then
            MessageBox.Show("Please select a Comm Port.")
        End If
    End Sub
    Private Sub setProdSXGA()
        DUT = "SXGA"

        SetupProduct()
        PollAvailableSerialPorts()
        If cmbPort.Text = "" Then
            MessageBox.Show("Please select a Comm Port.")
        End If
    End Sub

    Private Sub setProdSXGA096()
        DUT = "SXGA096"

        SetupProduct()
        PollAvailableSerialPorts()
        If cmbPort.Text = "" Then
            MessageBox.Show("Please select a Comm Port.")
        End If
    End Sub
    Private Sub setProdWUXGA()
        DUT = "WUXGA"

        SetupProduct()
        PollAvailableSerialPorts()
        If cmbPort.Text = "" Then
            MessageBox.Show("Please select a Comm Port.")
        End If
    End Sub
    Private Sub setProdDSVGA()
        DUT = "DSVGA"

        SetupProduct()
        PollAvailableSerialPorts()
        If cmbPort.Text = "" Then
            MessageBox.Show("Please select a Comm Port.")
        End If
    End Sub
    Private Sub btnProdXGA_Click(sender As Object, e As EventArgs) Handles btnProdXGA.Click
        DUT = "XGA"

        SetupProduct()
        PollAvailableSerialPorts()
        If cmbPort.Text = "" Then
            MessageBox.Show("Please select a Comm Port.")
        End If
    End Sub
    Private Sub btnProdDSVGA_Click(sender As Object, e As EventArgs) Handles btnProdDSVGA.Click
        DUT = "DSVGA"
        SetupProduct()
        PollAvailableSerialPorts()
        If cmbPort.Text = "" Then
            MessageBox.Show("Please select a Comm Port.")
        End If
    End Sub
    Private Sub btnProdSXGA096_Click(sender As Object, e As EventArgs) Handles btnProdSXGA096.Click
        ' Sets DUT to "SXGA", not "SXGA096". That selects the SetupProduct branch that highlights
        ' btnProdSXGA096 and uses 47 as the last register index.
        DUT = "SXGA"
        SetupProduct()
        PollAvailableSerialPorts()
        If cmbPort.Text = "" Then
            MessageBox.Show("Please select a Comm Port.")
        End If
    End Sub
    ''' <summary>
    ''' Resets every product button to the default control colour, so that only the one SetupProduct
    ''' paints LawnGreen stands out.
    ''' </summary>
    Private Sub SetupControlsForTesting()
        btnReadEEPROM.Enabled = True

        btnProdRev2.BackColor = Drawing.Color.FromKnownColor(KnownColor.Control)
        btnProd3D.BackColor = Drawing.Color.FromKnownColor(KnownColor.Control)
        btnProdVGA.BackColor = Drawing.Color.FromKnownColor(KnownColor.Control)
        btnProdSXGA.BackColor = Drawing.Color.FromKnownColor(KnownColor.Control)
        btnProdWUXGA.BackColor = Drawing.Color.FromKnownColor(KnownColor.Control)
        btnProdXGA.BackColor = Drawing.Color.FromKnownColor(KnownColor.Control)
        btnProdSXGA096.BackColor = Drawing.Color.FromKnownColor(KnownColor.Control)
        btnProdDSVGA.BackColor = Drawing.Color.FromKnownColor(KnownColor.Control)
    End Sub
    Private Sub SetupProduct()
        SetupControlsForTesting()
        ' Closes the port so that the next routine that checks IsOpen reopens it.
        If SerialPort1.IsOpen Then SerialPort1.Close()

        If DUT = "XGA" Then
            btnProdXGA.BackColor = Drawing.Color.LawnGreen
            ExpectedByteCount = 7
            btnReadEEPROM.Text = "Setup"
            ' DUTRegistersCount is the last register index, not a count, because the loops run up
            ' to it inclusively; 60 means 61 registers.
            DUTRegistersCount = 60
            cmbNumWafer.Visible = False
            txtNumWafer.Visible = True
            scrlBRT1.Minimum = 0
            scrlBRT1.Maximum = 180
            scrlBRT2.Minimum = 0
            scrlBRT2.Maximum = 127

            lblScrll1.Text = "IDRF"
            lblScrl2.Text = "DIMCTL"

        ElseIf DUT = "SXGA" Then
            btnProdSXGA096.BackColor = Drawing.Color.LawnGreen
            ExpectedByteCount = 7
            btnReadEEPROM.Text = "Read"
            DUTRegistersCount = 47
            cmbNumWafer.Visible = False
            txtNumWafer.Visible = True
            scrlBRT1.Minimum = 0
            scrlBRT1.Maximum = 255
            scrlBRT2.Minimum = 0
            scrlBRT2.Maximum = 127

            lblScrll1.Text = "IDRF"
            lblScrl2.Text = "DIMCTL"

        ElseIf DUT = "SXGA096" Then
            btnProdSXGA096.BackColor = Drawing.Color.LawnGreen
            ExpectedByteCount = 7
            btnReadEEPROM.Text = "Read"
            DUTRegistersCount = 66
            cmbNumWafer.Visible = False
            txtNumWafer.Visible = True
            scrlBRT1.Minimum = 0
            scrlBRT1.Maximum = 180
            scrlBRT2.Minimum = 0
            scrlBRT2.Maximum = 127
            lblScrll1.Text = "IDRF"
            lblScrl2.Text = "DIMCTL"
        ElseIf DUT = "DSVGA" Then
            btnProdDSVGA.BackColor = Drawing.Color.LawnGreen
            ExpectedByteCount = 7
            btnReadEEPROM.Text = "Read"
            DUTRegistersCount = 59
            cmbNumWafer.Visible = False
            txtNumWafer.Visible = True
            scrlBRT1.Minimum = 0
            scrlBRT1.Maximum = 180
            scrlBRT2.Minimum = 0
            scrlBRT2.Maximum = 127
            lblScrll1.Text = "IDRF"
            lblScrl2.Text = "DIMCTL"
        ElseIf DUT = "WUXGA" Then
            btnProdWUXGA.BackColor = Drawing.Color.LawnGreen
            ExpectedByteCount = 7
            btnReadEEPROM.Text = "Read"
            DUTRegistersCount = 57
            cmbNumWafer.Visible = False
            txtNumWafer.Visible = True
            scrlBRT1.Minimum = 0
            scrlBRT1.Maximum = 180
            scrlBRT2.Minimum = 0
            scrlBRT2.Maximum = 127

            lblScrll1.Text = "IDRF"
            lblScrl2.Text = "DIMCTL"
        End If

        ' The names and default values are cleared first, because SetupRegNames appends to label
        ' text and the loop below copies DefaultRegs into the boxes.
        Call ClearRegisterNames()
        Call ClearDefaultRegValues()
        Dim i As Integer

        ' DefaultRegs and txtBoxArray must both have DUTRegistersCount + 1 entries, for example 67
        ' for SXGA096. If DUT matches no branch above, the previous value of DUTRegistersCount is
        ' used.
        For i = 0 To DUTRegistersCount
            txtBoxArray(i).Text = DefaultRegs(i)
            txtBoxArray(i).BackColor = System.Drawing.Color.GreenYellow
            System.Windows.Forms.Application.DoEvents()
        Next

        Call SetDefaultRegistersNames(DUT)
        Call SetupRegNames()
        ' Calls the click handler directly, passing Nothing for both the sender and the event
        ' arguments.
        Call btnOpenDefaultsFile_Click(Nothing, Nothing)

        ScanDirection = 0
    End Sub

    ''' <summary>
    ''' Re-enables every control that DisableBtns turns off, plus several product buttons that
    ''' DisableBtns leaves enabled.
    ''' </summary>
    Private Sub EnableBtns()
        btnReadRegisters.Enabled = True
        btnWriteRegisters.Enabled = True

        btnProdXGA.Enabled = True
        btnProdWUXGA.Enabled = True
        btnProdSXGA.Enabled = True
        btnProd3D.Enabled = True
        btnProdVGA.Enabled = True
        btnProdRev2.Enabled = True
        btnProdSXGA096.Enabled = True
        btnProdDSVGA.Enabled = True
        btnReadEEPROM.Enabled = True

        LoadDefaultGamma.Enabled = True
        A2DReadbtn.Enabled = True
        gbx2.Enabled = True
        CalibrateBtn.Enabled = True
        cmdReadBtn.Enabled = True
        btnReadBRT.Enabled = True
        btnOpenFile.Enabled = True
        btnWriteFile.Enabled = True
        btnUpdateLUT.Enabled = True
        btnGammaRead.Enabled = True
        btnFPGARead.Enabled = True
        btnGammaWrite.Enabled = True
        btnFPGAWrite.Enabled = True
        btnSetSystemGamma.Enabled = True

        btnFPGARead.Enabled = True
        btnFPGAWrite.Enabled = True

        btnGammaRead.Enabled = True

        btnFPGAWrite.Enabled = True

        btnGammaRead.Enabled = True
        btnUpdateLUT.Enabled = True
        scrlBRT1.Enabled = True
        scrlBRT2.Enabled = True
    End Sub

    ''' <summary>
    ''' Called around operations that pump events, so the user cannot start another operation from
    ''' these controls while one is running.
    ''' </summary>
    Private Sub DisableBtns()
        btnReadRegisters.Enabled = False
        btnWriteRegisters.Enabled = False
        btnProdDSVGA.Enabled = False
        btnReadEEPROM.Enabled = False
        CalibrateBtn.Enabled = False
        cmdReadBtn.Enabled = False
        gbx2.Enabled = False
        btnWriteRegisters.Enabled = False
        btnProdXGA.Enabled = False
        btnReadEEPROM.Enabled = False
        A2DReadbtn.Enabled = False
        btnSetSystemGamma.Enabled = False
        btnUpdateLUT.Enabled = False
        LoadDefaultGamma.Enabled = False
        btnReadBRT.Enabled = False
        btnOpenFile.Enabled = False
        btnWriteFile.Enabled = False
        btnUpdateLUT.Enabled = False
        btnGammaRead.Enabled = False
        btnGammaWrite.Enabled = False
        btnSetSystemGamma.Enabled = False

        btnFPGARead.Enabled = False
        btnFPGAWrite.Enabled = False

        btnGammaRead.Enabled = False
        btnUpdateLUT.Enabled = False
        scrlBRT1.Enabled = False
        scrlBRT2.Enabled = False

    End Sub

    Private Sub btnForceEnableBtns_Click(sender As Object, e As EventArgs)
        Call EnableBtns()
    End Sub

    ''' <summary>
    ''' An empty DUT means no product has been chosen. In that case it shows a prompt and returns
    ''' False.
    ''' </summary>
    Private Function IsProductSelected() As Boolean
        If DUT = "" Then
            MessageBox.Show("Select Product to be Tested.")
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Copies defaults into boxes 0 to 23 only, whatever DUTRegistersCount is for the product.
    ''' </summary>
    Private Sub btnDefaults_Click(sender As Object, e As EventArgs)
        Dim i As Integer

        If IsProductSelected() = False Then Exit Sub

        Call SetDefaultRegisterValues(DUT)

        For i = 0 To 23
            txtBoxArray(i).Text = DefaultRegs(i)
            System.Windows.Forms.Application.DoEvents()
        Next
    End Sub

    Private Sub btnFinish_Click(sender As Object, e As EventArgs)
        If IsProductSelected() = False Then Exit Sub

        Call DisableBtns()

        txtNumSerial.Text = ""



        Call EnableBtns()
    End Sub

#End Region

#Region "Configure Form Controls"

    ''' <summary>
    ''' Appends a name to each of labels 0 to 47 regardless of the product. Calling it again without
    ''' resetting the label text would append the names a second time.
    ''' </summary>
    Private Sub SetupRegNames()
        If IsProductSelected() = False Then Exit Sub

        For i As Integer = 0 To 47
            lblArray(i).Text = lblArray(i).Text & DefaultRegNames(i)
            System.Windows.Forms.Application.DoEvents()
        Next
    End Sub
    ''' <summary>
    ''' The counter stops at 1000, so it cannot overflow if no read resets it. Reads set it to 0 and
    ''' then compare it against their own limits.
    ''' </summary>
    Private Sub tmr100ms_Tick(sender As Object, e As EventArgs) Handles tmr100ms.Tick
        If _100msCounter < 1000 Then
            _100msCounter = _100msCounter + 1
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Reads six FPGA registers into txtBoxFPGAArray. In Visual Basic a Case with no statements
    ''' does nothing and does not fall through, so for "REV2" and "3D", and for any DUT not listed
    ''' such as "DSVGA", nothing is read.
    ''' </summary>
    Private Sub btnFPGARead_Click(sender As Object, e As EventArgs) Handles btnFPGARead.Click
        Dim i As Integer
        If IsProductSelected() = False Then Exit Sub
        Call DisableBtns()
        If SerialPort1.IsOpen = 0 Then SerialPort1.Open()

        For i = 0 To 5
            Select Case DUT
                Case "REV2"
                Case "3D"
                Case "VGA"


                    ' For register 0 a read is issued first and its result discarded, then a
                    ' second read supplies the displayed value.
                    If i = 0 Then Call ReadRegister(i)
                    txtBoxFPGAArray(i).Text = ReadFPGARegister(i)

                Case "SXGA"
                    ' SXGA uses ReadFPGARegisterSXGA for both the preliminary read and the
                    ' displayed read. The other listed products use ReadRegister and
                    ' ReadFPGARegister.
                    If i = 0 Then Call ReadFPGARegisterSXGA(i)
                    txtBoxFPGAArray(i).Text = ReadFPGARegisterSXGA(i)

                Case "WUXGA"

                    If i = 0 Then Call ReadRegister(i)
                    txtBoxFPGAArray(i).Text = ReadFPGARegister(i)

                Case "SXGA096"


                    If i = 0 Then Call ReadRegister(i)
                    txtBoxFPGAArray(i).Text = ReadFPGARegister(i)

                Case "XGA"

                    If i = 0 Then Call ReadRegister(i)
                    txtBoxFPGAArray(i).Text = ReadFPGARegister(i)

            End Select
            Threading.Thread.Sleep(1)
            System.Windows.Forms.Application.DoEvents()
        Next
        Call EnableBtns()

    End Sub

    ''' <summary>
    ''' Writes the six FPGA boxes back to the device, parsing each box's text with Hex2Dec. Only
    ''' "VGA", "SXGA096" and "WUXGA" write anything; "SXGA" and "REV2" have empty cases, and "3D",
    ''' "XGA" and "DSVGA" send nothing.
    ''' </summary>
    Private Sub btnFPGAWrite_Click(sender As Object, e As EventArgs) Handles btnFPGAWrite.Click
        Dim i As Integer
        If IsProductSelected() = False Then Exit Sub
        Call DisableBtns()
        If SerialPort1.IsOpen = 0 Then SerialPort1.Open()
        For i = 0 To 5
            Select Case DUT
                Case "REV2"
                Case "3D"
                Case "VGA"

                    Call WriteFPGARegister(i, (Hex2Dec(txtBoxFPGAArray(i).Text)))

                Case "SXGA"

                Case "SXGA096"

                    Call WriteFPGARegister(i, (Hex2Dec(txtBoxFPGAArray(i).Text)))

                Case "WUXGA"

                    Call WriteFPGARegister(i, (Hex2Dec(txtBoxFPGAArray(i).Text)))
            End Select
            Threading.Thread.Sleep(1)
            System.Windows.Forms.Application.DoEvents()
        Next
        Call EnableBtns()

    End Sub
End Class
