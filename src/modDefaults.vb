''' <summary>
''' Built-in register defaults, register names and the default gamma LUT for each product, the
''' hex conversion used throughout frmMain, and the per-product defaults file.
''' The maker's own default tables are not part of these files: every register's built-in value is
''' the placeholder "00", and a register is named only where frmMain's code names it. Store
''' Defaults saves a product's real set as its defaults file, which Load Defaults and the start use.
''' </summary>
Module modDefaults

    ''' <summary>Built-in values as two hex digits, indices 0 to 66 (the largest DUTRegistersCount).</summary>
    Public DefaultRegs(66) As String
    ''' <summary>Register names shown after the address in labels 0 to 47.</summary>
    Public DefaultRegNames(47) As String
    ''' <summary>Nine gamma entries in the form SetLUT decodes.</summary>
    Public DefaultLUT(8) As String

    ''' <summary>
    ''' Hex text to its value: "FF" gives 255 and "0A" gives 10. Empty or non-hex text gives 0.
    ''' </summary>
    Public Function Hex2Dec(ByVal HexValue As String) As Integer
        Dim Value As Integer
        If Integer.TryParse(HexValue, Globalization.NumberStyles.HexNumber, Nothing, Value) Then Return Value
        Return 0
    End Function

    Public Sub ClearDefaultRegValues()
        For i As Integer = 0 To UBound(DefaultRegs)
            DefaultRegs(i) = "00"
        Next
    End Sub

    ''' <summary>
    ''' The maker's values are not in the files, so every product gets the "00" placeholder.
    ''' </summary>
    Public Sub SetDefaultRegisterValues(ByVal DUT As String)
        ClearDefaultRegValues()
    End Sub

    ''' <summary>
    ''' Names the registers that frmMain's code uses for DUT: the brightness pair IDRF and DIMCTL
    ''' (scrlBRT1 and scrlBRT2) for every product, and for SXGA also the variant, background, FEM,
    ''' temperature and save-as-default registers. All other names are empty.
    ''' </summary>
    Public Sub SetDefaultRegistersNames(ByVal DUT As String)
        Dim IDRF As Integer
        For i As Integer = 0 To UBound(DefaultRegNames)
            DefaultRegNames(i) = ""
        Next
        Select Case DUT
            Case "SXGA"
                IDRF = 15
                DefaultRegNames(0) = "VARIANT"
                DefaultRegNames(2) = "BACKGROUND"
                DefaultRegNames(11) = "FEM"
                DefaultRegNames(17) = "TEMP TRIP"
                DefaultRegNames(18) = "TEMP OFFSET"
                DefaultRegNames(20) = "TEMP"
                DefaultRegNames(23) = "SAVE DEFAULT"
            Case "SXGA096"
                IDRF = 18
            Case "WUXGA"
                IDRF = 19
            Case "DSVGA"
                IDRF = 20
            Case "XGA"
                IDRF = 26
            Case Else
                Exit Sub
        End Select
        DefaultRegNames(IDRF) = "IDRF"
        DefaultRegNames(IDRF + 1) = "DIMCTL"
    End Sub

    ''' <summary>
    ''' A linear ramp from 0 to 1024 in nine steps of 128, as hex: "0", "80", "100" ... "400".
    ''' The same LUT serves every product.
    ''' </summary>
    Public Sub SetDefaultLUT(ByVal DUT As String)
        For i As Integer = 0 To 8
            DefaultLUT(i) = Hex(i * 128)
        Next
    End Sub

    Public Sub OpenDefaultsFile(ByVal Filepath As String, ByRef allData As String)
        allData = My.Computer.FileSystem.ReadAllText(Filepath)
    End Sub

    Public Sub SaveDefaultsFile(ByVal Filepath As String, ByVal allData As String)
        My.Computer.FileSystem.WriteAllText(Filepath, allData, False)
    End Sub

End Module
