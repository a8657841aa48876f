''' <summary>
''' Board stand-in: plays the OLED drive board on the far end of a pty, so that frmMain's serial code
''' runs unchanged where no board exists. socat joins the pty (linked as /dev/ttyUSBn) to this
''' program's standard input and output; see stubs/with-board.sh. It keeps the board's state and
''' answers each command of shared/board-protocol.md from it, after a short delay, with exactly the
''' bytes the program reads. One line per command goes to standard error.
''' The baud rate that the program set tells the firmware (38400) from the bootloader (9600); it is
''' read from the port given as the first argument, which this program holds open but never reads.
''' The state at start: registers 0, FPGA registers 0, gamma 0, EEPROM and flash FFh, temperature
''' sensor (register 20) 82h, VGN of channel c = 100h + 11h * c, A2D 12Ch, firmware version 23h (2.3),
''' I2C devices at A0h (data 50h 01h) and A8h (data 51h 02h).
''' </summary>
Module Board

    Private Declare Function OpenPort Lib "libc" Alias "open" (ByVal path As String, ByVal flags As Integer) As Integer
    Private Declare Function tcgetattr Lib "libc" (ByVal fd As Integer, ByVal termios As Byte()) As Integer
    Private Declare Function cfgetospeed Lib "libc" (ByVal termios As Byte()) As UInteger
    Private Const B9600 As UInteger = 13
    Private Const ReplyDelay As Integer = 50

    Private Regs(255), SavedRegs(255), Fpga(255) As Byte
    Private Gamma(255) As Integer
    Private Eeprom(65535), Flash(131071) As Byte
    Private Vgn(7) As Integer
    Private A2D As Integer = &H12C
    Private FirmwareVersion As Byte = &H23
    Private SystemGamma, Linear As Byte
    Private ReadOnly I2C As New Collections.Generic.Dictionary(Of Byte, Byte()) From {{&HA0, {&H50, &H1}}, {&HA8, {&H51, &H2}}}

    Private Bank As Char = "O"c
    Private Address As Integer
    Private Data As Byte
    Private PortFd As Integer = -1
    Private BoardIn As Stream
    Private BoardOut As Stream

    Sub Main(ByVal args As String())
        For i As Integer = 0 To 7
            Vgn(i) = &H100 + &H11 * i
        Next
        Regs(20) = &H82
        For i As Integer = 0 To UBound(Eeprom) : Eeprom(i) = &HFF : Next
        For i As Integer = 0 To UBound(Flash) : Flash(i) = &HFF : Next
        If args.Length > 0 Then PortFd = OpenPort(args(0), 2 Or &H100)   ' O_RDWR | O_NOCTTY
        BoardIn = Console.OpenStandardInput()
        BoardOut = Console.OpenStandardOutput()
        Log("board ready on " & If(args.Length > 0, args(0), "stdio"))
        Do
            Dim Command As Integer = BoardIn.ReadByte()
            If Command < 0 Then Exit Do
            If Command = &H43 Then
                Frame()
            ElseIf Bootloader() Then
                BootloaderCommand(Command)
            Else
                FirmwareCommand(ChrW(Command))
            End If
        Loop
    End Sub

    ''' <summary>True while the program has set the port to the bootloader's 9600 baud.</summary>
    Private Function Bootloader() As Boolean
        If PortFd < 0 Then Return False
        Dim termios(255) As Byte
        Return tcgetattr(PortFd, termios) = 0 AndAlso cfgetospeed(termios) = B9600
    End Function

    Private Function NextByte() As Byte
        Dim b As Integer = BoardIn.ReadByte()
        If b < 0 Then End
        Return CByte(b)
    End Function

    Private Sub Reply(ByVal ParamArray bytes As Byte())
        Threading.Thread.Sleep(ReplyDelay)
        BoardOut.Write(bytes, 0, bytes.Length)
        BoardOut.Flush()
    End Sub

    Private Sub Log(ByVal text As String)
        Console.Error.WriteLine(text)
    End Sub

    Private Sub FirmwareCommand(ByVal Command As Char)
        Select Case Command
            Case "O"c, "F"c, "e"c
                Bank = Command
                Log("bank " & Command)
            Case "H"c
                Address = NextByte()
                Log("address " & Hex(Address))
            Case "9"c
                Address = NextByte() * 256 + (Address Mod 256)
                Log("high address " & Hex(Address \ 256))
            Case "r"c
                Dim Value As Byte = ReadSelected()
                Log("read " & Bank & " " & Hex(Address) & " = " & Hex(Value))
                Reply(Value, &HA, &HD)
            Case "J"c
                Data = NextByte()
                Log("data " & Hex(Data))
            Case "W"c, "w"c
                WriteSelected(Data)
            Case "M"c
                If Bank = "e"c Then
                    Log("eeprom step increment")
                Else
                    Array.Copy(Regs, SavedRegs, Regs.Length)
                    Log("registers saved as default")
                End If
            Case "N"c
                Dim Value As Integer = Gamma(Address Mod 256)
                Log("read gamma " & Address & " = " & Value)
                Reply(CByte(Value \ 256), CByte(Value Mod 256), &HA, &HD)
            Case "K"c
                Dim High As Byte = NextByte()
                Gamma(Address Mod 256) = High * 256 + NextByte()
                Log("write gamma " & Address & " = " & Gamma(Address Mod 256))
            Case "L"c
                Log("gamma latched")
            Case "E"c
                Log("firmware version " & Hex(FirmwareVersion))
                Reply(FirmwareVersion, &HA, &HD)
            Case "A"c
                Dim Channel As Integer = Regs(11) - 8
                Dim Value As Integer = If(Channel >= 0 And Channel < 8, Vgn(Channel And 7), 0)
                Log("read VGN channel " & Channel & " = " & Value)
                Reply(CByte(Value \ 256), CByte(Value Mod 256), &HA, &HD)
            Case "Q"c
                Log("read A2D = " & A2D)
                Reply(CByte(A2D \ 256), CByte(A2D Mod 256), &HA, &HD)
            Case "R"c
                Dim Slave As Byte = CByte(Address \ 256)
                Dim Device As Byte() = Nothing
                If Not I2C.TryGetValue(Slave, Device) Then Device = {&HFF, &HFF}
                Log("I2C read " & Hex(Slave) & " = " & Hex(Device(0)) & " " & Hex(Device(1)))
                Reply(Device(0), Device(1), &HA, &HD)
            Case "U"c
                Linear = NextByte()
                Log("update LUT, linear " & Linear)
            Case "n"c
                SystemGamma = NextByte()
                Log("system gamma " & SystemGamma)
            Case Else
                Log("unknown command " & Hex(AscW(Command)))
        End Select
    End Sub

    Private Function ReadSelected() As Byte
        Select Case Bank
            Case "e"c : Return Eeprom(Address)
            Case "F"c : Return Fpga(Address Mod 256)
            Case Else : Return Regs(Address Mod 256)
        End Select
    End Function

    Private Sub WriteSelected(ByVal Value As Byte)
        Log("write " & Bank & " " & Hex(Address) & " = " & Hex(Value))
        Select Case Bank
            Case "e"c : Eeprom(Address) = Value
            Case "F"c : Fpga(Address Mod 256) = Value
            Case Else
                ' Register 20 is the temperature sensor's reading: a write leaves it as it is.
                If Address Mod 256 <> 20 Then Regs(Address Mod 256) = Value
        End Select
    End Sub

    ''' <summary>'C', op, bank, address, d1, d2, x, 0Ah, 0Dh; the reply is op, bank, two values, 0, 0Ah, 0Dh.</summary>
    Private Sub Frame()
        Dim f(7) As Byte
        For i As Integer = 0 To 7 : f(i) = NextByte() : Next
        Dim Op As Char = ChrW(f(0)), RegAddr As Byte = f(2)
        Dim Third, Fourth As Byte
        Select Case Op
            Case "R"c : Third = Regs(RegAddr)
            Case "W"c
                Regs(RegAddr) = f(3)
                Fourth = Regs(RegAddr)
            Case "G"c : Third = Fpga(RegAddr)
            Case "H"c
                Fpga(RegAddr) = f(3)
                Third = Fpga(RegAddr)
            Case "N"c
                Third = CByte(Gamma(RegAddr) Mod 256)
                Fourth = CByte(Gamma(RegAddr) \ 256)
            Case "K"c
                Gamma(RegAddr) = f(3) * 256 + f(4)
                Third = f(3)
            Case "s"c : Third = SystemGamma
        End Select
        Log("frame " & Op & " " & ChrW(f(1)) & " " & Hex(RegAddr) & " d " & Hex(f(3)) & " " & Hex(f(4)) & " -> " & Hex(Third) & " " & Hex(Fourth))
        Reply(f(0), f(1), Third, Fourth, 0, &HA, &HD)
    End Sub

    Private Sub BootloaderCommand(ByVal Command As Integer)
        Select Case Command
            Case &H45
                Log("bootloader connect")
                Reply(&H41)
            Case &H40
                Dim Block As Integer = NextByte() * 1024 + NextByte()
                NextByte()
                NextByte()
                For i As Integer = Block To Block + 1023 : Flash(i) = &HFF : Next
                Log("erase block " & Hex(Block))
            Case Else
                Dim PageAddress As Integer = Command * 65536 + NextByte() * 256
                PageAddress += NextByte()
                If NextByte() <> &H40 Then
                    Log("bootloader read " & Hex(PageAddress))
                    Exit Sub
                End If
                For i As Integer = 0 To &H3F
                    Flash(PageAddress + i) = NextByte()
                Next
                Log("page " & Hex(PageAddress) & " written")
                Reply(AscW("K"c))
        End Select
    End Sub

End Module
