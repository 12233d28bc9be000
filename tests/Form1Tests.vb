Public Class Form1Tests

    Const ReloadFile As String = "C:\testfold\reload.bin"

    Shared Sub New()
        SerialEvents.Start()
    End Sub

    ''' <summary>In a new working folder, writes image.bin with random bytes of the given size and returns them.</summary>
    Private Shared Function WriteImage(ByVal imageSize As Integer) As Byte()
        ' Each call moves to a new random temp folder, so every Device's COM19 links and image.bin
        ' are created there.
        Directory.SetCurrentDirectory(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName)
        Dim image(imageSize - 1) As Byte
        Call New Random().NextBytes(image)
        File.WriteAllBytes("image.bin", image)
        Return image
    End Function

    ''' <summary>Pumps messages until Label1 reads the status or the seconds have passed.</summary>
    Private Shared Function WaitFor(ByVal form As Form1, ByVal status As String, ByVal seconds As Integer) As String
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do While form.Controls("Label1").Text <> status AndAlso watch.Elapsed.TotalSeconds < seconds
            Application.DoEvents()
            Thread.Sleep(1)
        Loop
        ' Returns the text actually reached, so a failed Assert.Equal shows the last status rather
        ' than just false.
        Return form.Controls("Label1").Text
    End Function

    <Fact>
    Public Sub StartShowsPortOpen()
        WriteImage(5000)
        Using device As New Device("image.bin"), form As New Form1()
            form.Show()
            Assert.Equal("Port Open", form.Controls("Label1").Text)
        End Using
    End Sub

    <Fact>
    Public Sub EachReadDataAppendsTheNextBlock()
        Dim image As Byte() = WriteImage(5000)
        Using device As New Device("image.bin"), form As New Form1()
            form.Show()
            ' With 5000 bytes, two clicks read blocks 0 and 1: ReloadFile holds 2149 and then 4298
            ' image bytes.
            For Each blocks As Integer In {1, 2}
                CType(form.Controls("Button2"), Button).PerformClick()
                Assert.Equal("Finished", WaitFor(form, "Finished", 30))
                Assert.Equal(image.Take(2149 * blocks), File.ReadAllBytes(ReloadFile))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ReadDataWaitsForAWholeBlock()
        ' 1000 bytes is less than one 2149-byte block, so the device answers with just 1000.
        WriteImage(1000)
        Using device As New Device("image.bin"), form As New Form1()
            form.Show()
            CType(form.Controls("Button2"), Button).PerformClick()
            Assert.Equal("Reading Data", WaitFor(form, "Finished", 5))
            Assert.False(File.Exists(ReloadFile))
        End Using
    End Sub

End Class
