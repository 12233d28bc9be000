Public Class Form1Tests

    Const ReloadFile As String = "C:\testfold\reload.bin"

    Shared Sub New()
        SerialEvents.Start()
    End Sub

    ''' <summary>In a new working folder, puts a device with a random image of the given size on COM19.</summary>
    Private Shared Function StartDevice(ByVal imageSize As Integer, ByRef image As Byte()) As Device
        Directory.SetCurrentDirectory(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName)
        ReDim image(imageSize - 1)
        Call New Random().NextBytes(image)
        File.WriteAllBytes("image.bin", image)
        Return New Device("image.bin")
    End Function

    ''' <summary>Pumps messages until Label1 reads the status or the seconds have passed.</summary>
    Private Shared Function WaitFor(ByVal form As Form1, ByVal status As String, ByVal seconds As Integer) As String
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do While form.Controls("Label1").Text <> status AndAlso watch.Elapsed.TotalSeconds < seconds
            Application.DoEvents()
            Thread.Sleep(1)
        Loop
        Return form.Controls("Label1").Text
    End Function

    <Fact>
    Public Sub StartShowsPortOpen()
        Dim image As Byte() = Nothing
        Using device As Device = StartDevice(5000, image), form As New Form1()
            form.Show()
            Assert.Equal("Port Open", form.Controls("Label1").Text)
        End Using
    End Sub

    <Fact>
    Public Sub EachReadDataAppendsTheNextBlock()
        Dim image As Byte() = Nothing
        Using device As Device = StartDevice(5000, image), form As New Form1()
            form.Show()
            For Each blocks As Integer In {1, 2}
                CType(form.Controls("Button2"), Button).PerformClick()
                Assert.Equal("Finished", WaitFor(form, "Finished", 30))
                Assert.Equal(image.Take(2149 * blocks), File.ReadAllBytes(ReloadFile))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ReadDataWaitsForAWholeBlock()
        Dim image As Byte() = Nothing
        Using device As Device = StartDevice(1000, image), form As New Form1()
            form.Show()
            CType(form.Controls("Button2"), Button).PerformClick()
            Assert.Equal("Reading Data", WaitFor(form, "Finished", 5))
            Assert.False(File.Exists(ReloadFile))
        End Using
    End Sub

End Class
