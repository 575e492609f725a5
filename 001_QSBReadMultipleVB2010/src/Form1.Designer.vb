<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.lvDevices = New SyreLix.ListViewNF
        Me.colDevice = New System.Windows.Forms.ColumnHeader
        Me.colDescription = New System.Windows.Forms.ColumnHeader
        Me.colScaledValue = New System.Windows.Forms.ColumnHeader
        Me.colScaleFactor = New System.Windows.Forms.ColumnHeader
        Me.colMinimum = New System.Windows.Forms.ColumnHeader
        Me.colMaximum = New System.Windows.Forms.ColumnHeader
        Me.colIO = New System.Windows.Forms.ColumnHeader
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.chkAutoSave = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.nudScaleFactor = New System.Windows.Forms.NumericUpDown
        Me.label23 = New System.Windows.Forms.Label
        Me.txtLogFileName = New System.Windows.Forms.TextBox
        Me.btnSetLogFileName = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.nudThreshold = New System.Windows.Forms.NumericUpDown
        Me.nudScaledValue = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnResetCount = New System.Windows.Forms.Button
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnReadLogFile = New System.Windows.Forms.Button
        Me.btnClearLogListView = New System.Windows.Forms.Button
        Me.nudMaxDataLogEntries = New System.Windows.Forms.NumericUpDown
        Me.btnStartLogging = New System.Windows.Forms.Button
        Me.btnSaveCollectedSamplesToFile = New System.Windows.Forms.Button
        Me.btnStopLogging = New System.Windows.Forms.Button
        Me.optAppendToLogFile = New System.Windows.Forms.RadioButton
        Me.nudSamplesToCollect = New System.Windows.Forms.NumericUpDown
        Me.optOverwriteLogFile = New System.Windows.Forms.RadioButton
        Me.nudStopBit = New System.Windows.Forms.NumericUpDown
        Me.nudStartBit = New System.Windows.Forms.NumericUpDown
        Me.nudEncoderCountThreshold = New System.Windows.Forms.NumericUpDown
        Me.nudSamplingPeriod = New System.Windows.Forms.NumericUpDown
        Me.cbPrimaryAxis = New System.Windows.Forms.ComboBox
        Me.lvDataLog = New SyreLix.ListViewNF
        Me.colRecord = New System.Windows.Forms.ColumnHeader
        Me.colCount = New System.Windows.Forms.ColumnHeader
        Me.colStatus = New System.Windows.Forms.ColumnHeader
        Me.colInput = New System.Windows.Forms.ColumnHeader
        Me.colTimeStamp = New System.Windows.Forms.ColumnHeader
        Me.colTimeDiffInSeconds = New System.Windows.Forms.ColumnHeader
        Me.label36 = New System.Windows.Forms.Label
        Me.label32 = New System.Windows.Forms.Label
        Me.lblSamplesCollected = New System.Windows.Forms.Label
        Me.label35 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cbOutputPulse = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.cbThresholdOperator = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkStopLoggingOnInputBit = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.cbStopBitState = New System.Windows.Forms.ComboBox
        Me.cbStartBitState = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.chkStartLoggingOnInputBit = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.label33 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.chkIgnoreIO = New System.Windows.Forms.CheckBox
        CType(Me.nudScaleFactor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudScaledValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.nudMaxDataLogEntries, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSamplesToCollect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStopBit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStartBit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudEncoderCountThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSamplingPeriod, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lvDevices
        '
        Me.lvDevices.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvDevices.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDevice, Me.colDescription, Me.colScaledValue, Me.colScaleFactor, Me.colMinimum, Me.colMaximum, Me.colIO})
        Me.lvDevices.FullRowSelect = True
        Me.lvDevices.GridLines = True
        Me.lvDevices.HideSelection = False
        Me.lvDevices.LargeImageList = Me.ImageList1
        Me.lvDevices.Location = New System.Drawing.Point(12, 12)
        Me.lvDevices.Name = "lvDevices"
        Me.lvDevices.Size = New System.Drawing.Size(726, 119)
        Me.lvDevices.SmallImageList = Me.ImageList1
        Me.lvDevices.TabIndex = 11
        Me.lvDevices.UseCompatibleStateImageBehavior = False
        Me.lvDevices.View = System.Windows.Forms.View.Details
        '
        'colDevice
        '
        Me.colDevice.Text = "Device"
        Me.colDevice.Width = 164
        '
        'colDescription
        '
        Me.colDescription.Text = "Description"
        Me.colDescription.Width = 122
        '
        'colScaledValue
        '
        Me.colScaledValue.Text = "Scaled Value"
        Me.colScaledValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colScaledValue.Width = 106
        '
        'colScaleFactor
        '
        Me.colScaleFactor.Text = "Scale Factor"
        Me.colScaleFactor.Width = 102
        '
        'colMinimum
        '
        Me.colMinimum.Text = "Minimum"
        Me.colMinimum.Width = 79
        '
        'colMaximum
        '
        Me.colMaximum.Text = "Maximum"
        Me.colMaximum.Width = 81
        '
        'colIO
        '
        Me.colIO.Text = "I/O"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "QSB.ico")
        '
        'chkAutoSave
        '
        Me.chkAutoSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAutoSave.AutoSize = True
        Me.chkAutoSave.Location = New System.Drawing.Point(12, 552)
        Me.chkAutoSave.Name = "chkAutoSave"
        Me.chkAutoSave.Size = New System.Drawing.Size(106, 24)
        Me.chkAutoSave.TabIndex = 12
        Me.chkAutoSave.Text = "Auto Save "
        Me.ToolTip1.SetToolTip(Me.chkAutoSave, "Check to automatically save collected data to file after sample have been collect" & _
                "ed.")
        Me.chkAutoSave.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 212)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 20)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Scale Factor"
        '
        'nudScaleFactor
        '
        Me.nudScaleFactor.DecimalPlaces = 8
        Me.nudScaleFactor.Enabled = False
        Me.nudScaleFactor.Location = New System.Drawing.Point(127, 209)
        Me.nudScaleFactor.Maximum = New Decimal(New Integer() {1215752191, 23, 0, 0})
        Me.nudScaleFactor.Minimum = New Decimal(New Integer() {1215752191, 23, 0, -2147483648})
        Me.nudScaleFactor.Name = "nudScaleFactor"
        Me.nudScaleFactor.Size = New System.Drawing.Size(108, 26)
        Me.nudScaleFactor.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.nudScaleFactor, "This value is multiplied by the encoder count to produce the scaled value.")
        Me.nudScaleFactor.Value = New Decimal(New Integer() {19685, 0, 0, 524288})
        '
        'label23
        '
        Me.label23.AutoSize = True
        Me.label23.Location = New System.Drawing.Point(13, 294)
        Me.label23.Name = "label23"
        Me.label23.Size = New System.Drawing.Size(65, 20)
        Me.label23.TabIndex = 18
        Me.label23.Text = "Log File"
        '
        'txtLogFileName
        '
        Me.txtLogFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLogFileName.Location = New System.Drawing.Point(87, 291)
        Me.txtLogFileName.Name = "txtLogFileName"
        Me.txtLogFileName.Size = New System.Drawing.Size(617, 26)
        Me.txtLogFileName.TabIndex = 19
        '
        'btnSetLogFileName
        '
        Me.btnSetLogFileName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSetLogFileName.Location = New System.Drawing.Point(707, 290)
        Me.btnSetLogFileName.Name = "btnSetLogFileName"
        Me.btnSetLogFileName.Size = New System.Drawing.Size(31, 28)
        Me.btnSetLogFileName.TabIndex = 20
        Me.btnSetLogFileName.Text = "..."
        Me.btnSetLogFileName.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 144)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 20)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "Description"
        '
        'txtDescription
        '
        Me.txtDescription.Enabled = False
        Me.txtDescription.Location = New System.Drawing.Point(127, 141)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(180, 26)
        Me.txtDescription.TabIndex = 22
        Me.ToolTip1.SetToolTip(Me.txtDescription, "Enter device description.")
        '
        'nudThreshold
        '
        Me.nudThreshold.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudThreshold.DecimalPlaces = 8
        Me.nudThreshold.Enabled = False
        Me.nudThreshold.Location = New System.Drawing.Point(627, 141)
        Me.nudThreshold.Maximum = New Decimal(New Integer() {1215752191, 23, 0, 0})
        Me.nudThreshold.Minimum = New Decimal(New Integer() {1215752191, 23, 0, -2147483648})
        Me.nudThreshold.Name = "nudThreshold"
        Me.nudThreshold.Size = New System.Drawing.Size(111, 26)
        Me.nudThreshold.TabIndex = 24
        Me.ToolTip1.SetToolTip(Me.nudThreshold, "The threshold value is ")
        Me.nudThreshold.Value = New Decimal(New Integer() {1, 0, 0, 393216})
        '
        'nudScaledValue
        '
        Me.nudScaledValue.DecimalPlaces = 8
        Me.nudScaledValue.Enabled = False
        Me.nudScaledValue.Location = New System.Drawing.Point(127, 177)
        Me.nudScaledValue.Maximum = New Decimal(New Integer() {1215752191, 23, 0, 0})
        Me.nudScaledValue.Minimum = New Decimal(New Integer() {1215752191, 23, 0, -2147483648})
        Me.nudScaledValue.Name = "nudScaledValue"
        Me.nudScaledValue.Size = New System.Drawing.Size(108, 26)
        Me.nudScaledValue.TabIndex = 30
        Me.ToolTip1.SetToolTip(Me.nudScaledValue, "Setting this value will change the encoder count value = scaled value / scale fac" & _
                "tor.")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(13, 180)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(103, 20)
        Me.Label5.TabIndex = 29
        Me.Label5.Text = "Scaled Value"
        '
        'btnResetCount
        '
        Me.btnResetCount.Enabled = False
        Me.btnResetCount.Location = New System.Drawing.Point(242, 177)
        Me.btnResetCount.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnResetCount.Name = "btnResetCount"
        Me.btnResetCount.Size = New System.Drawing.Size(65, 26)
        Me.btnResetCount.TabIndex = 31
        Me.btnResetCount.Text = "Reset"
        Me.ToolTip1.SetToolTip(Me.btnResetCount, "Set the encoder counter value to zero.")
        Me.btnResetCount.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 588)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(752, 22)
        Me.StatusStrip1.TabIndex = 32
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(737, 17)
        Me.ToolStripStatusLabel1.Spring = True
        Me.ToolStripStatusLabel1.Text = "Ready"
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnReadLogFile
        '
        Me.btnReadLogFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReadLogFile.Enabled = False
        Me.btnReadLogFile.Location = New System.Drawing.Point(582, 549)
        Me.btnReadLogFile.Name = "btnReadLogFile"
        Me.btnReadLogFile.Size = New System.Drawing.Size(75, 26)
        Me.btnReadLogFile.TabIndex = 40
        Me.btnReadLogFile.Text = "Read"
        Me.ToolTip1.SetToolTip(Me.btnReadLogFile, "Click to open, read, and display contents of the log file.")
        Me.btnReadLogFile.UseVisualStyleBackColor = True
        '
        'btnClearLogListView
        '
        Me.btnClearLogListView.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearLogListView.Location = New System.Drawing.Point(663, 550)
        Me.btnClearLogListView.Name = "btnClearLogListView"
        Me.btnClearLogListView.Size = New System.Drawing.Size(75, 26)
        Me.btnClearLogListView.TabIndex = 39
        Me.btnClearLogListView.Text = "Clear"
        Me.ToolTip1.SetToolTip(Me.btnClearLogListView, "Click to clear sample data from the listview.")
        Me.btnClearLogListView.UseVisualStyleBackColor = True
        '
        'nudMaxDataLogEntries
        '
        Me.nudMaxDataLogEntries.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudMaxDataLogEntries.Location = New System.Drawing.Point(511, 550)
        Me.nudMaxDataLogEntries.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudMaxDataLogEntries.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMaxDataLogEntries.Name = "nudMaxDataLogEntries"
        Me.nudMaxDataLogEntries.Size = New System.Drawing.Size(65, 26)
        Me.nudMaxDataLogEntries.TabIndex = 38
        Me.ToolTip1.SetToolTip(Me.nudMaxDataLogEntries, "Enter the maximum number of samples to read and display from the log file.")
        Me.nudMaxDataLogEntries.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'btnStartLogging
        '
        Me.btnStartLogging.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStartLogging.Enabled = False
        Me.btnStartLogging.Location = New System.Drawing.Point(501, 353)
        Me.btnStartLogging.Name = "btnStartLogging"
        Me.btnStartLogging.Size = New System.Drawing.Size(75, 26)
        Me.btnStartLogging.TabIndex = 46
        Me.btnStartLogging.Text = "Start"
        Me.ToolTip1.SetToolTip(Me.btnStartLogging, "Click to begin collecting samples.")
        Me.btnStartLogging.UseVisualStyleBackColor = True
        '
        'btnSaveCollectedSamplesToFile
        '
        Me.btnSaveCollectedSamplesToFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveCollectedSamplesToFile.Enabled = False
        Me.btnSaveCollectedSamplesToFile.Location = New System.Drawing.Point(663, 353)
        Me.btnSaveCollectedSamplesToFile.Name = "btnSaveCollectedSamplesToFile"
        Me.btnSaveCollectedSamplesToFile.Size = New System.Drawing.Size(75, 26)
        Me.btnSaveCollectedSamplesToFile.TabIndex = 48
        Me.btnSaveCollectedSamplesToFile.Text = "Save"
        Me.ToolTip1.SetToolTip(Me.btnSaveCollectedSamplesToFile, "Save collected samples to file.")
        Me.btnSaveCollectedSamplesToFile.UseVisualStyleBackColor = True
        '
        'btnStopLogging
        '
        Me.btnStopLogging.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStopLogging.Enabled = False
        Me.btnStopLogging.Location = New System.Drawing.Point(582, 353)
        Me.btnStopLogging.Name = "btnStopLogging"
        Me.btnStopLogging.Size = New System.Drawing.Size(75, 26)
        Me.btnStopLogging.TabIndex = 47
        Me.btnStopLogging.Text = "Stop"
        Me.ToolTip1.SetToolTip(Me.btnStopLogging, "Click to stop collecting samples.")
        Me.btnStopLogging.UseVisualStyleBackColor = True
        '
        'optAppendToLogFile
        '
        Me.optAppendToLogFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optAppendToLogFile.AutoSize = True
        Me.optAppendToLogFile.Location = New System.Drawing.Point(600, 321)
        Me.optAppendToLogFile.Name = "optAppendToLogFile"
        Me.optAppendToLogFile.Size = New System.Drawing.Size(83, 24)
        Me.optAppendToLogFile.TabIndex = 45
        Me.optAppendToLogFile.Text = "Append"
        Me.ToolTip1.SetToolTip(Me.optAppendToLogFile, "Select to append sample data to an existing log file.")
        Me.optAppendToLogFile.UseVisualStyleBackColor = True
        '
        'nudSamplesToCollect
        '
        Me.nudSamplesToCollect.Location = New System.Drawing.Point(209, 323)
        Me.nudSamplesToCollect.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.nudSamplesToCollect.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudSamplesToCollect.Name = "nudSamplesToCollect"
        Me.nudSamplesToCollect.Size = New System.Drawing.Size(98, 26)
        Me.nudSamplesToCollect.TabIndex = 43
        Me.ToolTip1.SetToolTip(Me.nudSamplesToCollect, "Enter the number of samples to collect.")
        Me.nudSamplesToCollect.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'optOverwriteLogFile
        '
        Me.optOverwriteLogFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optOverwriteLogFile.AutoSize = True
        Me.optOverwriteLogFile.Checked = True
        Me.optOverwriteLogFile.Location = New System.Drawing.Point(501, 321)
        Me.optOverwriteLogFile.Name = "optOverwriteLogFile"
        Me.optOverwriteLogFile.Size = New System.Drawing.Size(93, 24)
        Me.optOverwriteLogFile.TabIndex = 44
        Me.optOverwriteLogFile.TabStop = True
        Me.optOverwriteLogFile.Text = "Overwrite"
        Me.ToolTip1.SetToolTip(Me.optOverwriteLogFile, "Select to overwrite the log file with collected data.")
        Me.optOverwriteLogFile.UseVisualStyleBackColor = True
        '
        'nudStopBit
        '
        Me.nudStopBit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudStopBit.Enabled = False
        Me.nudStopBit.Location = New System.Drawing.Point(585, 241)
        Me.nudStopBit.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.nudStopBit.Name = "nudStopBit"
        Me.nudStopBit.Size = New System.Drawing.Size(32, 26)
        Me.nudStopBit.TabIndex = 58
        Me.ToolTip1.SetToolTip(Me.nudStopBit, "This value is multiplied by the encoder count to produce the scaled value.")
        Me.nudStopBit.Value = New Decimal(New Integer() {19685, 0, 0, 524288})
        '
        'nudStartBit
        '
        Me.nudStartBit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudStartBit.Enabled = False
        Me.nudStartBit.Location = New System.Drawing.Point(585, 208)
        Me.nudStartBit.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.nudStartBit.Name = "nudStartBit"
        Me.nudStartBit.Size = New System.Drawing.Size(32, 26)
        Me.nudStartBit.TabIndex = 66
        Me.ToolTip1.SetToolTip(Me.nudStartBit, "This value is multiplied by the encoder count to produce the scaled value.")
        Me.nudStartBit.Value = New Decimal(New Integer() {19685, 0, 0, 524288})
        '
        'nudEncoderCountThreshold
        '
        Me.nudEncoderCountThreshold.Location = New System.Drawing.Point(209, 355)
        Me.nudEncoderCountThreshold.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.nudEncoderCountThreshold.Name = "nudEncoderCountThreshold"
        Me.nudEncoderCountThreshold.Size = New System.Drawing.Size(98, 26)
        Me.nudEncoderCountThreshold.TabIndex = 70
        Me.ToolTip1.SetToolTip(Me.nudEncoderCountThreshold, resources.GetString("nudEncoderCountThreshold.ToolTip"))
        '
        'nudSamplingPeriod
        '
        Me.nudSamplingPeriod.Location = New System.Drawing.Point(209, 387)
        Me.nudSamplingPeriod.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.nudSamplingPeriod.Name = "nudSamplingPeriod"
        Me.nudSamplingPeriod.Size = New System.Drawing.Size(98, 26)
        Me.nudSamplingPeriod.TabIndex = 72
        Me.ToolTip1.SetToolTip(Me.nudSamplingPeriod, "Set the output interval rate.  The value entered is multipled by 1.953125ms (1/512" & _
                " clock rate). Specify 0 to collect data a fastest possible rate. ")
        Me.nudSamplingPeriod.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'cbPrimaryAxis
        '
        Me.cbPrimaryAxis.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbPrimaryAxis.FormattingEnabled = True
        Me.cbPrimaryAxis.Location = New System.Drawing.Point(501, 386)
        Me.cbPrimaryAxis.Name = "cbPrimaryAxis"
        Me.cbPrimaryAxis.Size = New System.Drawing.Size(237, 28)
        Me.cbPrimaryAxis.TabIndex = 74
        Me.ToolTip1.SetToolTip(Me.cbPrimaryAxis, "Select Primary Axis used to capture data to log file.")
        '
        'lvDataLog
        '
        Me.lvDataLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvDataLog.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colRecord, Me.colCount, Me.colStatus, Me.colInput, Me.colTimeStamp, Me.colTimeDiffInSeconds})
        Me.lvDataLog.Location = New System.Drawing.Point(12, 419)
        Me.lvDataLog.Name = "lvDataLog"
        Me.lvDataLog.Size = New System.Drawing.Size(726, 124)
        Me.lvDataLog.TabIndex = 41
        Me.lvDataLog.UseCompatibleStateImageBehavior = False
        Me.lvDataLog.View = System.Windows.Forms.View.Details
        '
        'colRecord
        '
        Me.colRecord.Text = "Record"
        '
        'colCount
        '
        Me.colCount.Text = "Count"
        Me.colCount.Width = 83
        '
        'colStatus
        '
        Me.colStatus.Text = "Status"
        Me.colStatus.Width = 71
        '
        'colInput
        '
        Me.colInput.Text = "Input"
        Me.colInput.Width = 77
        '
        'colTimeStamp
        '
        Me.colTimeStamp.Text = "Time Stamp"
        Me.colTimeStamp.Width = 87
        '
        'colTimeDiffInSeconds
        '
        Me.colTimeDiffInSeconds.Text = "Time Diff. In Seconds"
        Me.colTimeDiffInSeconds.Width = 122
        '
        'label36
        '
        Me.label36.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.label36.AutoSize = True
        Me.label36.Location = New System.Drawing.Point(375, 553)
        Me.label36.Name = "label36"
        Me.label36.Size = New System.Drawing.Size(130, 20)
        Me.label36.TabIndex = 37
        Me.label36.Text = "Maximum Entries"
        '
        'label32
        '
        Me.label32.AutoSize = True
        Me.label32.Location = New System.Drawing.Point(13, 325)
        Me.label32.Name = "label32"
        Me.label32.Size = New System.Drawing.Size(141, 20)
        Me.label32.TabIndex = 42
        Me.label32.Text = "Samples to Collect"
        '
        'lblSamplesCollected
        '
        Me.lblSamplesCollected.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSamplesCollected.AutoSize = True
        Me.lblSamplesCollected.BackColor = System.Drawing.Color.Transparent
        Me.lblSamplesCollected.Location = New System.Drawing.Point(299, 553)
        Me.lblSamplesCollected.Name = "lblSamplesCollected"
        Me.lblSamplesCollected.Size = New System.Drawing.Size(18, 20)
        Me.lblSamplesCollected.TabIndex = 50
        Me.lblSamplesCollected.Text = "0"
        Me.lblSamplesCollected.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'label35
        '
        Me.label35.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.label35.AutoSize = True
        Me.label35.Location = New System.Drawing.Point(152, 553)
        Me.label35.Name = "label35"
        Me.label35.Size = New System.Drawing.Size(141, 20)
        Me.label35.TabIndex = 49
        Me.label35.Text = "Samples Collected"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(524, 146)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 20)
        Me.Label4.TabIndex = 54
        Me.Label4.Text = "Match"
        '
        'cbOutputPulse
        '
        Me.cbOutputPulse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbOutputPulse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOutputPulse.Enabled = False
        Me.cbOutputPulse.FormattingEnabled = True
        Me.cbOutputPulse.Items.AddRange(New Object() {"Toggle", "Pulse Width < 1.95ms", "1.95 < Pulse < 3.9ms", "3.9 < Pulse < 5.85ms"})
        Me.cbOutputPulse.Location = New System.Drawing.Point(627, 173)
        Me.cbOutputPulse.Name = "cbOutputPulse"
        Me.cbOutputPulse.Size = New System.Drawing.Size(111, 28)
        Me.cbOutputPulse.TabIndex = 55
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(524, 179)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(97, 20)
        Me.Label6.TabIndex = 56
        Me.Label6.Text = "Output Pin 1"
        '
        'cbThresholdOperator
        '
        Me.cbThresholdOperator.Enabled = False
        Me.cbThresholdOperator.FormattingEnabled = True
        Me.cbThresholdOperator.Items.AddRange(New Object() {"Disabled", "Match"})
        Me.cbThresholdOperator.Location = New System.Drawing.Point(127, 242)
        Me.cbThresholdOperator.Name = "cbThresholdOperator"
        Me.cbThresholdOperator.Size = New System.Drawing.Size(108, 28)
        Me.cbThresholdOperator.TabIndex = 52
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 246)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 20)
        Me.Label3.TabIndex = 53
        Me.Label3.Text = "Trigger On"
        '
        'chkStopLoggingOnInputBit
        '
        Me.chkStopLoggingOnInputBit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkStopLoggingOnInputBit.AutoSize = True
        Me.chkStopLoggingOnInputBit.Location = New System.Drawing.Point(378, 243)
        Me.chkStopLoggingOnInputBit.Name = "chkStopLoggingOnInputBit"
        Me.chkStopLoggingOnInputBit.Size = New System.Drawing.Size(205, 24)
        Me.chkStopLoggingOnInputBit.TabIndex = 57
        Me.chkStopLoggingOnInputBit.Text = "Stop logging when I/O bit"
        Me.chkStopLoggingOnInputBit.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(623, 245)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(44, 20)
        Me.Label8.TabIndex = 63
        Me.Label8.Text = "goes"
        '
        'cbStopBitState
        '
        Me.cbStopBitState.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbStopBitState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbStopBitState.Enabled = False
        Me.cbStopBitState.FormattingEnabled = True
        Me.cbStopBitState.Items.AddRange(New Object() {"Low", "High"})
        Me.cbStopBitState.Location = New System.Drawing.Point(673, 241)
        Me.cbStopBitState.Name = "cbStopBitState"
        Me.cbStopBitState.Size = New System.Drawing.Size(65, 28)
        Me.cbStopBitState.TabIndex = 64
        '
        'cbStartBitState
        '
        Me.cbStartBitState.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbStartBitState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbStartBitState.Enabled = False
        Me.cbStartBitState.FormattingEnabled = True
        Me.cbStartBitState.Items.AddRange(New Object() {"Low", "High"})
        Me.cbStartBitState.Location = New System.Drawing.Point(673, 207)
        Me.cbStartBitState.Name = "cbStartBitState"
        Me.cbStartBitState.Size = New System.Drawing.Size(65, 28)
        Me.cbStartBitState.TabIndex = 68
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(623, 211)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(44, 20)
        Me.Label7.TabIndex = 67
        Me.Label7.Text = "goes"
        '
        'chkStartLoggingOnInputBit
        '
        Me.chkStartLoggingOnInputBit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkStartLoggingOnInputBit.AutoSize = True
        Me.chkStartLoggingOnInputBit.Location = New System.Drawing.Point(378, 209)
        Me.chkStartLoggingOnInputBit.Name = "chkStartLoggingOnInputBit"
        Me.chkStartLoggingOnInputBit.Size = New System.Drawing.Size(206, 24)
        Me.chkStartLoggingOnInputBit.TabIndex = 65
        Me.chkStartLoggingOnInputBit.Text = "Start logging when I/O bit"
        Me.chkStartLoggingOnInputBit.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 358)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(190, 20)
        Me.Label9.TabIndex = 69
        Me.Label9.Text = "Encoder Count Threshold"
        '
        'label33
        '
        Me.label33.AutoSize = True
        Me.label33.Location = New System.Drawing.Point(13, 389)
        Me.label33.Name = "label33"
        Me.label33.Size = New System.Drawing.Size(153, 20)
        Me.label33.TabIndex = 71
        Me.label33.Text = "Output Interval Rate"
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(401, 389)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(94, 20)
        Me.Label10.TabIndex = 71
        Me.Label10.Text = "Primary Axis"
        '
        'chkIgnoreIO
        '
        Me.chkIgnoreIO.AutoSize = True
        Me.chkIgnoreIO.Checked = True
        Me.chkIgnoreIO.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIgnoreIO.Location = New System.Drawing.Point(313, 325)
        Me.chkIgnoreIO.Name = "chkIgnoreIO"
        Me.chkIgnoreIO.Size = New System.Drawing.Size(99, 24)
        Me.chkIgnoreIO.TabIndex = 75
        Me.chkIgnoreIO.Text = "Ignore I/O"
        Me.chkIgnoreIO.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(752, 610)
        Me.Controls.Add(Me.chkIgnoreIO)
        Me.Controls.Add(Me.cbPrimaryAxis)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.label33)
        Me.Controls.Add(Me.nudEncoderCountThreshold)
        Me.Controls.Add(Me.nudSamplingPeriod)
        Me.Controls.Add(Me.cbStartBitState)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.nudStartBit)
        Me.Controls.Add(Me.chkStartLoggingOnInputBit)
        Me.Controls.Add(Me.cbStopBitState)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.nudStopBit)
        Me.Controls.Add(Me.chkStopLoggingOnInputBit)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cbOutputPulse)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cbThresholdOperator)
        Me.Controls.Add(Me.lblSamplesCollected)
        Me.Controls.Add(Me.label35)
        Me.Controls.Add(Me.label32)
        Me.Controls.Add(Me.btnStartLogging)
        Me.Controls.Add(Me.btnSaveCollectedSamplesToFile)
        Me.Controls.Add(Me.btnStopLogging)
        Me.Controls.Add(Me.optAppendToLogFile)
        Me.Controls.Add(Me.nudSamplesToCollect)
        Me.Controls.Add(Me.optOverwriteLogFile)
        Me.Controls.Add(Me.lvDataLog)
        Me.Controls.Add(Me.btnReadLogFile)
        Me.Controls.Add(Me.label36)
        Me.Controls.Add(Me.btnClearLogListView)
        Me.Controls.Add(Me.nudMaxDataLogEntries)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnResetCount)
        Me.Controls.Add(Me.nudScaledValue)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.nudThreshold)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.label23)
        Me.Controls.Add(Me.txtLogFileName)
        Me.Controls.Add(Me.btnSetLogFileName)
        Me.Controls.Add(Me.nudScaleFactor)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkAutoSave)
        Me.Controls.Add(Me.lvDevices)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimumSize = New System.Drawing.Size(768, 578)
        Me.Name = "Form1"
        Me.Text = "QSB Demo Reads Multiple Encoders"
        CType(Me.nudScaleFactor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudScaledValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.nudMaxDataLogEntries, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSamplesToCollect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStopBit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStartBit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudEncoderCountThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSamplingPeriod, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvDevices As SyreLix.ListViewNF
    Friend WithEvents colDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents colDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents colScaledValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkAutoSave As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nudScaleFactor As System.Windows.Forms.NumericUpDown
    Private WithEvents label23 As System.Windows.Forms.Label
    Private WithEvents txtLogFileName As System.Windows.Forms.TextBox
    Private WithEvents btnSetLogFileName As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents colScaleFactor As System.Windows.Forms.ColumnHeader
    Friend WithEvents colMaximum As System.Windows.Forms.ColumnHeader
    Friend WithEvents nudThreshold As System.Windows.Forms.NumericUpDown
    Friend WithEvents colMinimum As System.Windows.Forms.ColumnHeader
    Friend WithEvents nudScaledValue As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents btnResetCount As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents lvDataLog As SyreLix.ListViewNF
    Private WithEvents colRecord As System.Windows.Forms.ColumnHeader
    Private WithEvents colCount As System.Windows.Forms.ColumnHeader
    Private WithEvents colStatus As System.Windows.Forms.ColumnHeader
    Private WithEvents colInput As System.Windows.Forms.ColumnHeader
    Private WithEvents colTimeStamp As System.Windows.Forms.ColumnHeader
    Private WithEvents colTimeDiffInSeconds As System.Windows.Forms.ColumnHeader
    Private WithEvents btnReadLogFile As System.Windows.Forms.Button
    Private WithEvents label36 As System.Windows.Forms.Label
    Private WithEvents btnClearLogListView As System.Windows.Forms.Button
    Private WithEvents nudMaxDataLogEntries As System.Windows.Forms.NumericUpDown
    Private WithEvents label32 As System.Windows.Forms.Label
    Private WithEvents btnStartLogging As System.Windows.Forms.Button
    Private WithEvents btnSaveCollectedSamplesToFile As System.Windows.Forms.Button
    Private WithEvents btnStopLogging As System.Windows.Forms.Button
    Private WithEvents optAppendToLogFile As System.Windows.Forms.RadioButton
    Private WithEvents nudSamplesToCollect As System.Windows.Forms.NumericUpDown
    Private WithEvents optOverwriteLogFile As System.Windows.Forms.RadioButton
    Private WithEvents lblSamplesCollected As System.Windows.Forms.Label
    Private WithEvents label35 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbOutputPulse As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbThresholdOperator As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents colIO As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkStopLoggingOnInputBit As System.Windows.Forms.CheckBox
    Friend WithEvents nudStopBit As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cbStopBitState As System.Windows.Forms.ComboBox
    Friend WithEvents cbStartBitState As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents nudStartBit As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkStartLoggingOnInputBit As System.Windows.Forms.CheckBox
    Private WithEvents Label9 As System.Windows.Forms.Label
    Private WithEvents label33 As System.Windows.Forms.Label
    Private WithEvents nudEncoderCountThreshold As System.Windows.Forms.NumericUpDown
    Private WithEvents nudSamplingPeriod As System.Windows.Forms.NumericUpDown
    Friend WithEvents cbPrimaryAxis As System.Windows.Forms.ComboBox
    Private WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents chkIgnoreIO As System.Windows.Forms.CheckBox
End Class
