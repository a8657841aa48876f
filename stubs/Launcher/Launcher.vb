''' <summary>
''' Starts the program as its user does, with the serial event pump (EventPump) that Mono lacks
''' running beside it: the pump first, then SXGASW.exe's own entry point.
''' </summary>
Module Launcher

    <STAThread>
    Sub Main(ByVal args As String())
        EventPump.Start()
        Dim Entry As Reflection.MethodInfo = GetType(SXGA_SW.frmMain).Assembly.EntryPoint
        Entry.Invoke(Nothing, If(Entry.GetParameters().Length = 0, Nothing, New Object() {args}))
    End Sub

End Module
