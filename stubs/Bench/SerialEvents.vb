''' <summary>
''' Stand-in for the serial event thread of the .NET Framework on Windows, which raises SerialPort.DataReceived:
''' Mono declares the event but never raises it. When new bytes have come into an open SerialPort held by an open
''' form, this raises its DataReceived for SerialData.Chars, one event at a time: as there, bytes that came
''' together raise one event, and bytes left waiting raise none.
''' </summary>
Public Module SerialEvents

    Private ReadOnly Members As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
    Private ReadOnly Waiting As New Dictionary(Of SerialPort, Integer)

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
                    If port IsNot Nothing AndAlso port.IsOpen Then
                        Dim count As Integer = port.BytesToRead
                        Dim waited As Integer
                        Waiting.TryGetValue(port, waited)
                        If count > waited Then
                            onDataReceived.Invoke(port, New Object() {chars})
                            count = port.BytesToRead
                        End If
                        Waiting(port) = count
                    End If
                Next
            Next
            Thread.Sleep(1)
        Loop
    End Sub

End Module
