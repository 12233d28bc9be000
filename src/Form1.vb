''' <summary>
''' Receives a fixed-size block of bytes from a serial port and appends it to a file. A button click
''' resets the counter, sends "S" and sets Rx. DataReceived then grows filedata byte by byte until
''' 2149 bytes have arrived, clears Rx and raises data_finished, which Form1_Load wired to
''' write_to_file. Status text passes through the shared Indicator_text field and is shown by
''' Indicator, marshalled through Label1.Invoke off the UI thread.
''' </summary>
Public Class Form1

    Dim filedata As Byte()
    Dim idx As Short
    Dim Indicator_text As String
    Dim Rx As Boolean

    Public Event data_finished()

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        AddHandler Me.data_finished, AddressOf write_to_file

        Indicator_text = "Port Open"

        SerialPort1.Open()
        Label1.Text = Indicator_text

        ' Pulses DTR once, right after opening.
        SerialPort1.DtrEnable = True
        SerialPort1.DtrEnable = False
    End Sub

    Private Sub SerialPort1_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived

        Dim myDelegate As New mydelegate(AddressOf Indicator)

        If Rx = True Then

            Try
                ' One event can stand for several bytes, so read all that wait, up to the block's end.
                Do
                    ' Grows the array to idx+1 elements so index idx exists; after Button2 resets
                    ' idx to 0, this shrinks it back to one element.
                    ReDim Preserve filedata(idx)
                    SerialPort1.Read(filedata, idx, 1)
                    idx += 1
                Loop While SerialPort1.BytesToRead > 0 AndAlso idx <= 2148
            Catch ex As Exception

            End Try

            ' Only true once indices 0 to 2148 are filled, i.e. 2149 bytes.
            If idx > 2148 Then
                Rx = False
                RaiseEvent data_finished()
            Else
                Indicator_text = "Reading Data"
                Label1.Invoke(myDelegate)
            End If

        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        idx = 0
        Rx = True
        SerialPort1.Write("S")

        Indicator_text = "Waiting for Data"
        ' Called directly because Click already runs on the UI thread.
        Indicator()

    End Sub

    Private Sub Indicator()
        Label1.Text = Indicator_text
    End Sub

    Private Sub write_to_file()

        Dim myDelegate As New mydelegate(AddressOf Indicator)

        Dim Waittimer As Stopwatch = New Stopwatch
        Waittimer.Start()
        Do While (Waittimer.ElapsedMilliseconds < 1500)
        Loop
        Waittimer.Stop()
        Waittimer.Reset()

        Indicator_text = "Writing to File"
        Label1.Invoke(myDelegate)

        ' Passing True appends, so each received block is added to the file's end.
        My.Computer.FileSystem.WriteAllBytes("C:\testfold\reload.bin", filedata, True)

        Waittimer.Start()
        Do While (Waittimer.ElapsedMilliseconds < 1500)
        Loop
        Waittimer.Stop()
        Waittimer.Reset()

        Indicator_text = "Finished"
        Label1.Invoke(myDelegate)
    End Sub

    Delegate Sub mydelegate()

End Class
