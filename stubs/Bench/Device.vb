''' <summary>
''' Stand-in for the device at the far end of COM19: socat joins the program's end COM19 to the device's end
''' COM19.device in the working folder, and each "S" read there is answered with the next 2149-byte block
''' of the image file, the device's memory (fewer bytes where the image runs out).
''' </summary>
Public Class Device
    Implements IDisposable

    Private ReadOnly memory As Byte()
    Private ReadOnly socat As Process
    Private ReadOnly port As SerialPort
    Private position As Integer

    Public Sub New(ByVal imageFile As String)
        memory = File.ReadAllBytes(imageFile)
        socat = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=COM19 pty,raw,echo=0,link=COM19.device") With {.UseShellExecute = False})
        Do Until File.Exists("COM19") AndAlso File.Exists("COM19.device")
            Thread.Sleep(10)
        Loop
        port = New SerialPort("COM19.device")
        port.Open()
        Dim answering As New Thread(AddressOf Answer) With {.IsBackground = True}
        answering.Start()
    End Sub

    Private Sub Answer()
        Try
            Do
                If port.ReadByte() = AscW("S") Then
                    Dim count As Integer = Math.Min(2149, memory.Length - position)
                    port.Write(memory, position, count)
                    position += count
                End If
            Loop
        Catch ex As Exception
            ' The line was closed by Dispose.
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        socat.Kill()
        socat.WaitForExit()
        port.Close()
    End Sub

End Class
