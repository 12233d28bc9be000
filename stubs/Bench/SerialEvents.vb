''' <summary>
''' Stand-in for the serial event thread of the .NET Framework on Windows, which raises SerialPort.DataReceived:
''' Mono declares the event but never raises it. While bytes wait in an open SerialPort held by an open form,
''' this raises its DataReceived for SerialData.Chars, one event at a time.
''' </summary>
Public Module SerialEvents

    Private ReadOnly Members As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    Public Sub Start()
        Dim raising As New Thread(AddressOf Raise) With {.IsBackground = True}
        raising.Start()
    End Sub

    Private Sub Raise()
        Dim onDataReceived As MethodInfo = GetType(SerialPort).GetMethod("OnDataReceived", Members, Nothing, New Type() {GetType(SerialDataReceivedEventArgs)}, Nothing)
        Dim chars As Object = Activator.CreateInstance(GetType(SerialDataReceivedEventArgs), Members, Nothing, New Object() {SerialData.Chars}, Nothing)
        Do
            For Each form As Form In Application.OpenForms.Cast(Of Form).ToArray()
                For Each field As FieldInfo In form.GetType().GetFields(Members)
                    Dim port As SerialPort = TryCast(field.GetValue(form), SerialPort)
                    If port IsNot Nothing AndAlso port.IsOpen AndAlso port.BytesToRead > 0 Then
                        onDataReceived.Invoke(port, New Object() {chars})
                    End If
                Next
            Next
            Thread.Sleep(1)
        Loop
    End Sub

End Module
