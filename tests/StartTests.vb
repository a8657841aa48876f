<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>What the program does without a board: start, product choice, defaults file, gamma defaults, Program's refusals.</summary>
<Collection("frmMain")>
Public Class StartTests

    ''' <summary>
    ''' Path of a product's defaults file: for SXGA, StartupPath &amp; "\SXGA.txt".
    ''' </summary>
    Private Shared Function DefaultsFile(ByVal product As String) As String
        Return Application.StartupPath & "\" & product & ".txt"
    End Function

    <Fact>
    Public Sub StartShowsSxgaGridGammaLutAndPorts()
        ' Without a defaults file, the start must report it and keep built-in values.
        File.Delete(DefaultsFile("SXGA"))
        Harness.TakeMessages()
        Dim Main As New Harness()
        Assert.Equal("SXGA", Main.Form.GetDUT())
        ' LawnGreen marks the chosen product's button.
        Assert.Equal(Color.LawnGreen, Main.Ui(Function() Main.Control(Of Button)("btnProdSXGA096").BackColor))
        Assert.Contains("Defaults file does not exist. Save to file for a custom set of default values.", Harness.TakeMessages())
        Dim Labels As Label() = Main.Field("lblArray")
        Dim Boxes As TextBox() = Main.Field("txtBoxArray")
        ' SXGA shows 48 boxes, registers 0 to 2Fh.
        Assert.Equal(48, Main.Ui(Function() Boxes.Count(Function(b) b.Visible)))
        Assert.All(Main.Texts("txtBoxArray", 47), Sub(t) Assert.Equal("00", t))
        ' Labels read "two hex digits, h:, name". Register 15 (0Fh) is IDRF, and 47 (2Fh) has no
        ' name.
        Assert.Equal("0Fh: IDRF", Main.Ui(Function() Labels(15).Text))
        Assert.Equal("10h: DIMCTL", Main.Ui(Function() Labels(16).Text))
        Assert.Equal("2Fh: ", Main.Ui(Function() Labels(47).Text))
        ' The nine gamma boxes hold 0 to 1024 in steps of 128. Without a last index, Texts takes
        ' every box.
        Assert.Equal({"0", "128", "256", "384", "512", "640", "768", "896", "1024"}, Main.Texts("txtBoxGammaArray"))
        Assert.Equal(IO.Ports.SerialPort.GetPortNames(), Main.Ui(Function() Main.Control(Of ComboBox)("cmbPort").Items.Cast(Of String).ToArray()))
    End Sub

    <Fact>
    Public Sub ProductChoiceSetsCountNamesAndDefaultsWithOneNameALabel()
        Dim Main As New Harness()
        Dim Labels As Label() = Main.Field("lblArray")
        Dim Boxes As TextBox() = Main.Field("txtBoxArray")
        ' Each tuple is button, DUT name, last register index and IDRF index. WUXGA shows 58 boxes
        ' with IDRF at 19 ("13h") and DIMCTL at 20 ("14h").
        For Each Product In {("btnProdWUXGA", "WUXGA", 57, 19), ("btnProdDSVGA", "DSVGA", 59, 20), ("btnProdSXGA096", "SXGA", 47, 15)}
            ' 61 boxes of 7E, so the product choice must visibly reset them to 00.
            Main.SetTexts("txtBoxArray", Enumerable.Repeat("7E", 61).ToArray())
            Main.Click(Product.Item1)
            Assert.Equal(Product.Item2, Main.Form.GetDUT())
            Assert.Equal(Product.Item3 + 1, Main.Ui(Function() Boxes.Count(Function(b) b.Visible)))
            Assert.All(Main.Texts("txtBoxArray", Product.Item3), Sub(t) Assert.Equal("00", t))
            Assert.Equal(Product.Item4.ToString("X2") & "h: IDRF", Main.Ui(Function() Labels(Product.Item4).Text))
            Assert.Equal((Product.Item4 + 1).ToString("X2") & "h: DIMCTL", Main.Ui(Function() Labels(Product.Item4 + 1).Text))
        Next
        ' A label keeps one name however often the product changes, and none that another product gave it.
        Main.Click("btnProdXGA")
        ' A second click of the same product must not add a second name to the label.
        Main.Click("btnProdXGA")
        ' Register 26 is 1Ah.
        Assert.Equal("1Ah: IDRF", Main.Ui(Function() Labels(26).Text))
        Main.Click("btnProdSXGA096")
        ' SXGA gives label 26 no name, so XGA's name must not stay.
        Assert.Equal("1Ah: ", Main.Ui(Function() Labels(26).Text))
    End Sub

    <Fact>
    Public Sub StoreDefaultsThenLoadDefaultsGivesTheStoredGrid()
        Dim Main As New Harness()
        Try
            ' Hex(i + 16) gives two digits for every register: "10" for i = 0 up to "3F" for i =
            ' 47.
            Dim Stored As String() = Enumerable.Range(0, 48).Select(Function(i) Hex(i + 16)).ToArray()
            ' What the message box holds is stored too, but it does not shift the registers.
            Main.SetText("txtSoftMesg", "Bench 2" & vbCrLf & "Calibrated")
            Main.SetTexts("txtBoxArray", Stored)
            Harness.TakeMessages()
            Main.Click("btnWriteFile")
            ' The harness answers Yes to this question, so the file is written.
            Assert.Equal({"Are you sure about changing default registers?"}, Harness.TakeMessages())
            Assert.True(File.Exists(DefaultsFile("SXGA")))
            ' Zeroed, so the load must restore Stored.
            Main.SetTexts("txtBoxArray", Enumerable.Repeat("00", 48).ToArray())
            Main.Click("btnOpenFile")
            Assert.Equal(Stored, Main.Texts("txtBoxArray", 47))
            ' The start loads the product's stored set.
            Assert.Equal(Stored, New Harness().Texts("txtBoxArray", 47))
        Finally
            ' The file is removed, so other tests start without it.
            File.Delete(DefaultsFile("SXGA"))
        End Try
    End Sub

    <Fact>
    Public Sub LoadDefaultsWithoutAFileSaysSoAndLoadsBuiltInValues()
        Dim Main As New Harness()
        ' Deleted after the form has started, so only the click below looks for the file.
        File.Delete(DefaultsFile("SXGA"))
        Main.SetTexts("txtBoxArray", Enumerable.Repeat("5A", 24).ToArray())
        Harness.TakeMessages()
        Main.Click("btnOpenFile")
        Assert.Equal({"Defaults file does not exist. Save to file for a custom set of default values."}, Harness.TakeMessages())
        ' The built-in values replace the 5A in boxes 0 to 23.
        Assert.All(Main.Texts("txtBoxArray", 23), Sub(t) Assert.Equal("00", t))
    End Sub

    <Fact>
    Public Sub GammaDefaultsLoadTheLinearLut()
        Dim Main As New Harness()
        ' Sevens, so the defaults must visibly replace them.
        Main.SetTexts("txtBoxGammaArray", Enumerable.Repeat("7", 9).ToArray())
        Main.Click("LoadDefaultGamma")
        Assert.Equal({"0", "128", "256", "384", "512", "640", "768", "896", "1024"}, Main.Texts("txtBoxGammaArray"))
    End Sub

    <Fact>
    Public Sub ProgramRefusesWithoutPortAndAFileThatIsNotHex()
        Dim Main As New Harness()
        Harness.TakeMessages()
        ' With no port chosen, Program refuses before it looks at any file.
        Main.Click("Program")
        Assert.Equal({"Select a Comm Port First."}, Harness.TakeMessages())
        Dim Dialog As OpenFileDialog = Main.Field("_OpenFileDialog1")
        Main.Ui(Sub()
                    ' A port name and a .bin file get past the port check, so the file check
                    ' refuses next.
                    Main.Control(Of ComboBox)("cmbPort").Text = "/dev/ttyUSB-none"
                    Dialog.FileName = "/tmp/firmware.bin"
                End Sub)
        Main.Click("Program")
        Assert.Equal({"Invalid file"}, Harness.TakeMessages())
        ' The refused file is not shown.
        Assert.Equal("", Main.Text("ProgramFileTextBox"))
    End Sub

    <Fact>
    Public Sub LoadHexFileFillsMemAtTheRecordAddressesAndLeavesTheRestErased()
        Dim Main As New Harness()
        Harness.TakeMessages()
        ' No .hex ending here, since LoadHexFile is called directly and not through Program.
        Dim HexFile As String = Path.GetTempFileName()
        ' Segment 0100h puts the next record at 1010h; linear 0001h is past the image and ends the load.
        File.WriteAllLines(HexFile, {":0400C000DEADBEEFC8", ":02010000AA5500", ":020000020100FB", ":020010001234A8", ":020000040001F9", ":02000000CAFE36", ":00000001FF"})
        ' Runs the form's LoadHexFile by reflection on the form's thread.
        Main.Invoke("LoadHexFile", HexFile)
        Dim Mem As Byte() = Main.Form.mem
        ' The four bytes land at C0h to C3h, and the FF bytes at BFh and C4h stay erased.
        Assert.Equal(New Byte() {&HFF, &HDE, &HAD, &HBE, &HEF, &HFF}, Mem.Skip(&HBF).Take(6).ToArray())
        Assert.Equal(New Byte() {&HAA, &H55}, Mem.Skip(&H100).Take(2).ToArray())
        ' Segment 0100h × 16 + 10h gives 1010h.
        Assert.Equal(New Byte() {&H12, &H34}, Mem.Skip(&H1010).Take(2).ToArray())
        Assert.Empty(Harness.TakeMessages())
        ' A line without the leading colon makes the load fail.
        File.WriteAllLines(HexFile, {"0400C000DEADBEEFC8"})
        Main.Invoke("LoadHexFile", HexFile)
        Assert.Equal({"Error loading hex file"}, Harness.TakeMessages())
        File.Delete(HexFile)
    End Sub
End Class
