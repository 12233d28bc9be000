''' <summary>
''' Starts the program here: Bench.exe IMAGE puts the device stand-in on COM19 with IMAGE as its memory,
''' starts the serial events that Mono lacks, and runs the program's own entry point.
''' </summary>
Module Bench

    Sub Main(ByVal args As String())
        Using device As New Device(args(0))
            SerialEvents.Start()
            GetType(WindowsApplication2.Form1).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}})
        End Using
    End Sub

End Module
