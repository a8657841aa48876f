''' <summary>
''' Stand-in for the part of the serial driver that Mono leaves out: Mono's SerialPort never raises
''' DataReceived. While a form's SerialPort is open and bytes wait, this raises the event through
''' SerialPort's own internal OnDataReceived, on a worker thread as the .NET driver does, so that
''' the program's handler runs unchanged.
''' </summary>
Public Module EventPump

    Private ReadOnly RaiseDataReceived As MethodInfo = GetType(SerialPort).GetMethod("OnDataReceived",
        BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(SerialDataReceivedEventArgs)}, Nothing)
    Private ReadOnly CharsReceived As Object = Activator.CreateInstance(GetType(SerialDataReceivedEventArgs),
        BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Object() {SerialData.Chars}, Nothing)

    Public Sub Start()
        Dim Pump As New Thread(AddressOf Run) With {.IsBackground = True}
        Pump.Start()
    End Sub

    Private Sub Run()
        Do
            Thread.Sleep(5)
            Try
                For Each OpenForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                    For Each Field As FieldInfo In OpenForm.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
                        If Field.FieldType IsNot GetType(SerialPort) Then Continue For
                        Dim Port As SerialPort = Field.GetValue(OpenForm)
                        If Port IsNot Nothing AndAlso Port.IsOpen AndAlso Port.BytesToRead > 0 Then
                            RaiseDataReceived.Invoke(Port, {CharsReceived})
                        End If
                    Next
                Next
            Catch ex As Exception
                ' The form closed the port or a form closed while it was looked at: try again.
            End Try
        Loop
    End Sub

End Module
