''' <summary>
''' What the program does with the board, through frmMain and the board stand-in on a pty (BOARD_PORT), with
''' the serial event pump running. One form stays connected to the board for these tests.
''' </summary>
<Collection("frmMain")>
Public Class BoardTests
    Private Shared Connected As Harness
    Private ReadOnly Main As Harness

    ''' <summary>
    ''' xUnit builds a new BoardTests for each Fact, so this constructor runs before every test.
    ''' Only the first run creates the shared form and chooses the port; every run then reuses that
    ''' form and resets it to a known state.
    ''' </summary>
    Public Sub New()
        If Connected Is Nothing Then
            Connected = New Harness()
            Connected.ChoosePort(Harness.BoardPort)
        End If
        Main = Connected
        Main.Activate()
        ' Later tests switch the product, so SXGA is chosen again whenever the form shows another
        ' product.
        If Main.Form.GetDUT() <> "SXGA" Then Main.Click("btnProdSXGA096")
        ' Another form may have set the port's baud rate: reopen it at this form's, and select the
        ' board's register bank, as after its start.
        Main.ClosePort()
        ' ClosePort left the port closed, so Send opens it again before writing the byte, then
        ' waits 100 ms.
        Main.Send(AscW("O"c))
        ' Drops the messages raised during setup, so a test's TakeMessages sees only its own.
        Harness.TakeMessages()
    End Sub

    ''' <summary>Empties the first count boxes, clicks the read button and returns what it filled in.</summary>
    Private Function ReadInto(ByVal boxes As String, ByVal count As Integer, ByVal button As String) As String()
        ' Blanking first makes a box that the read leaves unfilled show "" and fail its
        ' comparison, instead of passing with an old value.
        Main.SetTexts(boxes, Enumerable.Repeat("", count).ToArray())
        Main.Click(button)
        ' Texts takes the last index, not a count: count 48 gives boxes 0 to 47.
        Return Main.Texts(boxes, count - 1)
    End Function

    ''' <summary>The lines the board logs while work runs.</summary>
    Private Shared Function Logged(ByVal work As Action) As String()
        ' Only lines added after this count are returned. The 200 ms pause lets lines that the
        ' board logs after the click returns reach the file before it is read.
        Dim Before As Integer = Harness.BoardLog().Length
        work()
        Thread.Sleep(200)
        Return Harness.BoardLog().Skip(Before).ToArray()
    End Function

    ''' <summary>
    ''' This test uses two new forms of its own, not the shared one, so each starts from the
    ''' program's initial state.
    ''' </summary>
    <Fact>
    Public Sub ChoosingThePortOpensItAt38400ForSxgaAnd9600ForOtherProducts()
        ' Both forms close their ports at the end: an open one would take the board's replies.
        Dim Sxga As New Harness()
        Try
            Sxga.ChoosePort(Harness.BoardPort)
            Assert.Equal(Harness.BoardPort, Sxga.Text("txtCurrentComPort"))
            Assert.Equal("38400", Sxga.Text("txtCurrentBaudRate"))
            ' Control state is read through Ui, on the form's own thread.
            Assert.True(Sxga.Ui(Function() Sxga.Control(Of Button)("btnReadRegisters").Enabled))
        Finally
            Sxga.ClosePort()
        End Try
        Dim Wuxga As New Harness()
        Try
            ' The product is chosen before the port, so the port opens at that product's rate.
            Wuxga.Click("btnProdWUXGA")
            Wuxga.ChoosePort(Harness.BoardPort)
            Assert.Equal("9600", Wuxga.Text("txtCurrentBaudRate"))
        Finally
            Wuxga.ClosePort()
        End Try
    End Sub

    <Fact>
    Public Sub ReadFwVersion()
        Main.Click("ReadFW")
        Assert.Equal("2.3", Main.Text("txtFWversion"))
    End Sub

    <Fact>
    Public Sub ReadRegistersFillsTheGridThenBrightness()
        ' Each register gets (i × 7 + 1) mod 128 as two hex digits. For example, i = 15 gives 106,
        ' "6A", and i = 16 gives 113, "71".
        Dim Written As String() = Enumerable.Range(0, 48).Select(Function(i) ((i * 7 + 1) Mod 128).ToString("X2")).ToArray()
        Main.SetTexts("txtBoxArray", Written)
        ' Writing first gives the board known values, so the read has something to compare.
        Main.Click("btnWriteRegisters")
        Dim Read As String() = ReadInto("txtBoxArray", 48, "btnReadRegisters")
        ' 0 and 23 are not written (bank select, save as default), 20 is the temperature sensor.
        For i As Integer = 1 To 47
            If i <> 20 And i <> 23 Then Assert.Equal(Written(i), Read(i))
        Next
        ' Register 20 comes from the board's sensor, not from Written, so it is compared with a
        ' fixed value.
        Assert.Equal("82", Read(20))
        ' The brightness box shows register 15 in decimal: 106, where the grid shows 6A.
        Assert.Equal(CStr((15 * 7 + 1) Mod 128), Main.Text("txtBRT1"))
        ' The bar takes register 16's value, 113.
        Assert.Equal((16 * 7 + 1) Mod 128, Main.Ui(Function() Main.Control(Of ScrollBar)("scrlBRT2").Value))
    End Sub

    <Fact>
    Public Sub WriteRegistersSendsTheGridToTheBoard()
        ' Register i gets (i × 5 + 3) mod 128. For example, i = 10 gives 53, 35h.
        Dim Grid As String() = Enumerable.Range(0, 48).Select(Function(i) ((i * 5 + 3) Mod 128).ToString("X2")).ToArray()
        ' Typed in lower case. The assertion at the end shows the program accepts it and leaves
        ' the boxes in upper case.
        Main.SetTexts("txtBoxArray", Grid.Select(Function(t) t.ToLower()).ToArray())
        Dim Log As String() = Logged(Sub() Main.Click("btnWriteRegisters"))
        For i As Integer = 1 To 47
            ' Hex gives upper case without a leading zero, as the board logs it. For example, i =
            ' 10 expects "write O A = 35".
            If i <> 23 Then Assert.Contains("write O " & Hex(i) & " = " & Hex((i * 5 + 3) Mod 128), Log)
        Next
        Assert.Contains("registers saved as default", Log)
        ' All 48 boxes read back as upper-case Grid, though they were typed in lower case.
        Assert.Equal(Grid, Main.Texts("txtBoxArray", 47))
    End Sub

    <Fact>
    Public Sub ReadBrightnessFillsBarsAndBoxes()
        ' Only registers 15 and 16 are nonzero, so the check below can tell them from the rest.
        Main.SetTexts("txtBoxArray", Enumerable.Range(0, 48).Select(Function(i) If(i = 15, "2A", If(i = 16, "15", "00"))).ToArray())
        Main.Click("btnWriteRegisters")
        Assert.Equal({"2A", "15"}, ReadInto("txtBoxArray", 48, "btnReadBRT").Skip(15).Take(2))
        ' The bars take the values in decimal: 2Ah is 42 and 15h is 21.
        Assert.Equal({42, 21}, Main.Ui(Function() {Main.Control(Of ScrollBar)("scrlBRT1").Value, Main.Control(Of ScrollBar)("scrlBRT2").Value}))
        Assert.Equal({"42", "21"}, {Main.Text("txtBRT1"), Main.Text("txtBRT2")})
    End Sub

    <Fact>
    Public Sub BrightnessBarsWriteTheirRegisterAndReadItBack()
        ' As after choosing the port, which leaves it closed.
        Main.ClosePort()
        ' Scroll raises the bar's Scroll event with the new value, then sets Value, as a real drag
        ' does.
        Dim Log As String() = Logged(Sub()
                                         Main.Scroll("scrlBRT1", 200)
                                         Main.Scroll("scrlBRT2", 100)
                                     End Sub)
        ' 200 is C8h and goes to register F (15). 100 is 64h and goes to register 10 (16).
        Assert.Contains("write O F = C8", Log)
        Assert.Contains("write O 10 = 64", Log)
        ' Texts up to 16, skipping 15, gives boxes 15 and 16.
        Assert.Equal({"C8", "64"}, Main.Texts("txtBoxArray", 16).Skip(15))
        Assert.Equal({"200", "100"}, {Main.Text("txtBRT1"), Main.Text("txtBRT2")})
    End Sub

    <Fact>
    Public Sub WriteGammaSendsTheNineValuesAndReadGammaReadsThemBack()
        Dim Gamma As String() = {"1000", "900", "800", "700", "600", "500", "400", "300", "1"}
        Main.SetTexts("txtBoxGammaArray", Gamma)
        Dim Log As String() = Logged(Sub() Main.Click("btnGammaWrite"))
        For i As Integer = 0 To 8
            ' Gamma values are logged in decimal, as typed, with their index 0 to 8.
            Assert.Contains("write gamma " & i & " = " & Gamma(i), Log)
        Next
        ' The latch must come after all nine writes, so it is the last line the click logs.
        Assert.Equal("gamma latched", Log.Last())
        Assert.Equal(Gamma, ReadInto("txtBoxGammaArray", 9, "btnGammaRead"))
    End Sub

    <Fact>
    Public Sub UpdateLutSendsTheLinearFlag()
        Assert.Contains("update LUT, linear 0", Logged(Sub() Main.Click("btnUpdateLUT")))
        ' Linearbtn toggles the flag. The click in Finally sets it back to 0 for the tests that
        ' share this form.
        Main.Click("Linearbtn")
        Try
            Assert.Contains("update LUT, linear 1", Logged(Sub() Main.Click("btnUpdateLUT")))
        Finally
            Main.Click("Linearbtn")
        End Try
    End Sub

    <Fact>
    Public Sub SetSystemGammaSendsItInHundredthsThenUpdatesTheLut()
        ' A gamma that one byte cannot hold is not sent, and does not block the next.
        Main.SetText("txtSystemGamma", "3")
        ' 3 becomes 300 hundredths, above a byte's 255, so only the LUT update is logged.
        Assert.Equal({"update LUT, linear 0"}, Logged(Sub() Main.Click("btnSetSystemGamma")))
        Main.SetText("txtSystemGamma", "2.2")
        ' 2.2 becomes 220, which fits in one byte.
        Dim Log As String() = Logged(Sub() Main.Click("btnSetSystemGamma"))
        ' The system gamma is sent before the LUT update.
        Assert.Equal({"system gamma 220", "update LUT, linear 0"}, Log)
    End Sub

    <Fact>
    Public Sub WriteFpgaWritesForWuxgaAndNothingForSxgaThenReadFpgaReadsThem()
        Dim Fpga As String() = {"11", "22", "33", "44", "55", "66"}
        Main.SetTexts("txtBoxFPGAArray", Fpga)
        ' The constructor left SXGA chosen, so this click sends nothing.
        Assert.Empty(Logged(Sub() Main.Click("btnFPGAWrite")))
        Main.Click("btnProdWUXGA")
        ' The six boxes are set again after the product change, so the write sends these values
        ' whatever the switch left in them.
        Main.SetTexts("txtBoxFPGAArray", Fpga)
        Dim Log As String() = Logged(Sub() Main.Click("btnFPGAWrite"))
        For i As Integer = 0 To 5
            ' Each FPGA value is logged with its index 0 to 5.
            Assert.Contains("frame H O " & i & " d " & Fpga(i) & " 0 -> " & Fpga(i) & " 0", Log)
        Next
        Main.Click("btnProdSXGA096")
        ' The read runs under SXGA and fills the six boxes with what WUXGA wrote.
        Assert.Equal(Fpga, ReadInto("txtBoxFPGAArray", 6, "btnFPGARead"))
    End Sub

    <Fact>
    Public Sub ReadVgnReadsTheEightChannels()
        Main.Click("btnVGNRead")
        ' Texts up to 7 gives the eight channels, each 17 more than the last.
        Assert.Equal({"256", "273", "290", "307", "324", "341", "358", "375"}, Main.Texts("txtBoxVGNArray", 7))
    End Sub

    <Fact>
    Public Sub EepromWriteRefusesASerialThatIsNot5LongThenWriteAndReadGiveBackSerialLotWaferAndRegisters()
        Main.SetText("txtNumSerial", "AB12")
        Dim Refused As String() = Logged(Sub() Main.Click("btnEEPROMWrite"))
        Assert.Equal("Serial Number NOT 5 characters long. " & vbCrLf, Main.Text("txtSoftMesg"))
        ' The refusal sends no write at all.
        Assert.DoesNotContain(Refused, Function(l) l.StartsWith("write"))
        ' Register i gets i × 9 + 2. For example, i = 23 gives 209, "D1".
        Dim Registers As String() = Enumerable.Range(0, 24).Select(Function(i) (i * 9 + 2).ToString("X2")).ToArray()
        Main.SetTexts("txtBoxArray", Registers)
        ' Typed in lower case; the read-back below expects "AB123".
        Main.SetText("txtNumSerial", "ab123")
        ' A lot beginning with L is written from its third character; what lot and wafer lack, as spaces.
        Main.SetText("txtNumLot", "L7PA3")
        Main.SetText("txtNumWafer", "W4")
        Dim Padded As String() = Logged(Sub() Main.Click("btnEEPROMWrite"))
        ' Addresses 29 to 38 hold ten bytes: six for the lot and four for the wafer. For example,
        ' a = 32 is the lot's fourth character, a space, so it expects "write e 20 = 20".
        For a As Integer = 29 To 38
            Assert.Contains("write e " & Hex(a) & " = " & Hex(AscW("PA3   W4  "(a - 29))), Padded)
        Next
        Main.SetText("txtNumLot", "E12345")
        Main.SetText("txtNumWafer", "W042")
        ' 513 tests both bytes: high 2, low 1.
        Dim Gamma As String() = {"1000", "900", "800", "700", "600", "500", "400", "300", "513"}
        Main.SetTexts("txtBoxGammaArray", Gamma)
        Dim Log As String() = Logged(Sub() Main.Click("btnEEPROMWrite"))
        ' Each gamma value takes two addresses from 117 on, high byte first; the date is month, day, century, year.
        For k As Integer = 0 To 8
            ' For k = 8, address 133 (85h) gets 513 \ 256 = 2, and 134 (86h) gets 513 mod 256 = 1.
            Assert.Contains("write e " & Hex(117 + 2 * k) & " = " & Hex(CInt(Gamma(k)) \ 256), Log)
            Assert.Contains("write e " & Hex(118 + 2 * k) & " = " & Hex(CInt(Gamma(k)) Mod 256), Log)
        Next
        Dim Written As Date = Today
        ' Addresses 136 to 139 (88h to 8Bh) hold month, day, Year \ 100 and Year mod 100.
        For Each Stored In {(136, Written.Month), (137, Written.Day), (138, Written.Year \ 100), (139, Written.Year Mod 100)}
            Assert.Contains("write e " & Hex(Stored.Item1) & " = " & Hex(Stored.Item2), Log)
        Next
        ' Boxes and Msgs are blanked, so what follows can only come from the EEPROM read.
        Main.SetTexts("txtBoxArray", Enumerable.Repeat("", 24).ToArray())
        Main.SetText("Msgs", "")
        Main.Click("btnReadEEPROM")
        Assert.Equal({"AB123", "E12345", "W042"}, {Main.Text("txtNumSerial"), Main.Text("txtNumLot"), Main.Text("txtNumWafer")})
        ' The 24 registers come back from the EEPROM, not from the boxes, which were blanked.
        Assert.Equal(Registers, Main.Texts("txtBoxArray", 23))
        Assert.Contains("0  SN: A", Main.Text("Msgs"))
        ' The listing shows register 15's value on its IDRF line.
        Assert.Contains("20 : IDRF , " & Registers(15), Main.Text("Msgs"))
    End Sub

    <Fact>
    Public Sub ReadTemperatureUsesTheSensorRegister()
        Main.Click("cmdReadBtn")
        Assert.Equal("11.37", Main.Text("txtCurrentTemp"))
    End Sub

    <Fact>
    Public Sub CalibrateWritesTheOffsetToRegister18()
        Main.SetText("txtCalibrationTemperature", "25")
        Dim Log As String() = Logged(Sub() Main.Click("CalibrateBtn"))
        ' 1.82 x 25 + 109 - 82h (130) = 24.5, rounded to 24.
        Assert.Contains("write O 12 = 18", Log)
        ' The offset 24 is 18h, so both the log and box 18 show "18".
        Assert.Equal("18", Main.Texts("txtBoxArray", 18)(18))
        ' Calibration reads the temperature again afterwards.
        Assert.Equal("11.37", Main.Text("txtCurrentTemp"))
        Assert.Equal("Temperature Sensor Calibration Complete." & vbNewLine, Main.Text("txtSoftMesg"))
    End Sub

    <Fact>
    Public Sub VariantFiveCalibratesAndReadsWithItsOwnFormula()
        ' Register 0 holds the board's variant; the program never writes it.
        Main.Send(AscW("H"c), 0, AscW("J"c), 5, AscW("W"c))
        Try
            Main.SetText("txtCalibrationTemperature", "25")
            Dim Log As String() = Logged(Sub() Main.Click("CalibrateBtn"))
            ' 1.82 x 25 + 227 - 130 = 142.5, rounded to 142 (8Eh).
            Assert.Contains("write O 12 = 8E", Log)
            Assert.Equal("98.8", Main.Text("txtCurrentTemp"))
            ' Blanked, so the read button must compute the same value itself.
            Main.SetText("txtCurrentTemp", "")
            Main.Click("cmdReadBtn")
            Assert.Equal("98.8", Main.Text("txtCurrentTemp"))
        Finally
            ' Register 0 is set back to 0 for the tests that follow.
            Main.Send(AscW("O"c), AscW("H"c), 0, AscW("J"c), 0, AscW("W"c))
        End Try
    End Sub

    <Fact>
    Public Sub ReadA2dShowsTheTwoByteValue()
        Main.Click("A2DReadbtn")
        Assert.Equal("300", Main.Text("A2Ddata"))
    End Sub

    <Fact>
    Public Sub TestI2cListsTheAddressesThatAnswer()
        ' Blanked, so the two lines below are the whole text.
        Main.SetText("txtSoftMesg", "")
        Main.Click("TestI2C")
        ' Each address is shown in hex, then decimal: A0h is 160 and A8h is 168.
        Assert.Equal("ADDRESS:  A0:160 DATA1:  50 DATA2:  01" & vbNewLine & "ADDRESS:  A8:168 DATA1:  51 DATA2:  02" & vbNewLine, Main.Text("txtSoftMesg"))
    End Sub

    <Fact>
    Public Sub ProgramSendsTheHexFilesPagesFromC0OnAndSkipsErasedOnes()
        ' The name gets a .hex ending, since Program refuses a file that is not hex.
        Dim HexFile As String = Path.GetTempFileName() & ".hex"
        File.WriteAllLines(HexFile, {":0400100001020304E2", ":0400C000DEADBEEFC8", ":02021000AA5541", ":00000001FF"})
        ' The harness cancels the file dialog, which keeps the FileName set here.
        Dim Dialog As OpenFileDialog = Main.Field("_OpenFileDialog1")
        Main.Ui(Sub() Dialog.FileName = HexFile)
        Main.SetText("Msgs", "")
        ' Update LUT, which waits for one byte, goes before it.
        Main.Click("btnUpdateLUT")
        Dim Log As String() = Logged(Sub() Main.Click("Program"))
        File.Delete(HexFile)
        Assert.Contains("bootloader connect", Log)
        ' Only pages C0 and 200 are sent, in that order. The record at 10h lies below C0, and
        ' pages that stay erased are skipped.
        Assert.Equal({"page C0 written", "page 200 written"}, Log.Where(Function(l) l.StartsWith("page")))
        Assert.Equal("Loading NEW code at Address: 000200" & vbCrLf & "   Write OK Finished." & vbNewLine, Main.Text("Msgs"))
        ' After programming, the port is back at 38400.
        Assert.Equal("38400", Main.Text("txtCurrentBaudRate"))
        ' A hex file that does not load is not programmed.
        File.WriteAllLines(HexFile, {":0400C000DEADBEEFC8", "0400C000DEADBEEFC8"})
        ' Clears messages, so the check below sees only this load's.
        Harness.TakeMessages()
        Assert.Empty(Logged(Sub() Main.Click("Program")))
        File.Delete(HexFile)
        Assert.Equal({"Error loading hex file"}, Harness.TakeMessages())
    End Sub

    <Fact>
    Public Sub WithoutAnswersEachWaitGivesUpAndTheButtonsComeBack()
        ' socat makes a pty linked at /dev/ttyUSB8 whose other end runs sleep, so nothing ever
        ' answers the form.
        Dim Silent As Process = Process.Start("socat", "pty,link=/dev/ttyUSB8,rawer,echo=0 EXEC:""sleep 300""")
        Try
            ' Waits up to 50 × 100 ms = 5 s for the link to appear.
            For i As Integer = 1 To 50
                If File.Exists("/dev/ttyUSB8") Then Exit For
                Thread.Sleep(100)
            Next
            Dim Unplugged As New Harness()
            Unplugged.ChoosePort("/dev/ttyUSB8")
            ' 5A marks the boxes that the failed read does not reach.
            Unplugged.SetTexts("txtBoxArray", Enumerable.Repeat("5A", 48).ToArray())
            Harness.TakeMessages()
            Unplugged.Click("btnReadRegisters")
            Assert.Equal({"Serial communication or device Issue, Confirm a good device is plugged in, then Check cables"}, Harness.TakeMessages())
            ' Boxes 0 to 2 become FF and box 3 keeps 5A, so the read stops before box 3.
            Assert.Equal({"FF", "FF", "FF", "5A"}, Unplugged.Texts("txtBoxArray", 3))
            ' Blanked, so a read that writes nothing leaves "".
            Unplugged.SetText("A2Ddata", "")
            Unplugged.Click("A2DReadbtn")
            Assert.Equal("", Unplugged.Text("A2Ddata"))
            Unplugged.Click("btnVGNRead")
            Assert.All(Unplugged.Texts("txtBoxVGNArray", 7), Sub(t) Assert.Equal("0", t))
            Unplugged.Click("btnReadEEPROM")
            ' Even after every wait has given up, the button is enabled again.
            Assert.True(Unplugged.Ui(Function() Unplugged.Control(Of Button)("btnReadRegisters").Enabled))
            ' Other products' register writes and FPGA reads give FF.
            Unplugged.Click("btnProdWUXGA")
            Unplugged.Scroll("scrlBRT1", 50)
            ' Register 19 is IDRF under WUXGA. The write fails and the box shows FF, while the
            ' brightness box still shows the bar's 50.
            Assert.Equal({"FF", "50"}, {Unplugged.Texts("txtBoxArray", 19)(19), Unplugged.Text("txtBRT1")})
            Unplugged.Click("btnFPGARead")
            Assert.All(Unplugged.Texts("txtBoxFPGAArray", 5), Sub(t) Assert.Equal("FF", t))
            ' A bootloader that does not answer leaves the port at 38400 again.
            Dim HexFile As String = Path.GetTempFileName() & ".hex"
            File.WriteAllLines(HexFile, {":0400C000DEADBEEFC8", ":00000001FF"})
            Dim Dialog As OpenFileDialog = Unplugged.Field("_OpenFileDialog1")
            Unplugged.Ui(Sub() Dialog.FileName = HexFile)
            Harness.TakeMessages()
            Unplugged.Click("Program")
            File.Delete(HexFile)
            Assert.Equal({"You must be connected to the bootloader first"}, Harness.TakeMessages())
            Assert.Equal("38400", Unplugged.Text("txtCurrentBaudRate"))
            ' Closes the port before the pty goes away.
            Unplugged.ClosePort()
        Finally
            Silent.Kill()
            File.Delete("/dev/ttyUSB8")
        End Try
    End Sub
End Class
