' Builds a register-editing form for a serial-attached display module and drives reads of its
' registers and EEPROM over SerialPort1. On load the form creates its label and text-box grids at
' run time, lists the COM ports and fills the gamma boxes from DefaultLUT. Reads write
' single-letter commands, sometimes followed by an address byte, and pause with Sleep between
' writes. They then poll RxString until the reply contains the "0A 0D" pair.
' SerialPort1_DataReceived fills RxString on the port's thread, and ReceivedText marshals it to
' the UI. SerialTransmissionFlag, ExpectedByteCount and _100msCounter are shared between the
' reading routines and the receive handler.
Imports System.IO.Ports
Imports System.Threading.Thread
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	Private Sub frmMain_unLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FormClosed
		End
	End Sub

	Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' The order matters. Show runs before the grids are built, and the grids must exist before
		' SetLUT writes into txtBoxGammaArray. The flag is cleared so that the first
		' ReadOLEDSerialSXGA call is not refused.
		Me.Width = 890
		DisableBtns()
		PollAvailableSerialPorts()
		Show()
		SetupRegistersControls()
		SetupGammaRegistersControls()
		SetupFPGARegistersControls()
		SetupVGNControls()
		SerialTransmissionFlag = False
		DUT = "SXGA"
		CreateDefaultsFolder()
		setProdSXGA()
		SetLUT()
	End Sub

	''' <summary>
	''' Each DefaultLUT entry becomes a decimal value in its gamma box. A three-character entry
	''' gives its first character times 256 plus Hex2Dec of the last two, so "1" first gives 256
	''' plus that value. For CDbl, that first character must be a decimal digit.
	''' </summary>
	Private Sub SetLUT()
		If IsProductSelected = 0 Then Exit Sub
		Call SetDefaultLUT(0)
		For i = 0 To 8
			If Len(DefaultLUT(i)) = 3 Then
				txtBoxGammaArray(i).Text = CDbl(LSet(DefaultLUT(i), 1)) * 256
				txtBoxGammaArray(i).Text = CDbl(txtBoxGammaArray(i).Text) + Hex2Dec(Mid(DefaultLUT(i), 2, 2))
			Else
				txtBoxGammaArray(i).Text = Hex2Dec(DefaultLUT(i))
			End If
			Application.DoEvents()
		Next
	End Sub

	''' <summary>
	''' Fills a 50-space buffer through the two-argument GetUserName overload and returns the text
	''' before the first Chr(0) in the buffer.
	''' </summary>
	Private Function GetUserName() As String
		Dim lusername As String
		Dim nsize As Integer
		Dim ret As Integer
		lusername = New String(" "c, 50)
		nsize = 50
		ret = GetUserName(lusername, nsize)
		Return (lusername.Substring(0, lusername.IndexOf(Chr(0))))
	End Function


	Private Sub PollAvailableSerialPorts()
		Dim I As Integer
		cmbPort.Items.Clear()
		' GetPortNames gives an empty array when no ports exist, so UBound is -1 and the combo box
		' stays empty.
		myPort = System.IO.Ports.SerialPort.GetPortNames
		For I = 0 To UBound(myPort)
			cmbPort.Items.Add(myPort(I))
		Next I
	End Sub

	''' <summary>
	''' The baud string is converted implicitly to an integer. The port is fixed at 8 data bits, no
	''' parity and one stop bit, and Open is called before the current port and baud are shown.
	''' </summary>
	Private Sub SerialPortInit(ByVal PortNum As String, ByVal BaudRate As String)
		SerialPort1.PortName = PortNum '"COM5"
		SerialPort1.BaudRate = BaudRate '38400
		SerialPort1.Parity = Parity.None
		SerialPort1.StopBits = StopBits.One
		SerialPort1.DataBits = 8
		SerialPort1.Open()
		txtCurrentComPort.Text = PortNum
		txtCurrentBaudRate.Text = BaudRate
	End Sub

	Private Sub ClearRegisterNames()
		' Every label is reset, and only the boxes that the product's registers use are shown.
		For I = 0 To RegistersCount
			lblArray(I).Visible = I <= DUTRegistersCount
			txtBoxArray(I).Visible = I <= DUTRegistersCount
			lblArray(I).Text = ""
			If I < 16 Then
				lblArray(I).Text = "0" & I.ToString("X") & "h" & ": "
			Else
				lblArray(I).Text = "" & I.ToString("X") & "h" & ": "
			End If
			Application.DoEvents()
		Next I
	End Sub

	Private Sub SetupRegistersControls()
		' One box for each register of the product with the most, XGA (DUTRegistersCount 60).
		RegistersCount = 60
		Dim I As Integer
		Dim LabelLeft As Integer = 0
		Dim LabelTop As Integer = 8

		ReDim lblArray(RegistersCount)

		' Labels are 20 high and start at Top 8, so a column wraps once Top passes 420. Labels 0
		' to 20 sit at Tops 8 through 408. Label 21 would land at 428, so it starts a new column
		' at Left 0+90+60=150.
		For I = 0 To RegistersCount
			lblArray(I) = New Label
			lblArray(I).BorderStyle = BorderStyle.Fixed3D
			lblArray(I).Width = 90
			lblArray(I).Height = 20
			If I < 16 Then
				lblArray(I).Text = "0" & I.ToString("X") & "h" & ": "
			Else
				lblArray(I).Text = "" & I.ToString("X") & "h" & ": "
			End If

			If LabelTop > 420 Then
				LabelTop = 8
				LabelLeft = LabelLeft + lblArray(I).Width + 60
			End If

			lblArray(I).Top = LabelTop
			lblArray(I).Left = LabelLeft
			LabelTop = LabelTop + lblArray(I).Height
			PanelRegisters.Controls.Add(lblArray(I))
			Application.DoEvents()
		Next

		LabelLeft = 95
		LabelTop = 8
		ReDim txtBoxArray(RegistersCount)
		' The text boxes are laid out in a second pass with their own Top counter and Left offset
		' of 95, beside the label column.
		For I = 0 To RegistersCount
			txtBoxArray(I) = New TextBox
			txtBoxArray(I).Width = 25
			txtBoxArray(I).Height = 24
			txtBoxArray(I).BackColor = Color.Aqua
			txtBoxArray(I).Text = "00"
			If LabelTop > 420 Then
				LabelTop = 8
				LabelLeft = LabelLeft + lblArray(I).Width + 65
			End If

			txtBoxArray(I).Top = LabelTop
			txtBoxArray(I).Left = LabelLeft
			LabelTop = LabelTop + txtBoxArray(I).Height
			PanelRegisters.Controls.Add(txtBoxArray(I))
			Application.DoEvents()
		Next



	End Sub

	''' <summary>
	''' The same two-pass layout as the register grid, for six FPGA labels and boxes (indices 0 to
	''' 5).
	''' </summary>
	Private Sub SetupFPGARegistersControls()
		Dim FPGARegistersCount As Integer = 5
		Dim J As Integer
		Dim LabelLeft As Integer = 0
		Dim LabelTop As Integer = 8

		ReDim lblFPGAArray(FPGARegistersCount)

		For J = 0 To FPGARegistersCount
			lblFPGAArray(J) = New Label
			lblFPGAArray(J).BorderStyle = BorderStyle.Fixed3D
			lblFPGAArray(J).Width = 90
			lblFPGAArray(J).Height = 20
			If J < 16 Then
				lblFPGAArray(J).Text = "0" & J.ToString("X") & "h" & ": "
			Else
				lblFPGAArray(J).Text = "" & J.ToString("X") & "h" & ": "
			End If

			If LabelTop > 420 Then
				LabelTop = 8
				LabelLeft = LabelLeft + lblFPGAArray(J).Width + 30
			End If

			lblFPGAArray(J).Top = LabelTop
			lblFPGAArray(J).Left = LabelLeft
			LabelTop = LabelTop + lblFPGAArray(J).Height
			PanelFPGA.Controls.Add(lblFPGAArray(J))
			Application.DoEvents()
		Next

		LabelLeft = 90
		LabelTop = 8
		ReDim txtBoxFPGAArray(FPGARegistersCount)
		For J = 0 To FPGARegistersCount
			txtBoxFPGAArray(J) = New TextBox
			txtBoxFPGAArray(J).Width = 25
			txtBoxFPGAArray(J).Height = 24
			txtBoxFPGAArray(J).Text = "00"
			If LabelTop > 420 Then
				LabelTop = 8
				LabelLeft = LabelLeft + txtBoxFPGAArray(J).Width + 95
			End If

			txtBoxFPGAArray(J).Top = LabelTop
			txtBoxFPGAArray(J).Left = LabelLeft
			LabelTop = LabelTop + txtBoxFPGAArray(J).Height
			PanelFPGA.Controls.Add(txtBoxFPGAArray(J))
			Application.DoEvents()
		Next

	End Sub

	Private Sub SetupGammaRegistersControls()
		Dim GammaRegistersCount As Integer = 8
		Dim J As Integer
		Dim LabelLeft As Integer = 0
		Dim LabelTop As Integer = 8

		ReDim lblGammaArray(GammaRegistersCount)

		' Gamma labels show only the bare hex digit 0 to 8. The boxes are 35 wide to hold values
		' above 255 from SetLUT.
		For J = 0 To GammaRegistersCount
			lblGammaArray(J) = New Label
			lblGammaArray(J).BorderStyle = BorderStyle.Fixed3D
			lblGammaArray(J).Width = 90
			lblGammaArray(J).Height = 20
			lblGammaArray(J).Text = J.ToString("X")

			If LabelTop > 420 Then
				LabelTop = 8
				LabelLeft = LabelLeft + lblGammaArray(J).Width + 30
			End If

			lblGammaArray(J).Top = LabelTop
			lblGammaArray(J).Left = LabelLeft
			LabelTop = LabelTop + lblGammaArray(J).Height
			PanelGamma.Controls.Add(lblGammaArray(J))
			Application.DoEvents()
		Next

		LabelLeft = 90
		LabelTop = 8
		ReDim txtBoxGammaArray(GammaRegistersCount)
		For J = 0 To GammaRegistersCount
			txtBoxGammaArray(J) = New TextBox
			txtBoxGammaArray(J).Width = 35
			txtBoxGammaArray(J).Height = 24

			txtBoxGammaArray(J).Text = "00"
			If LabelTop > 420 Then
				LabelTop = 8
				LabelLeft = LabelLeft + txtBoxGammaArray(J).Width + 95
			End If

			txtBoxGammaArray(J).Top = LabelTop
			txtBoxGammaArray(J).Left = LabelLeft
			LabelTop = LabelTop + txtBoxGammaArray(J).Height
			PanelGamma.Controls.Add(txtBoxGammaArray(J))
			Application.DoEvents()
		Next

	End Sub

	Private Sub SetupVGNControls()
		Dim J As Integer
		Dim LabelLeft As Integer = 0
		Dim LabelTop As Integer = 8
		Dim vgnRegistersCount As Integer = 8

		' The arrays get nine elements, but the loops fill only indices 0 to 7, so element 8 stays
		' Nothing.
		ReDim lblVGNArray(vgnRegistersCount)

		For J = 0 To vgnRegistersCount - 1
			lblVGNArray(J) = New Label
			lblVGNArray(J).BorderStyle = BorderStyle.Fixed3D
			lblVGNArray(J).Width = 60
			lblVGNArray(J).Height = 20
			If J < 16 Then
				lblVGNArray(J).Text = "0" & J.ToString("X") & "h" & ": "
			Else
				lblVGNArray(J).Text = "" & J.ToString("X") & "h" & ": "
			End If

			If LabelTop > 420 Then
				LabelTop = 8
				LabelLeft = LabelLeft + lblVGNArray(J).Width + 30
			End If

			lblVGNArray(J).Top = LabelTop
			lblVGNArray(J).Left = LabelLeft
			LabelTop = LabelTop + lblVGNArray(J).Height
			PanelVGN.Controls.Add(lblVGNArray(J))
			Application.DoEvents()
		Next


		LabelLeft = 65
		LabelTop = 8
		ReDim txtBoxVGNArray(vgnRegistersCount)
		For J = 0 To vgnRegistersCount - 1
			txtBoxVGNArray(J) = New TextBox
			txtBoxVGNArray(J).Width = 55
			txtBoxVGNArray(J).Height = 24
			txtBoxVGNArray(J).Text = "00"
			If LabelTop > 420 Then
				LabelTop = 8
				LabelLeft = LabelLeft + txtBoxVGNArray(J).Width + 65
			End If

			txtBoxVGNArray(J).Top = LabelTop
			txtBoxVGNArray(J).Left = LabelLeft
			LabelTop = LabelTop + txtBoxVGNArray(J).Height
			PanelVGN.Controls.Add(txtBoxVGNArray(J))
			Application.DoEvents()
		Next

	End Sub

	''' <summary>
	''' Runs on the serial port's thread. Nothing is read until at least ExpectedByteCount bytes are
	''' waiting, so a shorter reply stays in the driver buffer until more arrives.
	''' </summary>
	Private Sub SerialPort1_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
		Dim BytesToReadCount As Integer
		BytesToReadCount = SerialPort1.BytesToRead

		If BytesToReadCount < ExpectedByteCount Then Exit Sub

		Dim buf(BytesToReadCount - 1) As Byte
		SerialPort1.Read(buf, 0, BytesToReadCount)

		Dim stringBuilder As New System.Text.StringBuilder(buf.Length * 4)
		Dim b As Byte

		' Each byte becomes two uppercase hex digits and a space. Bytes 0x41, 0x0A, 0x0D give "41
		' 0A 0D ", which is the form the polling loops search for "0A 0D" and take the first two
		' characters from.
		For Each b In buf
			stringBuilder.Append(Convert.ToString(b, 16).PadLeft(2, "0"c).PadRight(3, " "c))
			Application.DoEvents()
		Next

		ReceivedText(stringBuilder.ToString().ToUpper)
		RxString = stringBuilder.ToString().ToUpper
	End Sub

	Private Sub ReceivedByte(ByVal [text] As String)
		rtbReceived.Text = [text]
	End Sub
	''' <summary>
	''' Calls from the serial thread are re-posted to the UI thread through Invoke with a
	''' SetTextCallback. The UI-thread call then sets rtbReceived directly.
	''' </summary>
	Private Sub ReceivedText(ByVal [text] As String)
		' InvokeRequired required compares the thread ID of the

		' calling thread to the thread ID of the creating thread.

		' If these threads are different, it returns true.
		If Me.rtbReceived.InvokeRequired Then
			Dim d As New SetTextCallback(AddressOf ReceivedText)
			Me.Invoke(d, New Object() {[text]})
		Else
			rtbReceived.Text = [text]
		End If
	End Sub

	Private Sub cmbPort_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
		' SerialPort refuses a PortName change while open, so the name is updated only when the
		' port is closed.
		If SerialPort1.IsOpen = True Then
			MsgBox("Valid only if port is Closed", MsgBoxStyle.Critical)
		Else
			SerialPort1.PortName = cmbPort.Text
		End If
	End Sub

	Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
	End Sub

	''' <summary>
	''' Sends 'e' and 'm', then for addresses 0 to &amp;H400 sends 'H' and 'J' with the low byte and
	''' '8' with the high byte. For example, &amp;H123 sends &amp;H23, &amp;H23 and 1. It then
	''' re-sends 'e' and 'm' and reads back every address, appending each value to txtSoftMesg.
	''' </summary>
	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		If IsProductSelected = 0 Then Exit Sub
		Dim I As Integer
		Dim str As String

		Dim dat(9) As Byte

		If SerialPort1.IsOpen = False Then
			SerialPort1.Open()
		End If
		DisableBtns()
		gbx2.Enabled = True

		dat(0) = Asc("e")
		SerialPort1.Write(dat, 0, 1)
		Application.DoEvents()
		Sleep(60)

		dat(0) = Asc("m")
		SerialPort1.Write(dat, 0, 1)
		Application.DoEvents()
		Sleep(60)


		For I = 0 To &H400
			dat(0) = Asc("H")
			dat(1) = I Mod &H100
			SerialPort1.Write(dat, 0, 2)
			Application.DoEvents()
			Sleep(10)

			dat(0) = Asc("J")
			dat(1) = I Mod &H100
			SerialPort1.Write(dat, 0, 2)
			Sleep(10)
			Application.DoEvents()

			dat(0) = Asc("8")
			dat(1) = I \ &H100
			SerialPort1.Write(dat, 0, 2)
			Sleep(10)
			Application.DoEvents()

		Next

		txtBoxArray(0).Text = "00"
		txtNumLot.Text = ""
		txtNumWafer.Text = ""
		txtNumSerial.Text = ""
		Application.DoEvents()

		dat(0) = Asc("e")
		SerialPort1.Write(dat, 0, 1)
		Application.DoEvents()
		Sleep(60)

		dat(0) = Asc("m")
		SerialPort1.Write(dat, 0, 1)
		Application.DoEvents()
		Sleep(60)


		For I = 0 To &H400
			str = ReadOLEDSerialSXGA(I)
			txtSoftMesg.Text = txtSoftMesg.Text & Val(str) & " "
			Sleep(5)
			Application.DoEvents()
		Next

		EnableBtns()
	End Sub

	''' <summary>
	''' Returns 0 without sending anything while another read holds SerialTransmissionFlag.
	''' Otherwise it sends 'H' with the low address byte and '9' with the high byte, then waits for
	''' a terminated reply. The RegAddr=0 branch sends the same bytes the general branch would give
	''' for 0.
	''' </summary>
	Private Function ReadOLEDSerialSXGA(ByVal RegAddr As Integer) As Byte
		If SerialTransmissionFlag = True Then Return 0
		SerialTransmissionFlag = True
		Dim ByteReadBack As Byte

		ExpectedByteCount = 3
		Dim dat(2) As Byte

		If RegAddr = 0 Then

			dat(0) = Asc("H")
			dat(1) = 0
			SerialPort1.Write(dat, 0, 2)
			Sleep(10)
			Application.DoEvents()

			dat(0) = Asc("9")
			dat(1) = 0
			SerialPort1.Write(dat, 0, 2)
			Sleep(10)
			Application.DoEvents()
		Else
			dat(0) = Asc("H")
			dat(1) = RegAddr Mod &H100
			SerialPort1.Write(dat, 0, 2)
			Sleep(10)
			Application.DoEvents()

			dat(0) = Asc("9")
			dat(1) = RegAddr \ &H100
			SerialPort1.Write(dat, 0, 2)
			Sleep(10)
			Application.DoEvents()
		End If
		Dim tempchararray() As Char
		Dim temp As String
		' RxString and the counter are cleared before the wait so that an earlier reply can't
		' satisfy it. When _100msCounter exceeds 4, the result comes from CheckSerialResponseTime
		' instead.
		RxString = ""
		_100msCounter = 0
		Do Until RxString.Contains("0A" & " " & "0D")
			Application.DoEvents()
			If _100msCounter > 4 Then
				Return Hex2Dec(CheckSerialResponseTime)
			End If
		Loop

		' The value read is the first byte of the reply, as its two hex characters passed through
		' Hex2Dec. For "41 0A 0D " this is "41".
		tempchararray = RxString.ToCharArray(0, 2)
		temp = New String(tempchararray)

		ByteReadBack = Hex2Dec(temp)
		SerialTransmissionFlag = False
		Return ByteReadBack
	End Function

	''' <summary>
	''' Sends 'O', 'M' and 'e', then maps addresses by range. Addresses 0-4 go to the serial number
	''' and 5-28 to register boxes 0-23. Addresses 29-34 go to the lot number and 35-38 to the wafer
	''' number. Addresses 39 to 141 only pause.
	''' </summary>
	Private Sub btnReadEEPROMFLEX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		If IsProductSelected = 0 Then Exit Sub
		Dim I As Integer
		Dim Dat(9) As Byte
		If SerialPort1.IsOpen = False Then
			SerialPort1.Open()
		End If
		DisableBtns()
		gbx2.Enabled = True

		txtBoxArray(0).Text = "00"
		txtNumLot.Text = ""
		txtNumWafer.Text = ""
		txtNumSerial.Text = ""
		Application.DoEvents()

		Dat(0) = Asc("O")
		SerialPort1.Write(Dat, 0, 1)
		Application.DoEvents()
		Sleep(60)

		Dat(0) = Asc("M")
		SerialPort1.Write(Dat, 0, 1)
		Application.DoEvents()
		Sleep(60)

		Dat(0) = Asc("e")
		SerialPort1.Write(Dat, 0, 1)
		Application.DoEvents()
		Sleep(60)


		For I = 0 To 141
			If I = 0 Then
				txtSoftMesg.Text = Chr(ReadOLEDSerialSXGA(0))
			End If
			If I < 5 Then
				txtNumSerial.Text = txtNumSerial.Text & Chr(Hex2Dec(ReadOLEDEEPROMSXGA(I)))
			End If
			If I > 28 And I < 35 Then
				txtNumLot.Text = txtNumLot.Text & Chr(ReadOLEDSerialSXGA(I))
			End If
			If I > 34 And I < 39 Then
				txtNumWafer.Text = txtNumWafer.Text & Chr(ReadOLEDSerialSXGA(I))
			End If
			If I > 4 And I < 29 Then
				txtBoxArray(I - 5).Text = ReadOLEDEEPROMSXGA(I)
				Call txtBoxChangeBackColor(I - 5)
			End If
			' Addresses 12, 20 and 21 already fall in the 5-28 range, so they are read a second
			' time into boxes 7, 15 and 16.
			If I = 12 Or I = 20 Or I = 21 Then
				txtBoxArray(I - 5).Text = ReadOLEDEEPROMSXGA(I)
				Call txtBoxChangeBackColor(I - 5)
			End If

			Sleep(60)
			Application.DoEvents()
		Next
		ScanDirection = 0   ' 0=E2prom Register address, H=serial address
		FlagFailCodeEntered = False
		EnableBtns()
	End Sub

	''' <summary>
	''' The expected lengths match the read ranges: 6 lot characters (29-34), 4 wafer characters
	''' (35-38) and 5 serial characters (0-4). Each failed check shows its own message box.
	''' </summary>
	Private Sub checkValidSerialInfo()
		If txtNumLot.Text.Length <> 6 Then
			MessageBox.Show("Lot # is incorrect, return unit to displaycheck station")
		End If

		If txtNumWafer.Text.Length <> 4 Then
			MessageBox.Show("Wafer # is incorrect, return unit to displaycheck station")
		End If

		If txtNumSerial.Text.Length <> 5 Then
			MessageBox.Show("Serial # is incorrect, return unit to displaycheck station")
		End If

	End Sub

	''' <summary>
	''' The color follows the shared lastcolor flag. Only a call with index 66 flips it, so later
	''' calls use the other color.
	''' </summary>
	Private Sub txtBoxChangeBackColor(ByVal i As Integer)

		If lastcolor = False Then
			txtBoxArray(i).BackColor = Color.Aqua
		ElseIf lastcolor = True Then
			txtBoxArray(i).BackColor = Color.GreenYellow
		End If

		If i = 66 Then
			If lastcolor = False Then
				lastcolor = True
			Else
				lastcolor = False
			End If
		End If
	End Sub

	''' <summary>
	''' Sends 'e' twice and 'M', clears the boxes, then for addresses 0 to 46 sends 'H' with the
	''' address and 'r' for each read. The address ranges map to the fields in the same way as in
	''' btnReadEEPROMFLEX_Click. Addresses 39 to 46 are read, but no branch displays them.
	''' </summary>
	Private Sub EEPROMRead()
		Dim I As Integer
		Dim Dat(9) As Byte

		If SerialPort1.IsOpen = False Then
			SerialPort1.Open()
		End If
		' Both buffers are emptied so that leftover bytes can't end the first wait early.
		SerialPort1.DiscardInBuffer()
		SerialPort1.DiscardOutBuffer()
		DisableBtns()
		ExpectedByteCount = 3
		For I = 0 To 1
			Dat(0) = Asc("e")
			SerialPort1.Write(Dat, 0, 1)
			Sleep(60)
		Next

		Dat(0) = Asc("M")
		SerialPort1.Write(Dat, 0, 1)
		Sleep(60)

		For I = 0 To 23
			txtBoxArray(I).Text = ""
		Next
		txtNumLot.Text = ""
		txtNumWafer.Text = ""
		txtNumSerial.Text = ""
		txtSoftMesg.Text = ""
		Sleep(60)

		For I = 0 To 46
			Dat(0) = Asc("H")
			Dat(1) = I
			SerialPort1.Write(Dat, 0, 2)
			Sleep(30)

			Dat(0) = Asc("r")
			SerialPort1.Write(Dat, 0, 1)
			RxString = ""
			_100msCounter = 0
			Do Until RxString.Contains("0A" & " " & "0D")
				Application.DoEvents()
				' If no terminator arrives before the counter passes 2, the reading stops here. The
				' remaining addresses are not read; the port is closed and the buttons enabled below.
				If _100msCounter > 2 Then
					Exit For
				End If
			Loop

			' Register boxes receive the raw two hex characters. The serial, lot and wafer fields
			' receive the character whose code is Hex2Dec of those characters.
			Dim tempchararray(1) As Char
			Dim temp As String
			tempchararray = RxString.ToCharArray(0, 2)
			temp = New String(tempchararray)

			If I < 5 Then
				txtNumSerial.Text = txtNumSerial.Text & Chr(Hex2Dec(temp))
			ElseIf I < 29 And I > 4 Then
				txtBoxArray(I - 5).Text = temp
			ElseIf I > 28 And I < 35 Then
				txtNumLot.Text = txtNumLot.Text & Chr(Hex2Dec(temp))
			ElseIf I > 34 And I < 39 Then
				txtNumWafer.Text = txtNumWafer.Text & Chr(Hex2Dec(temp))
			End If
		Next

		' The port is closed after the reading, so the next read opens it again.
		If SerialPort1.IsOpen = True Then
			SerialPort1.Close()
		End If
		Application.DoEvents()
		EnableBtns()
	End Sub

End Class
