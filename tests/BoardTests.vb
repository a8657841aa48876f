''' <summary>
''' The jobs that need the board, through frmMain and the board stand-in on a pty (BOARD_PORT), with
''' the serial event pump running. One form stays connected to the board for these tests.
''' </summary>
<Collection("frmMain")>
Public Class BoardTests
    Private Shared Connected As Harness
    Private ReadOnly Main As Harness

    Public Sub New()
        If Connected Is Nothing Then
            Connected = New Harness()
            Connected.ChoosePort(Harness.BoardPort)
        End If
        Main = Connected
        If Main.Form.GetDUT() <> "SXGA" Then Main.Click("btnProdSXGA096")
        ' The board's register bank, as after its start.
        Main.Send(AscW("O"c))
        Harness.TakeMessages()
    End Sub

    ''' <summary>The lines the board logs while work runs.</summary>
    Private Shared Function Logged(ByVal work As Action) As String()
        Dim Before As Integer = Harness.BoardLog().Length
        work()
        Thread.Sleep(200)
        Return Harness.BoardLog().Skip(Before).ToArray()
    End Function

    <Fact>
    Public Sub ChoosingThePortOpensItAt38400ForSxgaAnd9600ForOtherProducts()
        Dim Sxga As New Harness()
        Sxga.ChoosePort(Harness.BoardPort)
        Assert.Equal(Harness.BoardPort, Sxga.Text("txtCurrentComPort"))
        Assert.Equal("38400", Sxga.Text("txtCurrentBaudRate"))
        Assert.True(Sxga.Ui(Function() Sxga.Control(Of Button)("btnReadRegisters").Enabled))
        Dim Wuxga As New Harness()
        Wuxga.Click("btnProdWUXGA")
        Wuxga.ChoosePort(Harness.BoardPort)
        Assert.Equal("9600", Wuxga.Text("txtCurrentBaudRate"))
    End Sub

    <Fact>
    Public Sub ReadFwVersion()
        Main.Click("ReadFW")
        Assert.Equal("2.3", Main.Text("txtFWversion"))
    End Sub

    <Fact>
    Public Sub ReadRegistersFillsTheGridThenBrightness()
        Dim Written As String() = Enumerable.Range(0, 48).Select(Function(i) ((i * 7 + 1) Mod 128).ToString("X2")).ToArray()
        Main.SetTexts("txtBoxArray", Written)
        Main.Click("btnWriteRegisters")
        Main.SetTexts("txtBoxArray", Enumerable.Repeat("", 48).ToArray())
        Main.Click("btnReadRegisters")
        Dim Read As String() = Main.Texts("txtBoxArray", 47)
        ' 0 and 23 are not written (bank select, save as default), 20 is the temperature sensor.
        For i As Integer = 1 To 47
            If i <> 20 And i <> 23 Then Assert.Equal(Written(i), Read(i))
        Next
        Assert.Equal("82", Read(20))
        Assert.Equal(CStr((15 * 7 + 1) Mod 128), Main.Text("txtBRT1"))
        Assert.Equal((16 * 7 + 1) Mod 128, Main.Ui(Function() Main.Control(Of ScrollBar)("scrlBRT2").Value))
    End Sub
End Class
