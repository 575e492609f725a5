''' <summary>
''' Checks that DeviceSettings saves its fields and device list to a file and reads them back. It
''' also checks that a missing or malformed file, or a target folder that does not exist, makes Read
''' return Nothing and Write return False without touching the object's values. Each test works on a
''' temporary file that Finally deletes.
''' </summary>
Public Class DeviceSettingsTests

    <Fact>
    Public Sub WriteThenReadKeepsTheSettings()
        Dim file = Path.GetTempFileName
        Try
            Dim settings As New DeviceSettings With {.LogFileName = "a.txt", .SamplesToCollect = 7, .Overwrite = False}
            settings.Add(New DeviceInfo With {.Connection = "COM3", .Description = "X"})
            settings.Add(New DeviceInfo With {.Connection = "COM4", .ScaleFactor = 0.5})
            ' Write is given the object to save as an argument, here the same instance, and
            ' returns True once the file is written.
            Assert.True(settings.Write(file, settings))

            Dim read As New DeviceSettings
            ' Read fills the instance it is called on and returns that same object, not a new one.
            Assert.Same(read, read.Read(file))
            Assert.Equal({"a.txt", "7", "False"}, {read.LogFileName, read.SamplesToCollect.ToString, read.Overwrite.ToString})
            Assert.Equal("X", read.GetDeviceInfo("COM3").Description)
            Assert.Equal(0.5, read.GetDeviceInfo("COM4").ScaleFactor)
            ' A connection that was never added gives Nothing.
            Assert.Null(read.GetDeviceInfo("COM5"))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub MissingOrBadFileLeavesTheSettings()
        Dim file = Path.GetTempFileName
        Try
            ' The element is left unclosed and its value is not a number, so reading has to fail.
            IO.File.WriteAllText(file, "<DeviceSettings><SamplesToCollect>many</SamplesToCollect>")
            Dim settings As New DeviceSettings
            Assert.Null(settings.Read(file))
            Assert.Null(settings.Read(file & ".missing"))
            ' 1000 is the default that both failed reads must leave in place, and Devices stays
            ' Nothing because nothing was added.
            Assert.Equal(1000, settings.SamplesToCollect)
            Assert.Null(settings.Devices)
            Assert.False(settings.Write(Path.Combine(file & ".missing", "Settings.xml"), settings))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
