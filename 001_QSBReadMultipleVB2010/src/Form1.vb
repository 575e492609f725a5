' Shows live readings from every attached device whose type name contains "QSB", lets the user
' edit each one's description, scale factor, threshold and logging triggers, and records samples
' to a tab-separated text file. RefreshQSBList builds one list row per device and subscribes to
' its register events, which arrive through BeginInvoke in UpdateCount and UpdateIO. Those methods
' rewrite the row's cells and, for events from the primary device only, call LogData to copy every
' row into mSamples. Settings live in mDeviceSettings, which is loaded at the first list build and
' written back when the form closes.
Imports SyreLix

Public Class Form1

    ''' <summary>
    ''' These signatures match UpdateIO, UpdateCount and RefreshQSBList, so device events can pass
    ''' them to BeginInvoke and have them run on the form's UI thread.
    ''' </summary>
    Public Delegate Sub IODelegate(ByVal newIO As UInt32, ByVal key As String, ByVal timeStamp As UInt32)
    Public Delegate Sub CountDelegate(ByVal newCount As UInt32, ByVal key As String, ByVal timeStamp As Long)
    Public Delegate Sub RefreshQSBListDelegate()

    ''' <summary>
    ''' Default streaming arguments for StreamEncoderCount; they are used at list build, for every
    ''' non-primary device when logging starts, and for all devices when logging ends.
    ''' </summary>
    Private Const ENCODER_COUNT_THRESHOLD As Integer = 1
    Private Const OUTPUT_INTERVAL_RATE As Integer = 0
    Private Const ENCODER_PRESET As Integer = 1000

    Private Const EXCEL_FILE_FILTER As String = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
    Private Const EXCEL_FILE_EXTENSION As String = ".txt"
    'Column ordinals
    Private Const COL_DEVICE As Integer = 0
    ''' <summary>
    ''' These ordinals follow the order in which RefreshQSBList adds cells: item text, description,
    ''' scaled value, scale factor, minimum, maximum, then IO. Any change to that order must be made
    ''' here too.
    ''' </summary>
    Private Const COL_DESCRIPTION As Integer = 1
    Private Const COL_SCALED_VALUE As Integer = 2
    Private Const COL_SCALE_FACTOR As Integer = 3
    Private Const COL_MINIMUM As Integer = 4
    Private Const COL_MAXIMUM As Integer = 5
    Private Const COL_IO As Integer = 6

    Private Const MAX_DEVICE_COUNT As Integer = 5
    ''' <summary>
    ''' Seconds per device timestamp unit, used to turn timestamp differences into seconds; for
    ''' example, 512 units times 0.001953125 gives 1 second.
    ''' </summary>
    Private Const QSB_TIME_PERIOD As Double = 0.001953125

    ''' <summary>
    ''' Created once, on the first RefreshQSBList call; Form1_Load adds its connection handler only
    ''' after that call.
    ''' </summary>
    Private mDeviceManager As DeviceManager
    Private mSelectedItem As ListViewItem

    ''' <summary>
    ''' mSamplesToCollect is the target count for a run, and mSamplesCollected is both the count so
    ''' far and the next free index in mSamples.
    ''' </summary>
    Private mSamplesToCollect As Int64
    Private mSamplesCollected As Int64
    ''' <summary>
    ''' True between a start of logging and its end. LogData adds samples only while it is set.
    ''' </summary>
    Private mLoggingData As Boolean = False
    ''' <summary>
    ''' Connection of the primary device. Only count and IO events carrying this key add a sample.
    ''' </summary>
    Private mLoggingKey As String = String.Empty
    ''' <summary>
    ''' Set by the Stop button or an input-bit stop trigger. LogData then ends the run at the next
    ''' primary-device event instead of adding a sample.
    ''' </summary>
    Private mDataLoggingCancelled As Boolean = False
    ''' <summary>
    ''' Number of QSB rows found in the last list build; it sets the per-sample array sizes and the
    ''' number of device columns written to the file.
    ''' </summary>
    Private mDeviceCount As Integer

    Private mDeviceSettings As DeviceSettings
    Private mDeviceInfo As DeviceInfo
    ''' <summary>
    ''' Raised while a selection loads its values into the edit controls, so their change handlers
    ''' don't push those same values back to the device or the settings.
    ''' </summary>
    Private mChangingSelectedItem As Boolean = False

    ''' <summary>
    ''' Wall-clock time and device timestamp of the first sample in a run; SaveCollectedDataToFile
    ''' uses them together to give each sample an absolute time.
    ''' </summary>
    Private mDataStartTime As Date
    Private mStartTime As Int64

    'Sample data collected
    Private Structure SampleData
        ''' <summary>
        ''' Indexed by row position in lvDevices, and sized mDeviceCount + 1 by LogData.
        ''' </summary>
        Public ScaledValue() As Double
        Public Input() As Byte
        Public Timestamp As Long
    End Structure
    ''' <summary>
    ''' Sized by btnStartLogging_Click to mSamplesToCollect + 1 entries; LogData fills indexes 0 to
    ''' mSamplesCollected - 1.
    ''' </summary>
    Private mSamples() As SampleData

    ''' <summary>
    ''' Rebuilds the device list and the data-log columns from the devices the manager reports now.
    ''' It runs once at load and again each time a QSB connects or disconnects. Each row's key is
    ''' the device connection, and UpdateCount, UpdateIO and the settings lookups find the row by
    ''' that key.
    ''' </summary>
    Private Sub RefreshQSBList()
        Try
            Dim qsb As QSB_S
            Dim item As ListViewItem
            Dim column As ColumnHeader
            'Initialize
            cbPrimaryAxis.Items.Clear()

            ' The settings are read from the file at the first build only. Later rebuilds keep
            ' the settings edited since then.
            If mDeviceSettings Is Nothing Then
                ' Read runs only here, so later rebuilds keep the edits the user has made to the
                ' settings since then.
                mDeviceSettings = New DeviceSettings
                mDeviceSettings.Read()
            End If

            ' The manager is created at most once, so the connection handler added in Form1_Load
            ' stays attached across rebuilds.
            If mDeviceManager Is Nothing Then
                'Initialize the Device Manager
                mDeviceManager = New DeviceManager
                mDeviceManager.Initialize(False)
            End If

            ' Setting these controls fires their change handlers, which write the same values back
            ' into mDeviceSettings; that is harmless because it already exists at this point.
            txtLogFileName.Text = mDeviceSettings.LogFileName
            nudSamplesToCollect.Value = mDeviceSettings.SamplesToCollect
            If mDeviceSettings.Overwrite Then
                optOverwriteLogFile.Checked = True
            Else
                optAppendToLogFile.Checked = True
            End If
            chkAutoSave.Checked = mDeviceSettings.AutoSave

            'Clear the list
            lvDevices.Items.Clear()
            ' Both lists are rebuilt from scratch, so the columns and the device count always
            ' match the devices found in this pass.
            lvDataLog.Columns.Clear()
            'Create data log columns
            ' The data log starts with a Record column, followed by one column per device added in
            ' the loop.
            column = lvDataLog.Columns.Add("Record")
            ' Reset here because the loop below counts again from zero.
            mDeviceCount = 0


            'Iterate through attached QSB devices
            For Each device As IDevice In mDeviceManager.Devices
                'Check whether this device is a QSB, in which case, gets its configuration
                If device.GetType.FullName.Contains("QSB") Then
                    'Set a reference to the connected QSB
                    qsb = device
                    'Add the QSB to the ListView using the connection (usb) for the group
                    item = lvDevices.Items.Add(qsb.Connection, qsb.ToString, 0)
                    ' The combo entries use the same text as the list items, which lets
                    ' btnStartLogging_Click find the primary device by comparing item.Text with
                    ' cbPrimaryAxis.Text.
                    cbPrimaryAxis.Items.Add(qsb.ToString)

                    'Get the device settings
                    Dim settings As DeviceInfo = mDeviceSettings.GetDeviceInfo(qsb.Connection)
                    ' A device that has no saved entry gets fresh default settings keyed by its
                    ' connection, and the entry is added so it gets saved on close.
                    If settings Is Nothing Then
                        settings = New DeviceInfo
                        settings.Connection = qsb.Connection
                        mDeviceSettings.Add(settings)
                    End If

                    'Add 2 subitem for the description and the scaled value
                    item.SubItems.Add(settings.Description)
                    ' A rebuild after a hot-plug event finds devices that already have the handler.
                    RemoveHandler qsb.OnRegisterValueChanged, AddressOf mQsb_RegisterValueChanged
                    ' Removing the handler first keeps a device that survives a rebuild at exactly
                    ' one subscription, so each event is handled once.
                    AddHandler qsb.OnRegisterValueChanged, AddressOf mQsb_RegisterValueChanged
                    'Read encoder value and configure.
                    Dim count As UInt32 = qsb.StreamEncoderCount(ENCODER_COUNT_THRESHOLD, OUTPUT_INTERVAL_RATE)
                    ' The And widens the unsigned count to a non-negative Int64; a raw count of
                    ' 4294967295 stays 4294967295.
                    Dim int32Count As Int64 = count And &HFFFFFFFF
                    ' The scaled value is the count times the saved scale factor; a count of 200
                    ' with a factor of 0.025 gives 5.
                    Dim scaledValue As Double = int32Count * settings.ScaleFactor
                    item.SubItems.Add(scaledValue.ToString)
                    item.SubItems.Add(settings.ScaleFactor.ToString)
                    ' The current scaled value seeds both the minimum and the maximum cells, which
                    ' UpdateCount then widens as readings arrive.
                    item.SubItems.Add(scaledValue.ToString)
                    item.SubItems.Add(scaledValue.ToString)

                    'Read IO value and configure
                    Dim io As UInt32 = qsb.StreamIO()
                    ' This IO text is the previous state that UpdateIO compares each new input
                    ' value against to detect trigger edges.
                    item.SubItems.Add(io.ToString)
                    'Set the selected item tag to the current qsb
                    item.Tag = qsb

                    'Configure QSB to automatically report next encoder change in input state.
                    ConfigureQsb(qsb)

                    'Increment device count
                    mDeviceCount = mDeviceCount + 1

                    'Add a column to the Data Log FOR EACH SUCH DEVICE
                    column = lvDataLog.Columns.Add(lvDevices.Columns(COL_DESCRIPTION).Text)
                    ' Every device column takes its header text and width from lvDevices'
                    ' description column, so all device columns share the same title.
                    column.Width = lvDevices.Columns(COL_DESCRIPTION).Width
                End If

            Next

            'Select the first item
            If cbPrimaryAxis.Items.Count > 0 Then
                ' Selecting the first device makes it the primary axis by default.
                cbPrimaryAxis.SelectedIndex = 0
            End If

        Catch ex As Exception
            ' Any failure during the rebuild is shown to the user, and the list stays as far as it
            ' got.
            MessageBox.Show("Caught exception in RefreshQSBList(): " + ex.ToString, "Error in RefreshQSBList", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing when no device is given.
    ''' </summary>
    Private Sub ConfigureQsb(ByVal device As QSB_S)
        If Not device Is Nothing Then
            device.WriteRegister(QSB.Register.InputConfig, 4)
        End If

    End Sub

    ''' <summary>
    ''' Raised by a device whenever a register it reports changes. The sender is the device, and its
    ''' connection is passed on as the row key. Only the encoder count and input state registers are
    ''' handled. Each is queued to the UI thread, and a failure to queue is ignored.
    ''' </summary>
    Private Sub mQsb_RegisterValueChanged(ByVal sender As Object, ByVal args As RegisterChangeEventArgs)
        Dim qsb As QSB_S = sender

        If args.Register = QSB.Register.EncoderCount Then
            Try
                Me.BeginInvoke(New CountDelegate(AddressOf UpdateCount), args.Value, qsb.Connection, args.TimeStamp)
            Catch ex As Exception
            End Try
        End If

        If args.Register = QSB.Register.InputState Then
            Try
                Me.BeginInvoke(New IODelegate(AddressOf UpdateIO), args.Value, qsb.Connection, args.TimeStamp)
            Catch ex As Exception
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Writes a new count into the matching row, scaled and formatted with as many decimals as the
    ''' scale factor text has. It then widens the row's minimum and maximum, and records a sample
    ''' when the event comes from the primary device. A key with no matching row is ignored.
    ''' </summary>
    Private Sub UpdateCount(ByVal newCount As UInt32, ByVal key As String, ByVal timeStamp As Long)
        Dim format As String
        Dim pointLocation As Integer
        Dim item As ListViewItem
        Dim int32Count As Int64

        ' With no decimal point, or a point at position 0, the value is formatted with no
        ' decimals.
        format = "F0"
        int32Count = newCount And &HFFFFFFFF
        item = lvDevices.Items.Item(key)
        If Not item Is Nothing Then
            Try
                pointLocation = item.SubItems(COL_SCALE_FACTOR).Text.IndexOf(".")
                If pointLocation > 0 Then
                    ' For a scale factor text of "0.025" the point is at index 1 in a length of 5,
                    ' giving "F3"; a count of 200 then shows "5.000".
                    format = "F" & (item.SubItems(COL_SCALE_FACTOR).Text.Length - pointLocation - 1)
                End If
                ' The factor is read back from the cell text, so an edit made in nudScaleFactor
                ' applies from the next count onward.
                item.SubItems(COL_SCALED_VALUE).Text = (CDbl(item.SubItems(COL_SCALE_FACTOR).Text) * int32Count).ToString(format)

                ' The min and max checks compare the rounded text just written, so they track the
                ' displayed value.
                If CDbl(item.SubItems(COL_MINIMUM).Text) > CDbl(item.SubItems(COL_SCALED_VALUE).Text) Then
                    item.SubItems(COL_MINIMUM).Text = item.SubItems(COL_SCALED_VALUE).Text
                End If
                If CDbl(item.SubItems(COL_MAXIMUM).Text) < CDbl(item.SubItems(COL_SCALED_VALUE).Text) Then
                    item.SubItems(COL_MAXIMUM).Text = item.SubItems(COL_SCALED_VALUE).Text
                End If

                ' The sample is taken after this row has been updated, so it includes the new
                ' value.
                If key = mLoggingKey Then
                    LogData(timeStamp)
                End If
            Catch ex As Exception
                Debug.Print("Caught exception in UpdateCount: " + ex.Message)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Compares the previous IO value stored in the row with the new one to find an edge on the
    ''' configured start or stop bit. It starts or cancels logging on that edge, then stores the new
    ''' value and records a sample for the primary device. A trigger fires only when the bit changes
    ''' into the configured state, not while it stays there.
    ''' </summary>
    Private Sub UpdateIO(ByVal newIO As UInt32, ByVal key As String, ByVal timeStamp As UInt32)
        Dim item As ListViewItem = lvDevices.Items(key)
        If Not item Is Nothing Then
            Try
                ' Triggers are read from the settings of the device that raised the event, so each
                ' device can start or stop logging on its own input bits.
                Dim settings As DeviceInfo = mDeviceSettings.GetDeviceInfo(key)
                If Not settings Is Nothing Then

                    ' A bit number n gives the mask 2^n; bit 3 gives 8.
                    Dim stopMask As Byte = 2 ^ settings.StopLoggingOnInputBit
                    Dim startMask As Byte = 2 ^ settings.StartLoggingOnInputBit
                    Dim currentStopState As DeviceInfo.eInputState
                    Dim currentStartState As DeviceInfo.eInputState
                    Dim newStopState As DeviceInfo.eInputState
                    Dim newStartState As DeviceInfo.eInputState

                    'Check whether to stop logging based on I/O 
                    'Get the current stop/start bit state
                    Dim curIO As Byte = item.SubItems(COL_IO).Text

                    'Check whether we are already logging
                    If mLoggingData Then 'Stop if necessary

                        ' Example: stop bit 2 (mask 4) with stop state High, old IO 0 and new IO 4
                        ' give Low then High, so the run is flagged to end at the next
                        ' primary-device event.
                        currentStopState = IIf((curIO And stopMask) = stopMask, DeviceInfo.eInputState.High, DeviceInfo.eInputState.Low)
                        'Get the new stop bit state
                        newStopState = IIf((newIO And stopMask) = stopMask, DeviceInfo.eInputState.High, DeviceInfo.eInputState.Low)
                        'Check whether we have to stop logging
                        If settings.AutoStopLogging = True And currentStopState <> settings.StopLoggingOnInputState And newStopState = settings.StopLoggingOnInputState Then
                            ' Only the flag is set here; LogData ends the run, restores streaming
                            ' and may auto-save when the next primary-device event arrives.
                            mDataLoggingCancelled = True
                        End If

                    Else 'Not currently logging, check whether we should start logging

                        'Check whether we should start logging
                        currentStartState = IIf((curIO And startMask) = startMask, DeviceInfo.eInputState.High, DeviceInfo.eInputState.Low)
                        'Get the new start bit state
                        newStartState = IIf((newIO And startMask) = startMask, DeviceInfo.eInputState.High, DeviceInfo.eInputState.Low)
                        'Check whether we have to start logging
                        If settings.AutoStartLogging = True And currentStartState <> settings.StartLoggingOnInputState And newStartState = settings.StartLoggingOnInputState Then
                            ' Starts the run just as the Start button does.
                            btnStartLogging_Click(Nothing, Nothing)
                        End If

                    End If
                End If

                ' Stored only after the edge checks, so the next event compares against this
                ' value.
                item.SubItems(COL_IO).Text = newIO.ToString

                ' The sample is taken after the IO cell is updated, so it records the new input
                ' state.
                If key = mLoggingKey Then
                    LogData(timeStamp)
                End If

            Catch ex As Exception
                Debug.Print("Caught exception in UpdateIO: " + ex.Message)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Called only for events from the primary device. While a run is active, each call either
    ''' appends a snapshot of every row or, once the target count is reached or a cancel is flagged,
    ''' ends the run and restores default streaming. The end is handled on the first event after the
    ''' limit, not at the moment the last sample is stored.
    ''' </summary>
    Private Sub LogData(ByVal timeStamp As Long)
        If mLoggingData Then
            Debug.Print(timeStamp.ToString)
            ' Example: with a target of 3, calls one to three store samples 0 to 2, and the fourth
            ' call takes the Else branch.
            If (mSamplesCollected < mSamplesToCollect) And Not mDataLoggingCancelled Then

                ' The first sample of a run anchors wall-clock time and device time for the
                ' timestamp conversion when saving.
                If mSamplesCollected = 0 Then
                    mDataStartTime = Date.Now
                    mStartTime = timeStamp
                End If

                'Gather data
                ReDim mSamples(mSamplesCollected).ScaledValue(mDeviceCount)
                ' ReDim with mDeviceCount creates mDeviceCount + 1 slots, enough for one entry per
                ' list row.
                ReDim mSamples(mSamplesCollected).Input(mDeviceCount)
                ' Values are parsed from the cell text, so a sample holds what the list showed at
                ' that moment for every device, not just the one that sent the event.
                For index As Integer = 0 To lvDevices.Items.Count - 1
                    'Loop through and record the current value of each item.
                    mSamples(mSamplesCollected).ScaledValue(index) = CDbl(lvDevices.Items(index).SubItems(COL_SCALED_VALUE).Text)
                    mSamples(mSamplesCollected).Input(index) = CByte(lvDevices.Items(index).SubItems(COL_IO).Text)
                    ' Every sample in the snapshot gets the primary device's event timestamp.
                    mSamples(mSamplesCollected).Timestamp = timeStamp
                Next

                'Increment counter
                mSamplesCollected = mSamplesCollected + 1
                lblSamplesCollected.Text = mSamplesCollected.ToString

            Else 'Reached target data collection (or data collection was canceled). Stop logging.

                ' Clearing the flag first keeps any later primary-device event from reaching this
                ' branch again.
                mLoggingData = False
                btnStartLogging.Enabled = True
                btnStopLogging.Enabled = False
                nudSamplesToCollect.Enabled = True
                txtLogFileName.Enabled = True
                btnSaveCollectedSamplesToFile.Enabled = True

                ' Returns every device, including the primary, to the default streaming thresholds
                ' used outside logging.
                RegisterForDeviceUpdates()

                Log(mSamplesCollected.ToString & " samples ready to be saved to file.")

                'Save to file automatically if auto-save is enabled
                If chkAutoSave.Checked = True Then
                    ' Saving here resets mDataLoggingCancelled, so the next run starts with the
                    ' flag clear either way.
                    btnSaveCollectedSamplesToFile_Click(Nothing, Nothing)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Streams every device in the list with the default encoder threshold and interval, and
    ''' re-enables IO streaming; rows without a device tag are skipped.
    ''' </summary>
    Private Sub RegisterForDeviceUpdates()
        For Each item As ListViewItem In lvDevices.Items
            If Not item.Tag Is Nothing Then
                Dim qsb As QSB_S
                qsb = item.Tag
                qsb.StreamEncoderCount(ENCODER_COUNT_THRESHOLD, OUTPUT_INTERVAL_RATE)
                qsb.StreamIO()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Raised by the device manager when a device connects or disconnects. Only QSB devices cause a
    ''' rebuild.
    ''' </summary>
    Private Sub mDeviceManager_OnConnectionChanged(ByVal args As DeviceManager.DeviceConnectionEventArgs)

        If TypeOf args.Device Is QSB_S Then
            Try
                ' The rebuild is queued onto the form's UI thread because it rebuilds controls; a
                ' failure to queue is only printed.
                Me.BeginInvoke(New RefreshQSBListDelegate(AddressOf RefreshQSBList))
            Catch ex As Exception
                Debug.Print("Caught exception in mDeviceManager_OnConnectionChanged: " + ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' RefreshQSBList must run before AddHandler, because it creates mDeviceManager; otherwise the
    ''' handler would be attached to Nothing.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Set the form text using the application product name and version
        Me.Text = Application.ProductName & " - Version " & Application.ProductVersion

        'Initializes the device manager, enumerate available devices
        RefreshQSBList()

        'Set a hanlder to receive device connection/disconnection event.
        'This event is necessary to dynamically update the device in the UI
        AddHandler mDeviceManager.OnConnectionChanged, AddressOf mDeviceManager_OnConnectionChanged

    End Sub

    ''' <summary>
    ''' Shuts the device manager down, then copies each row's displayed description and scale factor
    ''' into its saved entry. It writes the settings file and tells the user if the write fails.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'Make sure to cleanup
        If Not mDeviceManager Is Nothing Then
            ' Shutdown runs before the settings are saved, and nothing below touches the devices.
            mDeviceManager.Shutdown()
        End If

        'Save device information
        For index As Integer = 0 To lvDevices.Items.Count - 1
            ' Each device's entry, found by its connection (the item key), takes the displayed
            ' description and scale factor text and keeps its threshold and logging options.
            Dim info As DeviceInfo = mDeviceSettings.GetDeviceInfo(lvDevices.Items(index).Name)
            info.Description = lvDevices.Items(index).SubItems(COL_DESCRIPTION).Text
            info.ScaleFactor = lvDevices.Items(index).SubItems(COL_SCALE_FACTOR).Text
        Next

        ' Write returns False on failure, and the only response is the message to the user.
        If Not mDeviceSettings.Write() Then
            MessageBox.Show("Could not save the settings to " + mDeviceSettings.FileName, "Error saving settings", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    ''' <summary>
    ''' Loads the selected row's values and its saved settings into the edit controls, and brings
    ''' the device's trigger-on-match state and match value in line with the saved threshold
    ''' settings. A row without saved settings only disables the Reset button.
    ''' </summary>
    Private Sub lvDevices_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvDevices.ItemSelectionChanged
        If e.Item Is Nothing Then Exit Sub

        Dim count As UInt32
        mSelectedItem = e.Item
        Dim qsb As QSB_S
        ' Every row built by RefreshQSBList has its device in Tag.
        qsb = mSelectedItem.Tag
        mDeviceInfo = mDeviceSettings.GetDeviceInfo(qsb.Connection)
        If Not mDeviceInfo Is Nothing Then

            ' Raised for the whole load so the ValueChanged and SelectedIndexChanged handlers
            ' below skip writing back to the device.
            mChangingSelectedItem = True
            txtDescription.Text = mSelectedItem.SubItems(COL_DESCRIPTION).Text
            txtDescription.Enabled = True
            ' Decimal.Parse must accept the cell text; a value outside the control's Minimum and
            ' Maximum makes the assignment throw.
            nudScaledValue.Value = Decimal.Parse(mSelectedItem.SubItems(COL_SCALED_VALUE).Text)
            nudScaledValue.Enabled = True
            nudScaleFactor.Value = Decimal.Parse(mSelectedItem.SubItems(COL_SCALE_FACTOR).Text)
            nudScaleFactor.Enabled = True

            ' The device state follows the saved setting: on is turned off when the setting is
            ' Disabled, and off is turned on when it is Match.
            Dim triggerState As Boolean = qsb.GetTriggerOnMatch()
            If triggerState And mDeviceInfo.ThresholdOperator = DeviceInfo.eThresholdOperator.Disabled Then
                qsb.SetTriggerOnMatch(False)
            End If
            If Not triggerState And mDeviceInfo.ThresholdOperator = DeviceInfo.eThresholdOperator.Match Then
                qsb.SetTriggerOnMatch(True)
            End If

            ' The combo index is set straight from the enum value, so the list's item order must
            ' match the enum order.
            cbThresholdOperator.SelectedIndex = mDeviceInfo.ThresholdOperator
            cbThresholdOperator.Enabled = True
            nudThreshold.Value = mDeviceInfo.Threshold
            ' Index 0 disables the threshold and pulse controls, and any higher index enables
            ' them.
            nudThreshold.Enabled = cbThresholdOperator.SelectedIndex > 0

            If triggerState Then 'Sync the count with the current threshold for selected item
                ' Only when the device already had trigger-on-match on at load is its match value
                ' pushed to the saved threshold if they differ.
                count = qsb.GetMatch
                If count <> nudThreshold.Value Then
                    qsb.SetMatch(nudThreshold.Value)
                End If
            End If

            ' A saved pulse width of 0 selects index 0, and any other width selects index 1.
            cbOutputPulse.SelectedIndex = IIf(mDeviceInfo.PulseWidth = 0, 0, 1)
            cbOutputPulse.Enabled = cbThresholdOperator.SelectedIndex > 0

            btnResetCount.Enabled = True

            chkStartLoggingOnInputBit.Checked = mDeviceInfo.AutoStartLogging
            nudStartBit.Value = mDeviceInfo.StartLoggingOnInputBit
            cbStartBitState.SelectedIndex = mDeviceInfo.StartLoggingOnInputState

            chkStopLoggingOnInputBit.Checked = mDeviceInfo.AutoStopLogging
            nudStopBit.Value = mDeviceInfo.StopLoggingOnInputBit
            cbStopBitState.SelectedIndex = mDeviceInfo.StopLoggingOnInputState

            ' Cleared after the last control is set, so edits made by the user from now on reach
            ' the device and the settings.
            mChangingSelectedItem = False
        Else
            btnResetCount.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Copies a user edit to both the list cell and the saved settings, so the description survives
    ''' a rebuild and is saved on close.
    ''' </summary>
    Private Sub txtDescription_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescription.TextChanged
        If mSelectedItem IsNot Nothing And Not mChangingSelectedItem Then
            mSelectedItem.SubItems(COL_DESCRIPTION).Text = txtDescription.Text
            mDeviceInfo.Description = txtDescription.Text
        End If
    End Sub


    ''' <summary>
    ''' Turns an edited scaled value back into a raw count and writes it to the device. It then
    ''' shows the value and widens the row's min and max. Example: 5 with a factor of 0.025 sets the
    ''' count to 200. A zero factor makes the division throw; the exception is caught and printed,
    ''' and the display still updates.
    ''' </summary>
    Private Sub nudScaledValue_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudScaledValue.ValueChanged
        If mSelectedItem IsNot Nothing And Not mChangingSelectedItem Then
            Dim qsb As QSB_S = mSelectedItem.Tag
            Try
                qsb.SetCount(nudScaledValue.Value / nudScaleFactor.Value)
            Catch ex As Exception
                Debug.Print("Caught exception setting count: " & ex.Message)
            End Try

            'Modify the scaled value
            mSelectedItem.SubItems(COL_SCALED_VALUE).Text = nudScaledValue.Value
            ' The min and max cells are widened the same way UpdateCount does, so a manual set
            ' counts as a reading.
            If CDbl(mSelectedItem.SubItems(COL_MINIMUM).Text) > CDbl(mSelectedItem.SubItems(COL_SCALED_VALUE).Text) Then
                mSelectedItem.SubItems(COL_MINIMUM).Text = mSelectedItem.SubItems(COL_SCALED_VALUE).Text
            End If
            If CDbl(mSelectedItem.SubItems(COL_MAXIMUM).Text) < CDbl(mSelectedItem.SubItems(COL_SCALED_VALUE).Text) Then
                mSelectedItem.SubItems(COL_MAXIMUM).Text = mSelectedItem.SubItems(COL_SCALED_VALUE).Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' The new factor goes to both the settings and the row cell; UpdateCount reads the cell, so
    ''' the next count uses it.
    ''' </summary>
    Private Sub nudScaleFactor_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudScaleFactor.ValueChanged
        If mDeviceInfo IsNot Nothing And Not mChangingSelectedItem Then
            mDeviceInfo.ScaleFactor = nudScaleFactor.Value
            mSelectedItem.SubItems(COL_SCALE_FACTOR).Text = nudScaleFactor.Value
        End If
    End Sub

    ''' <summary>
    ''' Only the saved setting changes here; the device's match value is synced when the row is
    ''' selected again.
    ''' </summary>
    Private Sub nudThreshold_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudThreshold.ValueChanged
        If mDeviceInfo IsNot Nothing And Not mChangingSelectedItem Then
            mDeviceInfo.Threshold = nudThreshold.Value
        End If
    End Sub

    ''' <summary>
    ''' Zeroes the device count, the displayed value and the row's min and max. Setting
    ''' nudScaledValue to 0 also runs its change handler, which writes a count of 0 again and
    ''' updates the scaled cell.
    ''' </summary>
    Private Sub btnResetCount_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResetCount.Click
        If mSelectedItem Is Nothing Then Exit Sub
        If mSelectedItem.Tag Is Nothing Then Exit Sub

        Dim qsb As QSB_S = mSelectedItem.Tag
        qsb.SetCount(0)
        nudScaledValue.Value = 0
        mSelectedItem.SubItems(COL_MINIMUM).Text = 0
        mSelectedItem.SubItems(COL_MAXIMUM).Text = 0

    End Sub

#Region "Data Logging"

    ''' <summary>
    ''' Loads a saved log into lvDataLog, up to the number of rows set in nudMaxDataLogEntries. The
    ''' first line must start with "Record"; if not, no rows load and an error is shown in the
    ''' status bar. Any failure, including an unreadable or missing file, is caught and logged in
    ''' the status bar.
    ''' </summary>
    Private Sub btnReadLogFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadLogFile.Click

        Dim lineCount As Int64
        Dim maxDataLogItems As Int64 = nudMaxDataLogEntries.Value
        Dim line As String
        Dim lineData() As String
        Dim item As ListViewItem = Nothing
        Dim validFormat As Boolean = False

        'Clear the log listview
        lvDataLog.Items.Clear()

        Try
            ' An empty file gives a Nothing first line, so Length throws and the outer Catch logs
            ' it.
            Using sr As New System.IO.StreamReader(txtLogFileName.Text)

                'Read header line and verify File's format
                line = sr.ReadLine
                If line.Length > 0 Then
                    Dim columnMatchError As Boolean = False
                    ' Each header field must be contained in the column text at the same position.
                    ' At the first mismatch, the columns are replaced by the file's header fields.
                    If line.StartsWith("Record") Then
                        validFormat = True
                        lineData = line.Split(vbTab)
                        Dim colIndex As Integer = 0
                        For Each l As String In lineData
                            If Not lvDataLog.Columns(colIndex).Text.Contains(l) Then
                                columnMatchError = True
                                Exit For
                            End If
                            colIndex = colIndex + 1
                        Next
                        If columnMatchError Then
                            lvDataLog.Columns.Clear()
                            For Each l As String In lineData
                                lvDataLog.Columns.Add(l)
                            Next
                        End If
                    End If
                End If

                line = sr.ReadLine
                ' Reading stops at end of file or when the row limit is reached, whichever comes
                ' first.
                Do While validFormat And Not (line Is Nothing) And lineCount < maxDataLogItems

                    lineCount = lineCount + 1
                    'Read next line
                    lineData = line.Split(vbTab)
                    ' The first field starts a new row and each later field becomes a cell of that
                    ' row, so rows with more fields than columns still load all their values.
                    For col As Integer = 0 To lineData.Length - 1
                        If col = 0 Then
                            item = lvDataLog.Items.Add(lineData(col))
                        Else
                            item.SubItems.Add(lineData(col))
                        End If
                    Next
                    'Read next line of the input file
                    line = sr.ReadLine
                Loop
                If Not validFormat Then
                    Log("Error reading " + txtLogFileName.Text + ", invalid file format.")
                End If

                sr.Close()
            End Using

        Catch ex As Exception
            Log("Caught exception reading data log file to listview: " & ex.ToString)
        End Try

    End Sub

    Private Sub btnClearLogListView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearLogListView.Click
        lvDataLog.Items.Clear()
    End Sub

    ''' <summary>
    ''' Lets the user choose the log path. Overwrite and create prompts are off because the file may
    ''' be appended to rather than replaced, and an empty name defaults to "Logfile.txt".
    ''' </summary>
    Private Sub btnSetLogFileName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetLogFileName.Click
        Dim dlgSaveFile As New SaveFileDialog

        dlgSaveFile.Title = "Where do you want to save the log file?"
        dlgSaveFile.InitialDirectory = Application.StartupPath
        dlgSaveFile.Filter = EXCEL_FILE_FILTER
        dlgSaveFile.RestoreDirectory = True
        dlgSaveFile.FileName = IIf(txtLogFileName.Text.Length > 0, txtLogFileName.Text, "Logfile.txt")
        dlgSaveFile.CheckFileExists = False
        dlgSaveFile.CreatePrompt = False
        dlgSaveFile.OverwritePrompt = False

        If dlgSaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtLogFileName.Text = dlgSaveFile.FileName
        End If
    End Sub

    ''' <summary>
    ''' Starts a run. The device whose text matches the primary-axis combo streams with the user's
    ''' threshold and sampling period and becomes the logging key; every other device gets the
    ''' default stream. The counters and mSamples are then reset. UpdateIO calls this with Nothing
    ''' arguments when a start-bit edge is seen.
    ''' </summary>
    Private Sub btnStartLogging_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartLogging.Click

        'Configure QSBs for data stream
        Dim qsb As QSB_S

        For Each item As ListViewItem In lvDevices.Items
            If Not item.Tag Is Nothing Then
                qsb = item.Tag

                ' Matching is done on display text, so two devices with the same text would both
                ' be configured as primary, and the key ends up as the last one.
                If item.Text = cbPrimaryAxis.Text Then 'Config Primary device per selected config
                    qsb.StreamEncoderCount(nudEncoderCountThreshold.Value, nudSamplingPeriod.Value)

                    mLoggingKey = qsb.Connection
                Else
                    qsb.StreamEncoderCount(ENCODER_COUNT_THRESHOLD, OUTPUT_INTERVAL_RATE)

                End If

                If chkIgnoreIO.Checked Then
                    qsb.ReadRegister(QSB.Register.InputState)
                End If

            End If
        Next

        'Log start of data collection
        Log("Logging started")

        'Disable what should be disabled
        btnStartLogging.Enabled = False
        ' Changing the sample target or file name is locked while a run is active.
        btnStopLogging.Enabled = True
        nudSamplesToCollect.Enabled = False
        txtLogFileName.Enabled = False

        'Start data logging
        mLoggingData = True
        ' The counter is reset before any event can call LogData, so the first sample lands at
        ' index 0 and sets the time anchor.
        mSamplesCollected = 0
        mSamplesToCollect = nudSamplesToCollect.Value
        lblSamplesCollected.Text = "0"

        ' Creates mSamplesToCollect + 1 empty entries, which discards the samples of any previous
        ' run.
        ReDim mSamples(mSamplesToCollect)
        mDataLoggingCancelled = False

        Log("Collecting samples...")

    End Sub

    ''' <summary>
    ''' Ends a run at once. mLoggingData is cleared here, so LogData's end-of-run branch never runs
    ''' for this stop, and this method does its own streaming reset, UI restore and optional
    ''' auto-save. Samples already collected are kept for saving.
    ''' </summary>
    Private Sub btnStopLogging_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopLogging.Click

        'Set the flags that will stop data collection
        If mLoggingData And Not mDataLoggingCancelled Then
            mDataLoggingCancelled = True
        End If

        'Make sure to save the collected samples so far.
        If mSamplesCollected > 0 Then
            ' The Save button is enabled only when there is at least one sample to write.
            btnSaveCollectedSamplesToFile.Enabled = True
            Log(mSamplesCollected.ToString + " samples ready to be saved to file.")
        Else
            Log("No samples collected. Data logging canceled.")
        End If

        'Update UI status
        btnStopLogging.Enabled = False

        'Stel had-off of data collection
        mLoggingData = False
        ' As at the end of a run in LogData, every device returns to the default stream.
        RegisterForDeviceUpdates()

        'Update the ui accordingly
        btnStartLogging.Enabled = True
        ' The sample target and file name can be edited again once the run has ended.
        nudSamplesToCollect.Enabled = True
        txtLogFileName.Enabled = True

        'Save the samples collected so far automatically if auto-save is enabled
        If mSamplesCollected > 0 And chkAutoSave.Checked Then
            ' Auto-save runs only when samples exist, so an empty run never writes a header-only
            ' file.
            btnSaveCollectedSamplesToFile_Click(Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Writes the samples collected so far to the log file; also called with Nothing arguments by
    ''' the auto-save paths.
    ''' </summary>
    Private Sub btnSaveCollectedSamplesToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveCollectedSamplesToFile.Click
        SaveCollectedDataToFile()
    End Sub

    ''' <summary>
    ''' Writes mSamples to the log file, one tab-separated row per sample. Each row has a 1-based
    ''' record number, a value and an input per device, an absolute time and the seconds since the
    ''' previous sample. A header is written when the file is new or overwrite is selected;
    ''' otherwise rows are appended. Errors go to the status bar.
    ''' </summary>
    Private Sub SaveCollectedDataToFile()

        Dim line As New System.Text.StringBuilder("")
        Dim lastTimeStamp As Int64
        Dim timeDiff As Int64
        Dim timeStamp As Date

        'Stop logging data
        mLoggingData = False
        ' The cancel flag is cleared before writing; the loop stops after the current row once it
        ' is set.
        mDataLoggingCancelled = False
        btnStopLogging.Enabled = True
        Log("Saving collected samples to file...")
        Me.Refresh()

        Try

            ' Existence is checked before the writer opens the path, because opening it creates
            ' the file.
            Dim fileExists As Boolean = IO.File.Exists(txtLogFileName.Text)
            ' The second argument is the append flag, so Overwrite replaces the file and Append
            ' adds rows to the end.
            Using sw As New IO.StreamWriter(txtLogFileName.Text, Not optOverwriteLogFile.Checked)
                Dim i As Int64

                'Write header if file does not exist, or that we are set to overwrite
                If Not fileExists Or optOverwriteLogFile.Checked Then
                    'write the header
                    line.Append("Record")
                    For h As Integer = 0 To lvDevices.Items.Count - 1
                        line.Append(vbTab & lvDevices.Items(h).SubItems(COL_DESCRIPTION).Text & " Value")
                        line.Append(vbTab & lvDevices.Items(h).SubItems(COL_DESCRIPTION).Text & " Input")
                    Next
                    line.Append(vbTab & "TimeStamp" & vbTab & "TimeDifference")
                    sw.WriteLine(line.ToString)
                End If

                ' Starting from the first sample's own timestamp makes the first row's time
                ' difference 0.
                lastTimeStamp = mSamples(0).Timestamp

                ' The row loop runs zero times when no samples were collected.
                For i = 0 To mSamplesCollected - 1 'Loop through and record the current value of each item.
                    line = New System.Text.StringBuilder

                    timeDiff = mSamples(i).Timestamp - lastTimeStamp
                    lastTimeStamp = mSamples(i).Timestamp
                    ' Example: with a first-sample timestamp of 1000, a sample at 1512 is 512
                    ' units later, which is 1 second after mDataStartTime.
                    timeStamp = mDataStartTime.AddSeconds((mSamples(i).Timestamp - mStartTime) * QSB_TIME_PERIOD)
                    line.Append((i + 1).ToString)
                    For index As Integer = 0 To mDeviceCount - 1
                        line.Append(vbTab & mSamples(i).ScaledValue(index).ToString)
                        line.Append(vbTab & mSamples(i).Input(index).ToString)
                    Next
                    ' Five fractional-second digits are written; the header's TimeStamp column
                    ' holds this value.
                    line.Append(vbTab & timeStamp.ToString("MM/dd/yyyy HH:mm:ss.fffff"))
                    ' The difference from the previous row in seconds; 1024 units gives 2.
                    line.Append(vbTab & (timeDiff * QSB_TIME_PERIOD).ToString)
                    sw.WriteLine(line.ToString)
                    If mDataLoggingCancelled Then
                        Log("Data collection canceled!")
                        Exit For
                    End If
                Next
                'Flush remaining data
                sw.Flush()
                'Close the file
                sw.Close()

                ' After a full pass, i equals mSamplesCollected, the number of rows written.
                Log(i.ToString() & " samples saved to file.")

                btnSaveCollectedSamplesToFile.Enabled = False
            End Using
        Catch ex As Exception
            Log("Caught exception saving collected data to file: " & ex.Message)
        End Try
        ' Stop is disabled whether or not the write succeeded.
        btnStopLogging.Enabled = False

    End Sub

#End Region

    ''' <summary>
    ''' Shows a status message; each call replaces the previous one.
    ''' </summary>
    Private Sub Log(ByVal data As String)
        ToolStripStatusLabel1.Text = data
    End Sub

    ''' <summary>
    ''' Sets the selected device's input-interrupt configuration and saves the pulse width. The
    ''' selected index is both the register value and the stored width, with 0 meaning none. Nothing
    ''' is written while a selection is loading.
    ''' </summary>
    Private Sub cbOutputPulse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbOutputPulse.SelectedIndexChanged

        If mSelectedItem IsNot Nothing And cbOutputPulse.SelectedIndex > -1 And Not mChangingSelectedItem Then
            Dim qsb As QSB_S = mSelectedItem.Tag

            If cbOutputPulse.SelectedIndex = 0 Then
                qsb.WriteRegister(QSB.Register.InputInterruptConfig, 0)
                mDeviceInfo.PulseWidth = 0
            Else
                qsb.WriteRegister(QSB.Register.InputInterruptConfig, cbOutputPulse.SelectedIndex)
                mDeviceInfo.PulseWidth = cbOutputPulse.SelectedIndex
            End If

        End If

    End Sub

    ''' <summary>
    ''' Index 1 turns on trigger-on-match and configures the first IO pin as an alternate digital
    ''' output, tri-stated and active low. It also clears the input-interrupt configuration and the
    ''' device status. Any other index turns the trigger off. In both cases the threshold and pulse
    ''' controls follow the choice, and the operator is saved.
    ''' </summary>
    Private Sub cbThresholdOperator_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbThresholdOperator.SelectedIndexChanged

        If mSelectedItem IsNot Nothing And cbOutputPulse.SelectedIndex > -1 And Not mChangingSelectedItem Then
            Dim qsb As QSB_S = mSelectedItem.Tag

            If cbThresholdOperator.SelectedIndex = 1 Then
                qsb.SetTriggerOnMatch(True)

                'Set the I/O pin to a digital output that toggles when the count exceeds the preset, this is useful when used to wake an MCU out of a low power mode
                Dim direction(3) As QSB.IODirection
                ' Each array has four entries, indexes 0 to 3; only entry 0 is set, and the rest
                ' keep their default values.
                direction(0) = QSB.IODirection.dioAlternateDigitalOutput
                Dim triState(3) As Boolean
                triState(0) = True
                Dim polarity(3) As QSB.InterruptPolarity
                polarity(0) = QSB.InterruptPolarity.dioActiveLow
                qsb.SetIOConfiguration(direction, triState, polarity, True)

                ' The interrupt configuration and the status are cleared after the IO is
                ' reconfigured, so the device starts from a cleared state.
                qsb.WriteRegister(QSB.Register.InputInterruptConfig, 0)
                qsb.ClearStatus()

                'Update UI status
                nudThreshold.Enabled = True
                cbOutputPulse.Enabled = True

                mDeviceInfo.ThresholdOperator = DeviceInfo.eThresholdOperator.Match
            Else
                ' The pin configuration set for Match is not undone here; only the trigger is
                ' turned off.
                qsb.SetTriggerOnMatch(False)

                'Update UI
                nudThreshold.Enabled = False
                cbOutputPulse.Enabled = False

                mDeviceInfo.ThresholdOperator = DeviceInfo.eThresholdOperator.Disabled

            End If
        End If

    End Sub

    ''' <summary>
    ''' Logging and log reading need a file name, so both buttons are enabled only when the name is
    ''' not empty.
    ''' </summary>
    Private Sub txtLogFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLogFileName.TextChanged
        btnStartLogging.Enabled = txtLogFileName.Text.Length > 0
        btnReadLogFile.Enabled = btnStartLogging.Enabled
        ' The check guards the text change that can happen before RefreshQSBList creates the
        ' settings.
        If mDeviceSettings IsNot Nothing Then
            mDeviceSettings.LogFileName = txtLogFileName.Text
        End If
    End Sub

    ''' <summary>
    ''' Keeps the saved sample target in step with the control so it is written out on close.
    ''' </summary>
    Private Sub nudSamplesToCollect_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudSamplesToCollect.ValueChanged
        If mDeviceSettings IsNot Nothing Then
            mDeviceSettings.SamplesToCollect = nudSamplesToCollect.Value
        End If
    End Sub

    ''' <summary>
    ''' Only the button being checked writes, so the pair of CheckedChanged events from one click
    ''' writes the setting once.
    ''' </summary>
    Private Sub optOverwriteLogFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optOverwriteLogFile.CheckedChanged
        If mDeviceSettings IsNot Nothing And optOverwriteLogFile.Checked Then
            mDeviceSettings.Overwrite = True
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the overwrite handler; only the newly checked button writes to the settings.
    ''' </summary>
    Private Sub optAppendToLogFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAppendToLogFile.CheckedChanged

        If mDeviceSettings IsNot Nothing And optAppendToLogFile.Checked Then
            mDeviceSettings.Overwrite = False
        End If

    End Sub

    ''' <summary>
    ''' Keeps the auto-save choice in the settings; the end-of-run paths read the checkbox itself.
    ''' </summary>
    Private Sub chkAutoSave_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoSave.CheckedChanged
        If mDeviceSettings IsNot Nothing Then
            mDeviceSettings.AutoSave = chkAutoSave.Checked
        End If
    End Sub

    ''' <summary>
    ''' The bit and state controls are enabled only while the start trigger is on; the saved flag is
    ''' what UpdateIO checks.
    ''' </summary>
    Private Sub chkStartLoggingOnInputBit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStartLoggingOnInputBit.CheckedChanged
        nudStartBit.Enabled = chkStartLoggingOnInputBit.Checked
        cbStartBitState.Enabled = chkStartLoggingOnInputBit.Checked
        If mDeviceInfo IsNot Nothing Then
            mDeviceInfo.AutoStartLogging = chkStartLoggingOnInputBit.Checked
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the start trigger handler for the stop trigger, which UpdateIO checks only while
    ''' logging.
    ''' </summary>
    Private Sub chkStopLoggingOnInputBit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStopLoggingOnInputBit.CheckedChanged
        nudStopBit.Enabled = chkStopLoggingOnInputBit.Checked
        cbStopBitState.Enabled = chkStopLoggingOnInputBit.Checked
        If mDeviceInfo IsNot Nothing Then
            mDeviceInfo.AutoStopLogging = chkStopLoggingOnInputBit.Checked
        End If
    End Sub

    ''' <summary>
    ''' The bit number becomes the start mask 2^n in UpdateIO.
    ''' </summary>
    Private Sub nudStartBit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudStartBit.ValueChanged
        If mDeviceInfo IsNot Nothing Then
            mDeviceInfo.StartLoggingOnInputBit = nudStartBit.Value
        End If
    End Sub

    ''' <summary>
    ''' The bit number becomes the stop mask 2^n in UpdateIO.
    ''' </summary>
    Private Sub nudStopBit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudStopBit.ValueChanged
        If mDeviceInfo IsNot Nothing Then
            mDeviceInfo.StopLoggingOnInputBit = nudStopBit.Value
        End If
    End Sub

    ''' <summary>
    ''' The combo index is stored as the input state; UpdateIO compares it with High or Low.
    ''' </summary>
    Private Sub cbStartBitState_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbStartBitState.SelectedIndexChanged
        If mDeviceInfo IsNot Nothing Then
            mDeviceInfo.StartLoggingOnInputState = cbStartBitState.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' The combo index is stored as the stop input state, which UpdateIO compares with the state
    ''' computed from the stop bit.
    ''' </summary>
    Private Sub cbStopBitState_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbStopBitState.SelectedIndexChanged
        If mDeviceInfo IsNot Nothing Then
            mDeviceInfo.StopLoggingOnInputState = cbStopBitState.SelectedIndex
        End If
    End Sub

End Class
