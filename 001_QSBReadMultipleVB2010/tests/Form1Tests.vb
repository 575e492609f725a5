Public Class Form1Tests

    ''' <summary>
    ''' Writes Settings.xml into the current directory, which FormDriver has set to its own folder,
    ''' so it must run after the driver is made and before Start. It saves 5 samples, append mode
    ''' and no auto-save, values the tests later read back from the controls.
    ''' </summary>
    Private Shared Sub WriteSettings(ParamArray devices() As DeviceInfo)
        Dim settings As New DeviceSettings With {.LogFileName = "run.txt", .SamplesToCollect = 5, .Overwrite = False, .AutoSave = False}
        For Each device In devices
            settings.Add(device)
        Next
        ' A False here means the file could not be written, so the test stops before the form
        ' opens without it.
        Assert.True(settings.Write("Settings.xml", settings))
    End Sub

    ''' <summary>
    ''' Turns a row's sub-items, the connection column included, into their texts so one
    ''' Assert.Equal can compare a whole row.
    ''' </summary>
    Private Shared Function Texts(row As ListViewItem) As String()
        Return row.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray
    End Function

    <Fact>
    Public Sub StartListsTheDevicesWithTheirSettings()
        Using driver As New FormDriver("/dev/ttyUSB60", "/dev/ttyUSB61")
            WriteSettings(New DeviceInfo With {.Connection = "/dev/ttyUSB60", .Description = "Left", .ScaleFactor = 0.5})
            driver.Start()
            ' Scale factor 0.5 appears as saved, while value, minimum, maximum and inputs start at
            ' 0, written without decimals.
            Assert.Equal({"/dev/ttyUSB60", "Left", "0", "0.5", "0", "0", "0"}, Texts(driver.Rows("/dev/ttyUSB60")))
            Assert.Equal("Description", driver.Rows("/dev/ttyUSB61").SubItems(1).Text)
            ' Every connected device is offered as a primary axis, in list order.
            Assert.Equal({"/dev/ttyUSB60", "/dev/ttyUSB61"}, driver.Find(Of ComboBox)("cbPrimaryAxis").Items.Cast(Of String))
            Assert.Equal("run.txt", driver.Find(Of TextBox)("txtLogFileName").Text)
            Assert.Equal(5D, driver.Find(Of NumericUpDown)("nudSamplesToCollect").Value)
            ' Overwrite set to False in the saved settings selects the append option.
            Assert.True(driver.Find(Of RadioButton)("optAppendToLogFile").Checked)
            Assert.False(driver.Find(Of CheckBox)("chkAutoSave").Checked)
            Assert.Equal("QSBReadMultipleVB2010 - Version 1.0.0", driver.Form.Text)
        End Using
    End Sub

    <Fact>
    Public Sub MovingTheEncoderUpdatesScaledValueMinimumMaximumAndIO()
        Using driver As New FormDriver("/dev/ttyUSB60")
            WriteSettings(New DeviceInfo With {.Connection = "/dev/ttyUSB60", .ScaleFactor = 0.25})
            driver.StandIns(0).Type("count 40")
            Threading.Thread.Sleep(200)
            driver.Start()
            Dim row = driver.Rows(0)
            ' 40 counts times scale factor 0.25 gives 10, and that first reading also seeds
            ' minimum and maximum.
            Assert.Equal({"10", "10", "10"}, {row.SubItems(2).Text, row.SubItems(4).Text, row.SubItems(5).Text})
            driver.StandIns(0).Type("turn 4")
            ' Turning by 4 gives 44 counts, and 44 × 0.25 = 11, which updates now show with two
            ' decimals.
            Assert.True(FormDriver.WaitFor(Function() row.SubItems(2).Text = "11.00"))
            driver.StandIns(0).Type("turn -8")
            ' Turning back 8 gives 36 × 0.25 = 9.00. Minimum and maximum keep the lowest and
            ' highest values seen, 9.00 and 11.00.
            Assert.True(FormDriver.WaitFor(Function() row.SubItems(2).Text = "9.00"))
            Assert.Equal({"9.00", "11.00"}, {row.SubItems(4).Text, row.SubItems(5).Text})
            driver.StandIns(0).Type("inputs 5")
            Assert.True(FormDriver.WaitFor(Function() row.SubItems(6).Text = "5"))
        End Using
    End Sub

    <Fact>
    Public Sub SelectedRowIsEditedAndConfiguresTheDevice()
        Using driver As New FormDriver("/dev/ttyUSB60")
            WriteSettings(New DeviceInfo With {.Connection = "/dev/ttyUSB60", .Description = "Left", .ScaleFactor = 0.5, .PulseWidth = 0})
            driver.Start()
            Dim row = driver.Rows(0)
            ' The row's Tag holds the device object, so the test can set and read its state
            ' directly.
            Dim qsb = CType(row.Tag, QSB_S)
            ' Trigger on match is switched on behind the form, so the test can see that selecting
            ' the row, with threshold operator index 0, switches it off again.
            qsb.SetTriggerOnMatch(True)
            driver.Select(row)
            Assert.Equal("Left", driver.Find(Of TextBox)("txtDescription").Text)
            Assert.Equal(0.5D, driver.Find(Of NumericUpDown)("nudScaleFactor").Value)
            Assert.Equal(0, driver.Find(Of ComboBox)("cbThresholdOperator").SelectedIndex)
            Assert.False(qsb.GetTriggerOnMatch())

            driver.Find(Of TextBox)("txtDescription").Text = "Right"
            ' Edits in the detail controls reach the selected row at once, without selecting it
            ' again.
            driver.Find(Of NumericUpDown)("nudScaleFactor").Value = 0.25D
            Assert.Equal({"Right", "0.25"}, {row.SubItems(1).Text, row.SubItems(3).Text})

            ' Writing a scaled value of 10 makes the row show 10.00 and raises the maximum to 10.
            driver.Find(Of NumericUpDown)("nudScaledValue").Value = 10
            Assert.True(FormDriver.WaitFor(Function() row.SubItems(2).Text = "10.00"))
            Assert.Equal("10", row.SubItems(5).Text)
            ' Reset count brings the value, minimum and maximum back to 0.
            driver.Click("btnResetCount")
            Assert.True(FormDriver.WaitFor(Function() row.SubItems(2).Text = "0.00"))
            Assert.Equal({"0", "0"}, {row.SubItems(4).Text, row.SubItems(5).Text})

            ' Threshold operator index 1 turns trigger on match on, enables the threshold input
            ' and sets the IOConfig register to the value checked below.
            driver.Find(Of ComboBox)("cbThresholdOperator").SelectedIndex = 1
            Assert.True(qsb.GetTriggerOnMatch())
            Assert.True(driver.Find(Of NumericUpDown)("nudThreshold").Enabled)
            Assert.Equal(CUInt(&H1111), qsb.ReadRegister(QSB.Register.IOConfig))
            driver.Find(Of NumericUpDown)("nudThreshold").Value = 30
            ' Output pulse index 2 reaches the device as InputInterruptConfig 2.
            driver.Find(Of ComboBox)("cbOutputPulse").SelectedIndex = 2
            Assert.Equal(2UI, qsb.ReadRegister(QSB.Register.InputInterruptConfig))

            ' selecting the row again brings the device's match value in line with the threshold
            row.Selected = False
            ' The match is changed directly on the device, so only the reselect can bring it back
            ' to 30.
            qsb.SetMatch(5)
            driver.Select(row)
            Assert.Equal(30UI, qsb.GetMatch())
            Assert.Equal(1, driver.Find(Of ComboBox)("cbOutputPulse").SelectedIndex)

            ' Going back to index 0 turns trigger on match off and disables the threshold input
            ' again.
            driver.Find(Of ComboBox)("cbThresholdOperator").SelectedIndex = 0
            Assert.False(qsb.GetTriggerOnMatch())
            Assert.False(driver.Find(Of NumericUpDown)("nudThreshold").Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' Logs while the stand-in turns by 20. The run ends before the turn does, so this returns
    ''' only once the row shows the count the turn ends on, and no count of it reaches a next run.
    ''' </summary>
    Private Shared Sub Run(driver As FormDriver, saved As String, turnedTo As String)
        driver.Click("btnStartLogging")
        driver.StandIns(0).Type("turn 20")
        ' The current status is the failure message, so a timeout shows what the status said.
        Assert.True(FormDriver.WaitFor(Function() driver.Status = saved), driver.Status)
        Assert.True(FormDriver.WaitFor(Function() driver.Rows(0).SubItems(2).Text = turnedTo))
    End Sub

    <Fact>
    Public Sub LoggingRunsSaveAndAppendAndReadBack()
        Using driver As New FormDriver("/dev/ttyUSB60", "/dev/ttyUSB61")
            driver.Start()
            Dim logFile = Path.Combine(driver.Folder, "log.txt")
            driver.Find(Of TextBox)("txtLogFileName").Text = logFile
            driver.Find(Of NumericUpDown)("nudSamplesToCollect").Value = 5
            ' A count threshold of 2 with no sampling period takes a sample every two counts, so a
            ' turn of 20 fills the 5 samples at counts 2, 4, 6, 8 and 10.
            driver.Find(Of NumericUpDown)("nudEncoderCountThreshold").Value = 2
            driver.Find(Of NumericUpDown)("nudSamplingPeriod").Value = 0
            Run(driver, "5 samples saved to file.", "20")
            Dim lines = File.ReadAllLines(logFile)
            ' The header is Record, then a value and an input column for each device named by its
            ' description, then TimeStamp and TimeDifference.
            Assert.Equal("Record" & vbTab & "Description Value" & vbTab & "Description Input" & vbTab & "Description Value" & vbTab &
                         "Description Input" & vbTab & "TimeStamp" & vbTab & "TimeDifference", lines(0))
            ' The first record is number 1, with count 2 on the turned device and zeros for its
            ' inputs and for the second device.
            Assert.Equal({"1", "2", "0", "0", "0"}, lines(1).Split(vbTab).Take(5))
            Assert.Equal({"2", "4", "6", "8", "10"}, lines.Skip(1).Select(Function(l) l.Split(vbTab)(1)))
            ' The first record's TimeDifference is 0.
            Assert.Equal("0", lines(1).Split(vbTab)(6))

            ' the run's end brought back the default stream: every count is reported again
            driver.StandIns(0).Type("turn 1")
            ' 20 from the finished turn plus 1 gives 21.
            Assert.True(FormDriver.WaitFor(Function() driver.Rows(0).SubItems(2).Text = "21"))

            ' With append chosen, the second run adds 5 records and no second header: 1 + 5 + 5 =
            ' 11 lines. The count reaches 21 + 20 = 41.
            driver.Find(Of RadioButton)("optAppendToLogFile").Checked = True
            Run(driver, "5 samples saved to file.", "41")
            Assert.Equal(11, File.ReadAllLines(logFile).Length)

            ' Stopping straight after starting, with nothing collected, cancels the run and leaves
            ' the start button enabled.
            driver.Click("btnStartLogging")
            driver.Click("btnStopLogging")
            Assert.Equal("No samples collected. Data logging canceled.", driver.Status)
            Assert.True(driver.Find(Of Button)("btnStartLogging").Enabled)

            ' stopping a run auto-saves its samples and brings back the default stream
            driver.Click("btnStartLogging")
            driver.StandIns(0).Type("turn 4")
            ' A turn of 4 at threshold 2 gives two samples.
            Assert.True(FormDriver.WaitFor(Function() driver.Find(Of Label)("lblSamplesCollected").Text = "2"))
            driver.Click("btnStopLogging")
            Assert.Equal("2 samples saved to file.", driver.Status)
            ' The 11 lines from before plus the 2 appended records make 13.
            Assert.Equal(13, File.ReadAllLines(logFile).Length)
            driver.StandIns(0).Type("turn 1")
            ' 41, plus the 4 turned while logging, plus 1 gives 46.
            Assert.True(FormDriver.WaitFor(Function() driver.Rows(0).SubItems(2).Text = "46"))

            Dim dataLog = driver.Find(Of ListView)("lvDataLog")
            ' The read-back is capped by the maximum entries setting: 7 rows, though the file
            ' holds 12 records.
            driver.Find(Of NumericUpDown)("nudMaxDataLogEntries").Value = 7
            driver.Click("btnReadLogFile")
            Assert.Equal(7, dataLog.Items.Count)
            Assert.Equal(7, dataLog.Columns.Count)
            ' The list gets one column for each of the 7 header fields, with TimeStamp at index 5.
            Assert.Equal("TimeStamp", dataLog.Columns(5).Text)
            driver.Click("btnClearLogListView")
            Assert.Equal(0, dataLog.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ReadingAnotherFormatOrAnEmptyFileGivesAStatusMessage()
        Using driver As New FormDriver("/dev/ttyUSB60")
            driver.Start()
            Dim other = Path.Combine(driver.Folder, "other.txt")
            ' A tab-separated file whose header is not the program's own is rejected with a status
            ' message and nothing listed.
            File.WriteAllText(other, "Time" & vbTab & "Value" & vbLf & "1" & vbTab & "2" & vbLf)
            driver.Find(Of TextBox)("txtLogFileName").Text = other
            driver.Click("btnReadLogFile")
            Assert.Equal("Error reading " & other & ", invalid file format.", driver.Status)
            Assert.Equal(0, driver.Find(Of ListView)("lvDataLog").Items.Count)

            ' An empty file takes another path: the status reports a caught exception, not an
            ' invalid format.
            File.WriteAllText(other, "")
            driver.Click("btnReadLogFile")
            Assert.StartsWith("Caught exception reading data log file to listview", driver.Status)
        End Using
    End Sub

    <Fact>
    Public Sub LogFileNameComesFromTheSaveDialogAndEmptyDisablesStartAndRead()
        Using driver As New FormDriver("/dev/ttyUSB60")
            driver.Start()
            Dim chosen = Path.Combine(driver.Folder, "chosen.txt")
            ' The timer is set up before the click because the click blocks inside the dialog's
            ' modal loop until the dialog is answered.
            FormDriver.AnswerFileDialog(chosen)
            driver.Click("btnSetLogFileName")
            Assert.Equal(chosen, driver.Find(Of TextBox)("txtLogFileName").Text)
            Assert.True(driver.Find(Of Button)("btnStartLogging").Enabled)
            ' Clearing the name disables both start logging and read log file.
            driver.Find(Of TextBox)("txtLogFileName").Text = ""
            Assert.False(driver.Find(Of Button)("btnStartLogging").Enabled)
            Assert.False(driver.Find(Of Button)("btnReadLogFile").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub InputEdgesStartAndStopLogging()
        Using driver As New FormDriver("/dev/ttyUSB60")
            driver.Start()
            driver.Select(driver.Rows(0))
            driver.Find(Of CheckBox)("chkIgnoreIO").Checked = False
            driver.Find(Of CheckBox)("chkAutoSave").Checked = False
            driver.Find(Of NumericUpDown)("nudEncoderCountThreshold").Value = 1
            driver.Find(Of NumericUpDown)("nudSamplingPeriod").Value = 0
            ' Logging starts when bit 1 goes into state index 1 and stops when bit 1 goes to state
            ' index 0.
            driver.Find(Of CheckBox)("chkStartLoggingOnInputBit").Checked = True
            driver.Find(Of NumericUpDown)("nudStartBit").Value = 1
            driver.Find(Of ComboBox)("cbStartBitState").SelectedIndex = 1
            driver.Find(Of CheckBox)("chkStopLoggingOnInputBit").Checked = True
            driver.Find(Of NumericUpDown)("nudStopBit").Value = 1
            driver.Find(Of ComboBox)("cbStopBitState").SelectedIndex = 0
            Dim start = driver.Find(Of Button)("btnStartLogging")

            ' Inputs 2 has bit 1 set, the start edge, and the start button stays disabled while
            ' the run is on.
            driver.StandIns(0).Type("inputs 2")
            Assert.True(FormDriver.WaitFor(Function() Not start.Enabled))
            driver.StandIns(0).Type("turn 3")
            ' A turn of 3 at threshold 1 leaves 4 samples, one more than the counts turned.
            Assert.True(FormDriver.WaitFor(Function() driver.Find(Of Label)("lblSamplesCollected").Text = "4"))
            ' Inputs 0 clears bit 1 and stops the run, and with auto-save off the samples stay
            ' unsaved.
            driver.StandIns(0).Type("inputs 0")
            Assert.True(FormDriver.WaitFor(Function() start.Enabled))
            Assert.Equal("4 samples ready to be saved to file.", driver.Status)

            ' only an edge into the state starts a run, not a bit that stays there
            driver.StandIns(0).Type("inputs 2")
            Assert.True(FormDriver.WaitFor(Function() Not start.Enabled))
            driver.Click("btnStopLogging")
            ' Inputs 3 still has bit 1 set, so the change of inputs after the manual stop is no
            ' edge and starts nothing.
            driver.StandIns(0).Type("inputs 3")
            Assert.True(FormDriver.WaitFor(Function() driver.Rows(0).SubItems(6).Text = "3"))
            Assert.True(start.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsAreWrittenOnCloseAndReadAtTheNextStart()
        Using driver As New FormDriver("/dev/ttyUSB60")
            driver.Start()
            driver.Select(driver.Rows(0))
            driver.Find(Of TextBox)("txtDescription").Text = "Spindle"
            driver.Find(Of NumericUpDown)("nudScaleFactor").Value = 0.125D
            driver.Find(Of NumericUpDown)("nudSamplesToCollect").Value = 42
            driver.Find(Of ComboBox)("cbThresholdOperator").SelectedIndex = 1
            driver.Find(Of NumericUpDown)("nudThreshold").Value = 30
            driver.Find(Of CheckBox)("chkStartLoggingOnInputBit").Checked = True
            ' Closing the form writes the edited settings to Settings.xml in the driver's folder.
            driver.Close()
            Assert.Contains("Spindle", File.ReadAllText("Settings.xml"))

            ' A new Form1 in the same folder reads that file back.
            driver.Start()
            Assert.Equal({"Spindle", "0.125"}, {driver.Rows(0).SubItems(1).Text, driver.Rows(0).SubItems(3).Text})
            Assert.Equal(42D, driver.Find(Of NumericUpDown)("nudSamplesToCollect").Value)
            driver.Select(driver.Rows(0))
            ' The threshold operator and the threshold come back once the row is selected.
            Assert.Equal({1D, 30D}, {driver.Find(Of ComboBox)("cbThresholdOperator").SelectedIndex, driver.Find(Of NumericUpDown)("nudThreshold").Value})
            Assert.True(driver.Find(Of CheckBox)("chkStartLoggingOnInputBit").Checked)
        End Using
    End Sub

    <Fact>
    Public Sub DevicePluggedInOrRemovedRebuildsTheList()
        Using driver As New FormDriver("/dev/ttyUSB60")
            WriteSettings()
            driver.Start()
            driver.Select(driver.Rows(0))
            driver.Find(Of TextBox)("txtDescription").Text = "Spindle"
            Using added As New StandIn("/dev/ttyUSB62")
                Assert.True(FormDriver.WaitFor(Function() driver.Rows.Count = 2))
                Assert.Equal("/dev/ttyUSB62", driver.Rows(1).Text)
            End Using
            Assert.True(FormDriver.WaitFor(Function() driver.Rows.Count = 1))
            Assert.Equal("/dev/ttyUSB60", driver.Rows(0).Text)
            ' the rebuilds keep the settings edited since the start
            Assert.Equal("Spindle", driver.Rows(0).SubItems(1).Text)

            ' after the rebuilds, each count event still takes one sample
            driver.Find(Of NumericUpDown)("nudEncoderCountThreshold").Value = 1
            driver.Find(Of NumericUpDown)("nudSamplingPeriod").Value = 0
            driver.Click("btnStartLogging")
            ' one count at a time: the stand-in reports at most one count a tick
            driver.StandIns(0).Type("turn 1")
            Assert.True(FormDriver.WaitFor(Function() driver.Rows(0).SubItems(2).Text = "1"))
            driver.StandIns(0).Type("turn 1")
            Assert.True(FormDriver.WaitFor(Function() driver.Rows(0).SubItems(2).Text = "2"))
            ' One more pass of messages lets the samples label catch up with the row before it is
            ' read.
            Application.DoEvents()
            Assert.Equal("2", driver.Find(Of Label)("lblSamplesCollected").Text)
        End Using
    End Sub

End Class
