/*
 * Provides a Windows Forms panel that shows one quadrature device's identity and lets the user set
 * its input mode, input polarity, output mode and debounce time. Load subscribes to the device's
 * open, close and error events, fills the identity labels and then calls Initialize. Initialize
 * detaches the control change handlers while UpdateControls copies the device's settings into the
 * controls, then attaches them again, so only user edits are written back to the device. Each
 * handler and device event reports through Log, which feeds the activity list and status label,
 * and the save button writes that list out as tab-separated text.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using SyreLix;

namespace SyreLix {
        /// <summary>
        /// Summary description for DevicePanel.
        /// </summary>
        [ClassInterface(ClassInterfaceType.AutoDual)]
        [ComVisible(false)]
        public class DevicePanelEQUAD : DevicePanel {
        private const string PWM_10_BIT_RESOLUTION = "10 Bit Resolution";
        private const string PWM_12_BIT_RESOLUTION = "12 Bit Resolution";

        private const string EXCEL_FILE_FILTER = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*";
        private const string LOG_FILE_FILTER = "All Files (*.*)|*.*|Text Files (*.txt)|*.txt|Log Files (*.log)|*.log";
        private const string LOG_FILE_EXTENSION = ".log";
        private const string EXCEL_FILE_EXTENSION = ".txt";
        private const string ACTIVITY_LOG = "Activity";
        private const string SAVE_FILE_DIALOG_TITLE = "Where do you want to save the log file?";

        private const string MATCH_TEXT = "The Match Register value will be compared to the quadrature counter value.  If the " +
            "Trigger Event On Match is enabled and a match is detected, then the Counter Status Match " +
            "bit will be set.";
        private const string PRESET_TEXT = "The Preset Register is used as a counter limit in Range-Limit mode or as a counter " +
            "rollover in Modulo-N mode.";
        /// <summary>
        /// 1023 is 2^10 - 1 and 4095 is 2^12 - 1, the largest values that fit in 10 and 12 bits.
        /// </summary>
        private const uint MAX_TEN_BIT_VALUE = 1023;
        private const uint MAX_TWELVE_BIT_VALUE = 4095;
        private const uint MAX_ACTIVITY_LOG_ENTRIES = 2000;
        private const int BASE_ARC_START_ANGLE_NORMAL = -90;
        private const int BASE_ARC_SWEEP_ANGLE_NORMAL = 360;
        private const int BASE_ARC_START_ANGLE_SPEED = 135;
        private const int BASE_ARC_SWEEP_ANGLE_SPEED = 270;
        private const uint FOUR_BYTE_MAX = 4294967295;
        private const uint DEFAULT_MAX_DIAL_SPEED = 3000;
        private const uint DEFAULT_MAX_DIAL_VOLTAGE = 5;
        private const ushort DEFAULT_STREAMING_INTERVAL = 65;

        /// <summary>
        /// Missing.Value is the placeholder for omitted arguments in COM calls.
        /// </summary>
        private readonly object misValue = System.Reflection.Missing.Value;
        /// <summary>
        /// Indexes into ListViewItem.SubItems, where index 0 is the item's own text (time) and
        /// index 1 is the serial number; the save handler reads them.
        /// </summary>
        private const int COL_DESCRIPTION_INDEX = 2;
        private const int COL_REPEAT_INDEX = 3;
        private const int LOGGING_REFRESH_INTERVAL = 500;
        private const int DATA_COLLECTION_COLUMN_COUNT = 6;                // Number of columns used for datalogging in Excel.
        /// <summary>
        /// These queues are created in the Load handler, so they are null until the panel has
        /// loaded.
        /// </summary>
        private System.Collections.Generic.Queue<RegisterChangeEventArgs> mRegisterChangeEvents;
        private System.Collections.Generic.Queue<MessageEventArgs> mLogMessages;

        private System.ComponentModel.IContainer components;
        private NumericUpDown nudDebounceTime;
        private System.Windows.Forms.Panel quadratureModePanel;
        private System.Windows.Forms.GroupBox grpInputMode;
        private Label label3;
        private Label lblSerialNumber;
        private Label lblFirmware;
        private Label lblProduct;
        private Label label2;
        private PictureBox picDeviceIcon;
        private ListViewNF lvActivity;
        private ColumnHeader colTime;
        private ColumnHeader colSerialNo;
        private ColumnHeader colDescription;
        private Button btnSaveActivityLogToFile;
        private Button btnClearActivityListView;
        private CheckBox chkLogOutgoingMessages;
        private CheckBox chkLogInCommingMessages;
        private TabControl tabConfiguration;
        private TabPage tabEncoder;
        private TabPage tabActivityLog;
        private ToggleSwitch toggleInputMode;
        private ImageList imageList2;
        private Panel panelConnectionClosed1;
        private Label label51;
        private Label label52;
        private Label label55;
        private ToolTip toolTip1;
        private PictureBox picToggleDown;
        private PictureBox picToggleUp;
        private StatusStrip miniToolStrip;
        private ToolStripStatusLabel toolStripStatusLabel1;
        private StatusStrip statusStrip1;
        private Panel flowLayoutPanel1;
        private GroupBox grpDebounce;
        private Label label1;
        private GroupBox grpPolarity;
        private ToggleSwitch toggleInputPolarity;
        private GroupBox grpOutputMode;
        private ToggleSwitch toggleOutputMode;
        private ToolStripStatusLabel lblVersion;
        private Label label5;
        private Label label4;
        private Panel panel1;

        /// <summary>
        /// The designer already put two images from its resource stream into imageList2 at indexes
        /// 0 and 1, which the toggles use; these two Add calls append the picture box images at
        /// indexes 2 and 3.
        /// </summary>
        public DevicePanelEQUAD() : base() {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
            
            imageList2.Images.Add(picToggleUp.Image);
            imageList2.Images.Add(picToggleDown.Image);

        }

        /// <summary>
        /// This runs once per Load, so the device event subscriptions are made once; every member
        /// below reaches the device through the EQUAD property and assumes Device is an EQUAD.
        /// </summary>
        private void DevicePanelEQUAD_Load(object sender, System.EventArgs e) {
            mRegisterChangeEvents = new System.Collections.Generic.Queue<RegisterChangeEventArgs>();
            mLogMessages = new System.Collections.Generic.Queue<MessageEventArgs>();

            this.EQUAD.OnClosed += new System.EventHandler(DevicePanelEQUAD_OnClosed);
            this.EQUAD.OnOpened += new System.EventHandler(DevicePanelEQUAD_OnOpened);
            this.EQUAD.OnError += new ErrorMessageEventHandler(DevicePanelEQUAD_OnError);

            picDeviceIcon.Image = Device.GetIcon().ToBitmap();
            lblProduct.Text = Device.ToString();
            lblFirmware.Text = Device.FirmwareVersion;
            lblVersion.Text = typeof(EQUAD).Assembly.GetName().Version.ToString();
            lblSerialNumber.Text = Device.SerialNumber.ToString();

            Initialize();
        }

        private void Initialize() {
            try {
                // InitializeComponent has already attached each change handler once, so this
                // removes that copy before the controls are set and ListenToControlUpdates adds
                // exactly one back; a repeat call from the opened handler also ends with one
                // handler per control.
                UnlistenToControlUpdates();

                // X2 formats as at least two hex digits, so a configuration of 5 logs as "0x05".
                Log("Configuration: 0x" + this.EQUAD.Configuration.ToString("X2"));
                UpdateControls();

                ListenToControlUpdates();
                LoadSettings();
                Visible = true;
            } catch (System.Exception ex) {
                Log("Caught exception in DevicePanelEQUAD::Initialize().\n" + ex.Message);
            }
        }

        private void UpdateControls() {
            // For a device that is not enabled, none of the controls are loaded from it, and the
            // status label becomes a clickable link instead.
            if (!this.EQUAD.Enabled) {
                tabConfiguration.Enabled = false;
                toolStripStatusLabel1.Text = "Uninitialized Device. Please download and run the QSB Firmware Updater.";
                toolStripStatusLabel1.Font = new System.Drawing.Font(this.Font, FontStyle.Bold | FontStyle.Underline);
                toolStripStatusLabel1.ForeColor = System.Drawing.Color.Blue;
                // This subscription is removed again in DevicePanelEQUAD_OnClosed. It is removed
                // here first too, so that Initialize rerun with no close in between adds no second
                // one.
                toolStripStatusLabel1.Click -= ToolStripStatusLabel1_Click;
                toolStripStatusLabel1.Click += new EventHandler(ToolStripStatusLabel1_Click);
                return;
            }

            // A device initialized since an earlier Initialize, such as one updated while its port
            // was closed, gets the configuration tab and the plain status label back.
            tabConfiguration.Enabled = true;
            toolStripStatusLabel1.ResetFont();
            toolStripStatusLabel1.ResetForeColor();

            // These mappings match the change handlers: a checked toggle means ClockAndDirection,
            // RisingEdge and X4, and an unchecked one means UpAndDownClock, FallingEdge and X1.
            toggleInputMode.Checked = this.EQUAD.InputMode == EQUAD.eInputMode.ClockAndDirection;
            toggleInputPolarity.Checked = (this.EQUAD.InputTriggerPolarity == EQUAD.eInputTriggerPolarity.RisingEdge);
            toggleOutputMode.Checked = this.EQUAD.OutputQuadratureMode == EQUAD.eOutputQuadratureMode.X4;
            // NumericUpDown throws ArgumentOutOfRangeException for values outside 0 to 15;
            // Initialize's catch logs it.
            nudDebounceTime.Value = this.EQUAD.DebounceTime;

        }

        private void ToolStripStatusLabel1_Click(object sender, EventArgs e) {
            this.EQUAD.OpenUrl("https://www.qsb-vendor.example/support/software/qsb-quadrature-to-usb-adapter-software");
        }

        /// <summary>
        /// Each call adds one more subscription per control, so it must be paired with
        /// UnlistenToControlUpdates as Initialize does.
        /// </summary>
        private void ListenToControlUpdates() {
            toggleInputMode.CheckedChanged += new System.EventHandler(toggleInputMode_CheckedChanged);
            toggleInputPolarity.CheckedChanged += new System.EventHandler(toggleInputPolarity_CheckedChanged);
            toggleOutputMode.CheckedChanged += new System.EventHandler(toggleOutputMode_CheckedChanged);
            nudDebounceTime.ValueChanged += new System.EventHandler(nudDebounceTime_ValueChanged);
        }

        private void UnlistenToControlUpdates() {
            toggleInputMode.CheckedChanged -= new System.EventHandler(toggleInputMode_CheckedChanged);
            toggleInputPolarity.CheckedChanged -= new System.EventHandler(toggleInputPolarity_CheckedChanged);
            toggleOutputMode.CheckedChanged -= new System.EventHandler(toggleOutputMode_CheckedChanged);
            nudDebounceTime.ValueChanged -= new System.EventHandler(nudDebounceTime_ValueChanged);
        }

        private void LoadSettings() {
        }

        private void SaveSettings() {
        }
        private void DevicePanelEQUAD_OnError(ErrorMessageEventArgs args) {
            Log(args.Message);
        }
        /// <summary>
        /// Log adds the row to the list only while IsOpen is true; the status label shows the
        /// message either way.
        /// </summary>
        private void DevicePanelEQUAD_OnClosed(object sender, System.EventArgs e) {
            toolStripStatusLabel1.Click -= ToolStripStatusLabel1_Click;
            SaveSettings();

            Log("Port closed on device: " + Device.Connection);
        }

        /// <summary>
        /// Initialize runs first so the controls show the reopened device's current settings before
        /// the open is logged.
        /// </summary>
        private void DevicePanelEQUAD_OnOpened(object sender, System.EventArgs e) {
            this.Initialize();
            Log("Port opened on device: " + Device.Connection);
        }


        public override IDevice Device {
            get { return base.Device; }
            set { base.Device = value; }
        }


        public EQUAD EQUAD {
            // The as cast yields null when Device is some other type.
            get { return Device as EQUAD; }
        }

        public override string GetDescription() {
            return Device.ToString();
        }

        /// <summary>
        /// Each row has three entries: the date and long time as item text, then the serial number,
        /// then the message. With no Repeat entry, SubItems.Count is 3.
        /// </summary>
        private void Log(string message) {
            DateTime CurrentTime = System.DateTime.Now;

            if (this.EQUAD.IsOpen) {
                ListViewItem CurrentListItem = lvActivity.Items.Add(CurrentTime.ToShortDateString() + " " + CurrentTime.ToLongTimeString());
                CurrentListItem.SubItems.Add(this.Device.SerialNumber.ToString());
                CurrentListItem.SubItems.Add(message);
            }
            toolStripStatusLabel1.Text = message;
        }


        private void btnClearActivityListView_Click(object sender, System.EventArgs e) {
            lvActivity.Items.Clear();
            toolStripStatusLabel1.Text = "";
        }

        /// <summary>
        /// GC.Collect runs whether or not the release succeeds; a failure is shown in a message box
        /// rather than thrown.
        /// </summary>
        private static void ReleaseObject(object obj) {

            try {
                Marshal.ReleaseComObject(obj);
            } catch (Exception ex) {
                MessageBox.Show("Exception Occurred while releasing object " + ex);
            } finally {
                GC.Collect();
            }
        }


        private void toggleInputMode_CheckedChanged(object sender, EventArgs e) {
            this.EQUAD.InputMode = toggleInputMode.Checked ? EQUAD.eInputMode.ClockAndDirection : EQUAD.eInputMode.UpAndDownClock;
            Log("Input Mode: " + this.EQUAD.InputMode.ToString() + " Configuration: 0x" + this.EQUAD.Configuration.ToString("X2"));
        }

        private void toggleInputPolarity_CheckedChanged(object sender, EventArgs e) {
            this.EQUAD.InputTriggerPolarity = toggleInputPolarity.Checked ? EQUAD.eInputTriggerPolarity.RisingEdge : EQUAD.eInputTriggerPolarity.FallingEdge;
            Log("Input Trigger Polarity: " + this.EQUAD.InputTriggerPolarity.ToString() + " Configuration: 0x" + this.EQUAD.Configuration.ToString("X2"));
        }

        private void nudDebounceTime_ValueChanged(object sender, EventArgs e) {
            // The cast to byte keeps the value because the control allows 0 to 15 and the value is
            // whole.
            this.EQUAD.DebounceTime = (byte) nudDebounceTime.Value;
            Log("Debounce: " + this.EQUAD.DebounceTime.ToString() + " milliseconds. Configuration: 0x" + this.EQUAD.Configuration.ToString("X2"));
        }

        private void toggleOutputMode_CheckedChanged(object sender, EventArgs e) {
            this.EQUAD.OutputQuadratureMode = toggleOutputMode.Checked ? EQUAD.eOutputQuadratureMode.X4 : EQUAD.eOutputQuadratureMode.X1;
            Log("Output Quadrature Mode: " + this.EQUAD.OutputQuadratureMode.ToString() + " Configuration: 0x" + this.EQUAD.Configuration.ToString("X2"));
        }

        private void btnSaveActivityLogToFile_Click(object sender, EventArgs e) {
            SaveFileDialog SaveFileMessageLogDialog = new SaveFileDialog();

            SaveFileMessageLogDialog.Title = SAVE_FILE_DIALOG_TITLE;
            SaveFileMessageLogDialog.InitialDirectory = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal);
            SaveFileMessageLogDialog.Filter = LOG_FILE_FILTER;
            // FilterIndex is 1-based, so 3 selects the third pair in LOG_FILE_FILTER, the .log
            // filter.
            SaveFileMessageLogDialog.FilterIndex = 3;
            SaveFileMessageLogDialog.RestoreDirectory = true;
            // The default name is the string form of the base-class field mDevice followed by "
            // Activity.log".
            SaveFileMessageLogDialog.FileName = mDevice + " " + ACTIVITY_LOG + LOG_FILE_EXTENSION;

            if (SaveFileMessageLogDialog.ShowDialog() == DialogResult.OK) {
                if (!InvokeRequired) {
                    Cursor = Cursors.WaitCursor;
                }

                System.IO.Stream ActivityLogFileStream = SaveFileMessageLogDialog.OpenFile();
                System.IO.StreamWriter ActivityLogStreamWriter = new System.IO.StreamWriter(ActivityLogFileStream);

                try {
                    ActivityLogStreamWriter.WriteLine("Time" + "\t" + "Serial No." + "\t" + "Description" + "\t" + "Repeat");
                    foreach (ListViewItem itm in lvActivity.Items) {
                        // Log never adds a Repeat entry, so SubItems.Count is 3, the test against
                        // COL_REPEAT_INDEX fails and the fourth column is written empty.
                        ActivityLogStreamWriter.WriteLine(itm.SubItems[0].Text + "\t" + itm.SubItems[1].Text + "\t" + itm.SubItems[COL_DESCRIPTION_INDEX].Text + "\t" + (itm.SubItems.Count > COL_REPEAT_INDEX ? itm.SubItems[COL_REPEAT_INDEX].Text : ""));
                    }

                    // The writer is flushed first so its buffered text reaches the stream before
                    // the stream is closed. A failed write or flush is logged instead of the save.
                    ActivityLogStreamWriter.Flush();
                    ActivityLogFileStream.Flush();

                    Log("Saved activity log to file: " + SaveFileMessageLogDialog.FileName);
                } catch (Exception ex) {
                    Log("Caught exception saving activity data to file:" + ex.ToString());
                } finally {
                    // Only the stream is closed; the writer's text has already been flushed into
                    // it inside the try.
                    ActivityLogFileStream.Close();
                }
            }


            // This reset also runs when the dialog is cancelled, when the cursor was never
            // changed.
            if (!InvokeRequired) {
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing) {
            // components owns the ImageList and ToolTip made in InitializeComponent, so disposing
            // it releases them too.
            if (disposing && components != null) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DevicePanelEQUAD));
      this.nudDebounceTime = new System.Windows.Forms.NumericUpDown();
      this.imageList2 = new System.Windows.Forms.ImageList(this.components);
      this.quadratureModePanel = new System.Windows.Forms.Panel();
      this.panel1 = new System.Windows.Forms.Panel();
      this.grpDebounce = new System.Windows.Forms.GroupBox();
      this.label1 = new System.Windows.Forms.Label();
      this.grpPolarity = new System.Windows.Forms.GroupBox();
      this.toggleInputPolarity = new ToggleSwitch();
      this.grpOutputMode = new System.Windows.Forms.GroupBox();
      this.label5 = new System.Windows.Forms.Label();
      this.label4 = new System.Windows.Forms.Label();
      this.toggleOutputMode = new ToggleSwitch();
      this.grpInputMode = new System.Windows.Forms.GroupBox();
      this.toggleInputMode = new ToggleSwitch();
      this.picToggleDown = new System.Windows.Forms.PictureBox();
      this.picToggleUp = new System.Windows.Forms.PictureBox();
      this.chkLogInCommingMessages = new System.Windows.Forms.CheckBox();
      this.chkLogOutgoingMessages = new System.Windows.Forms.CheckBox();
      this.btnSaveActivityLogToFile = new System.Windows.Forms.Button();
      this.btnClearActivityListView = new System.Windows.Forms.Button();
      this.lvActivity = new SyreLix.ListViewNF();
      this.colTime = new System.Windows.Forms.ColumnHeader();
      this.colSerialNo = new System.Windows.Forms.ColumnHeader();
      this.colDescription = new System.Windows.Forms.ColumnHeader();
      this.tabConfiguration = new System.Windows.Forms.TabControl();
      this.tabEncoder = new System.Windows.Forms.TabPage();
      this.panelConnectionClosed1 = new System.Windows.Forms.Panel();
      this.label51 = new System.Windows.Forms.Label();
      this.tabActivityLog = new System.Windows.Forms.TabPage();
      this.label3 = new System.Windows.Forms.Label();
      this.lblSerialNumber = new System.Windows.Forms.Label();
      this.lblFirmware = new System.Windows.Forms.Label();
      this.lblProduct = new System.Windows.Forms.Label();
      this.label2 = new System.Windows.Forms.Label();
      this.picDeviceIcon = new System.Windows.Forms.PictureBox();
      this.label52 = new System.Windows.Forms.Label();
      this.label55 = new System.Windows.Forms.Label();
      this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
      this.miniToolStrip = new System.Windows.Forms.StatusStrip();
      this.toolStripStatusLabel1 = new System.Windows.Forms.ToolStripStatusLabel();
      this.statusStrip1 = new System.Windows.Forms.StatusStrip();
      this.lblVersion = new System.Windows.Forms.ToolStripStatusLabel();
      this.flowLayoutPanel1 = new System.Windows.Forms.Panel();
      ((System.ComponentModel.ISupportInitialize)(this.nudDebounceTime)).BeginInit();
      this.quadratureModePanel.SuspendLayout();
      this.grpDebounce.SuspendLayout();
      this.grpPolarity.SuspendLayout();
      this.grpOutputMode.SuspendLayout();
      this.grpInputMode.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.picToggleDown)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.picToggleUp)).BeginInit();
      this.tabConfiguration.SuspendLayout();
      this.tabEncoder.SuspendLayout();
      this.panelConnectionClosed1.SuspendLayout();
      this.tabActivityLog.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.picDeviceIcon)).BeginInit();
      this.statusStrip1.SuspendLayout();
      this.flowLayoutPanel1.SuspendLayout();
      this.SuspendLayout();
      // 
      // nudDebounceTime
      // 
      this.nudDebounceTime.Location = new System.Drawing.Point(19, 43);
      this.nudDebounceTime.Maximum = new decimal(new int[] {
            15,
            0,
            0,
            0});
      this.nudDebounceTime.Name = "nudDebounceTime";
      this.nudDebounceTime.Size = new System.Drawing.Size(39, 20);
      this.nudDebounceTime.TabIndex = 3;
      this.toolTip1.SetToolTip(this.nudDebounceTime, "Set motor step acceleration from 64 – 360,000 steps/second^2.");
      this.nudDebounceTime.Value = new decimal(new int[] {
            15,
            0,
            0,
            0});
      this.nudDebounceTime.ValueChanged += new System.EventHandler(this.nudDebounceTime_ValueChanged);
      // 
      // imageList2
      // 
      this.imageList2.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList2.ImageStream")));
      this.imageList2.TransparentColor = System.Drawing.Color.Transparent;
      this.imageList2.Images.SetKeyName(0, "toggledown.png");
      this.imageList2.Images.SetKeyName(1, "toggleup.png");
      // 
      // quadratureModePanel
      // 
      this.quadratureModePanel.BackColor = System.Drawing.Color.Transparent;
      this.quadratureModePanel.Controls.Add(this.panel1);
      this.quadratureModePanel.Controls.Add(this.grpDebounce);
      this.quadratureModePanel.Controls.Add(this.grpPolarity);
      this.quadratureModePanel.Controls.Add(this.grpOutputMode);
      this.quadratureModePanel.Controls.Add(this.grpInputMode);
      this.quadratureModePanel.Dock = System.Windows.Forms.DockStyle.Fill;
      this.quadratureModePanel.Location = new System.Drawing.Point(3, 3);
      this.quadratureModePanel.Name = "quadratureModePanel";
      this.quadratureModePanel.Size = new System.Drawing.Size(534, 208);
      this.quadratureModePanel.TabIndex = 0;
      // 
      // panel1
      // 
      this.panel1.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("panel1.BackgroundImage")));
      this.panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
      this.panel1.Location = new System.Drawing.Point(9, 114);
      this.panel1.Name = "panel1";
      this.panel1.Size = new System.Drawing.Size(125, 85);
      this.panel1.TabIndex = 69;
      // 
      // grpDebounce
      // 
      this.grpDebounce.Controls.Add(this.label1);
      this.grpDebounce.Controls.Add(this.nudDebounceTime);
      this.grpDebounce.Location = new System.Drawing.Point(309, 4);
      this.grpDebounce.Name = "grpDebounce";
      this.grpDebounce.Size = new System.Drawing.Size(97, 104);
      this.grpDebounce.TabIndex = 68;
      this.grpDebounce.TabStop = false;
      this.grpDebounce.Text = "Debounce Time";
      // 
      // label1
      // 
      this.label1.Location = new System.Drawing.Point(64, 45);
      this.label1.Name = "label1";
      this.label1.Size = new System.Drawing.Size(25, 18);
      this.label1.TabIndex = 12;
      this.label1.Text = "ms";
      this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // grpPolarity
      // 
      this.grpPolarity.Controls.Add(this.toggleInputPolarity);
      this.grpPolarity.Location = new System.Drawing.Point(206, 4);
      this.grpPolarity.Name = "grpPolarity";
      this.grpPolarity.Size = new System.Drawing.Size(97, 104);
      this.grpPolarity.TabIndex = 67;
      this.grpPolarity.TabStop = false;
      this.grpPolarity.Text = "Input Polarity";
      // 
      // toggleInputPolarity
      // 
      this.toggleInputPolarity.BackColor = System.Drawing.Color.Transparent;
      this.toggleInputPolarity.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("toggleInputPolarity.BackgroundImage")));
      this.toggleInputPolarity.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
      this.toggleInputPolarity.Checked = false;
      this.toggleInputPolarity.CheckedImageIndex = 0;
      this.toggleInputPolarity.CheckedImageKey = "";
      this.toggleInputPolarity.CheckedText = "Rising Edge";
      this.toggleInputPolarity.ImageList = this.imageList2;
      this.toggleInputPolarity.InvertState = true;
      this.toggleInputPolarity.Location = new System.Drawing.Point(6, 19);
      this.toggleInputPolarity.Name = "toggleInputPolarity";
      this.toggleInputPolarity.Size = new System.Drawing.Size(91, 77);
      this.toggleInputPolarity.TabIndex = 0;
      this.toggleInputPolarity.UnCheckedImageIndex = 1;
      this.toggleInputPolarity.UnCheckedImageKey = "";
      this.toggleInputPolarity.UnCheckedText = "Falling Edge";
      this.toggleInputPolarity.CheckedChanged += new System.EventHandler(this.toggleInputPolarity_CheckedChanged);
      // 
      // grpOutputMode
      // 
      this.grpOutputMode.Controls.Add(this.label5);
      this.grpOutputMode.Controls.Add(this.label4);
      this.grpOutputMode.Controls.Add(this.toggleOutputMode);
      this.grpOutputMode.Location = new System.Drawing.Point(412, 4);
      this.grpOutputMode.Name = "grpOutputMode";
      this.grpOutputMode.Size = new System.Drawing.Size(97, 146);
      this.grpOutputMode.TabIndex = 66;
      this.grpOutputMode.TabStop = false;
      this.grpOutputMode.Text = "Output Mode";
      // 
      // label5
      // 
      this.label5.Location = new System.Drawing.Point(14, 117);
      this.label5.Name = "label5";
      this.label5.Size = new System.Drawing.Size(75, 18);
      this.label5.TabIndex = 14;
      this.label5.Text = "Pin 9: A Quad";
      this.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // label4
      // 
      this.label4.Location = new System.Drawing.Point(14, 99);
      this.label4.Name = "label4";
      this.label4.Size = new System.Drawing.Size(75, 18);
      this.label4.TabIndex = 13;
      this.label4.Text = "Pin 5: B Quad";
      this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // toggleOutputMode
      // 
      this.toggleOutputMode.BackColor = System.Drawing.Color.Transparent;
      this.toggleOutputMode.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("toggleOutputMode.BackgroundImage")));
      this.toggleOutputMode.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
      this.toggleOutputMode.Checked = false;
      this.toggleOutputMode.CheckedImageIndex = 0;
      this.toggleOutputMode.CheckedImageKey = "";
      this.toggleOutputMode.CheckedText = "X4 Quadrature";
      this.toggleOutputMode.ImageList = this.imageList2;
      this.toggleOutputMode.InvertState = true;
      this.toggleOutputMode.Location = new System.Drawing.Point(6, 19);
      this.toggleOutputMode.Name = "toggleOutputMode";
      this.toggleOutputMode.Size = new System.Drawing.Size(91, 77);
      this.toggleOutputMode.TabIndex = 0;
      this.toggleOutputMode.UnCheckedImageIndex = 1;
      this.toggleOutputMode.UnCheckedImageKey = "";
      this.toggleOutputMode.UnCheckedText = "X1 Quadrature";
      this.toggleOutputMode.CheckedChanged += new System.EventHandler(this.toggleOutputMode_CheckedChanged);
      // 
      // grpInputMode
      // 
      this.grpInputMode.Controls.Add(this.toggleInputMode);
      this.grpInputMode.Location = new System.Drawing.Point(9, 4);
      this.grpInputMode.Name = "grpInputMode";
      this.grpInputMode.Size = new System.Drawing.Size(191, 104);
      this.grpInputMode.TabIndex = 1;
      this.grpInputMode.TabStop = false;
      this.grpInputMode.Text = "Input Mode";
      // 
      // toggleInputMode
      // 
      this.toggleInputMode.BackColor = System.Drawing.Color.Transparent;
      this.toggleInputMode.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("toggleInputMode.BackgroundImage")));
      this.toggleInputMode.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
      this.toggleInputMode.Checked = false;
      this.toggleInputMode.CheckedImageIndex = 0;
      this.toggleInputMode.CheckedImageKey = "";
      this.toggleInputMode.CheckedText = "Pin 1 Clock, Pin 3 Direction";
      this.toggleInputMode.ImageList = this.imageList2;
      this.toggleInputMode.InvertState = true;
      this.toggleInputMode.Location = new System.Drawing.Point(6, 19);
      this.toggleInputMode.Name = "toggleInputMode";
      this.toggleInputMode.Size = new System.Drawing.Size(180, 77);
      this.toggleInputMode.TabIndex = 0;
      this.toggleInputMode.UnCheckedImageIndex = 1;
      this.toggleInputMode.UnCheckedImageKey = "";
      this.toggleInputMode.UnCheckedText = "Pin 1 Up Clock, Pin 3 Down Clock";
      this.toggleInputMode.CheckedChanged += new System.EventHandler(this.toggleInputMode_CheckedChanged);
      // 
      // picToggleDown
      // 
      this.picToggleDown.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("picToggleDown.BackgroundImage")));
      this.picToggleDown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
      this.picToggleDown.Image = ((System.Drawing.Image)(resources.GetObject("picToggleDown.Image")));
      this.picToggleDown.InitialImage = ((System.Drawing.Image)(resources.GetObject("picToggleDown.InitialImage")));
      this.picToggleDown.Location = new System.Drawing.Point(486, 3);
      this.picToggleDown.Name = "picToggleDown";
      this.picToggleDown.Size = new System.Drawing.Size(54, 29);
      this.picToggleDown.TabIndex = 65;
      this.picToggleDown.TabStop = false;
      this.toolTip1.SetToolTip(this.picToggleDown, "Indicates that a rollunder of the encoder counter has been detected");
      this.picToggleDown.Visible = false;
      // 
      // picToggleUp
      // 
      this.picToggleUp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
      this.picToggleUp.Image = ((System.Drawing.Image)(resources.GetObject("picToggleUp.Image")));
      this.picToggleUp.InitialImage = ((System.Drawing.Image)(resources.GetObject("picToggleUp.InitialImage")));
      this.picToggleUp.Location = new System.Drawing.Point(432, 3);
      this.picToggleUp.Name = "picToggleUp";
      this.picToggleUp.Size = new System.Drawing.Size(38, 29);
      this.picToggleUp.TabIndex = 64;
      this.picToggleUp.TabStop = false;
      this.toolTip1.SetToolTip(this.picToggleUp, "Indicates that a rollover of the encoder counter has been detected.");
      this.picToggleUp.Visible = false;
      // 
      // chkLogInCommingMessages
      // 
      this.chkLogInCommingMessages.AutoSize = true;
      this.chkLogInCommingMessages.Location = new System.Drawing.Point(150, 10);
      this.chkLogInCommingMessages.Name = "chkLogInCommingMessages";
      this.chkLogInCommingMessages.Size = new System.Drawing.Size(141, 17);
      this.chkLogInCommingMessages.TabIndex = 1;
      this.chkLogInCommingMessages.Text = "Log Incoming Messages";
      this.toolTip1.SetToolTip(this.chkLogInCommingMessages, "Check to log incoming messages from the QSB device.");
      this.chkLogInCommingMessages.UseVisualStyleBackColor = true;
      // 
      // chkLogOutgoingMessages
      // 
      this.chkLogOutgoingMessages.AutoSize = true;
      this.chkLogOutgoingMessages.Location = new System.Drawing.Point(3, 10);
      this.chkLogOutgoingMessages.Name = "chkLogOutgoingMessages";
      this.chkLogOutgoingMessages.Size = new System.Drawing.Size(141, 17);
      this.chkLogOutgoingMessages.TabIndex = 0;
      this.chkLogOutgoingMessages.Text = "Log Outgoing Messages";
      this.toolTip1.SetToolTip(this.chkLogOutgoingMessages, "Check to log outgoing messages to the QSB device.");
      this.chkLogOutgoingMessages.UseVisualStyleBackColor = true;
      // 
      // btnSaveActivityLogToFile
      // 
      this.btnSaveActivityLogToFile.Location = new System.Drawing.Point(367, 6);
      this.btnSaveActivityLogToFile.Name = "btnSaveActivityLogToFile";
      this.btnSaveActivityLogToFile.Size = new System.Drawing.Size(75, 23);
      this.btnSaveActivityLogToFile.TabIndex = 2;
      this.btnSaveActivityLogToFile.Text = "Save to file";
      this.toolTip1.SetToolTip(this.btnSaveActivityLogToFile, "Click to save the activity log entries to a file.");
      this.btnSaveActivityLogToFile.UseVisualStyleBackColor = true;
      this.btnSaveActivityLogToFile.Click += new System.EventHandler(this.btnSaveActivityLogToFile_Click);
      // 
      // btnClearActivityListView
      // 
      this.btnClearActivityListView.Location = new System.Drawing.Point(448, 6);
      this.btnClearActivityListView.Name = "btnClearActivityListView";
      this.btnClearActivityListView.Size = new System.Drawing.Size(75, 23);
      this.btnClearActivityListView.TabIndex = 3;
      this.btnClearActivityListView.Text = "Clear";
      this.toolTip1.SetToolTip(this.btnClearActivityListView, "Click to clear the activity log entries.");
      this.btnClearActivityListView.UseVisualStyleBackColor = true;
      this.btnClearActivityListView.Click += new System.EventHandler(this.btnClearActivityListView_Click);
      // 
      // lvActivity
      // 
      this.lvActivity.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.lvActivity.CausesValidation = false;
      this.lvActivity.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colTime,
            this.colSerialNo,
            this.colDescription});
      this.lvActivity.HideSelection = false;
   
      this.lvActivity.Location = new System.Drawing.Point(0, 35);
      this.lvActivity.Name = "lvActivity";
      this.lvActivity.ShowItemToolTips = true;
      this.lvActivity.Size = new System.Drawing.Size(523, 158);
      this.lvActivity.TabIndex = 4;
      this.toolTip1.SetToolTip(this.lvActivity, "Displays various process activity and errors messages.");
      this.lvActivity.UseCompatibleStateImageBehavior = false;
      this.lvActivity.View = System.Windows.Forms.View.Details;
      // 
      // colTime
      // 
      this.colTime.Text = "Time";
      this.colTime.Width = 110;
      // 
      // colSerialNo
      // 
      this.colSerialNo.Text = "Serial No.";
      this.colSerialNo.Width = 64;
      // 
      // colDescription
      // 
      this.colDescription.Text = "Description";
      this.colDescription.Width = 290;
      // 
      // tabConfiguration
      // 
      this.tabConfiguration.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.tabConfiguration.Controls.Add(this.tabEncoder);
      this.tabConfiguration.Controls.Add(this.tabActivityLog);
      this.tabConfiguration.Location = new System.Drawing.Point(0, 7);
      this.tabConfiguration.Name = "tabConfiguration";
      this.tabConfiguration.SelectedIndex = 0;
      this.tabConfiguration.Size = new System.Drawing.Size(548, 240);
      this.tabConfiguration.TabIndex = 0;
      // 
      // tabEncoder
      // 
      this.tabEncoder.Controls.Add(this.panelConnectionClosed1);
      this.tabEncoder.Controls.Add(this.quadratureModePanel);
      this.tabEncoder.Location = new System.Drawing.Point(4, 22);
      this.tabEncoder.Name = "tabEncoder";
      this.tabEncoder.Padding = new System.Windows.Forms.Padding(3);
      this.tabEncoder.Size = new System.Drawing.Size(540, 214);
      this.tabEncoder.TabIndex = 0;
      this.tabEncoder.Text = "Configuration";
      this.tabEncoder.UseVisualStyleBackColor = true;
      // 
      // panelConnectionClosed1
      // 
      this.panelConnectionClosed1.BackColor = System.Drawing.SystemColors.Control;
      this.panelConnectionClosed1.Controls.Add(this.label51);
      this.panelConnectionClosed1.Location = new System.Drawing.Point(-1000, 0);
      this.panelConnectionClosed1.Name = "panelConnectionClosed1";
      this.panelConnectionClosed1.Size = new System.Drawing.Size(626, 491);
      this.panelConnectionClosed1.TabIndex = 16;
      // 
      // label51
      // 
      this.label51.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.label51.ForeColor = System.Drawing.Color.DarkBlue;
      this.label51.Location = new System.Drawing.Point(14, 219);
      this.label51.Name = "label51";
      this.label51.Size = new System.Drawing.Size(599, 40);
      this.label51.TabIndex = 7;
      this.label51.Text = "Connection Closed.";
      this.label51.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      // 
      // tabActivityLog
      // 
      this.tabActivityLog.Controls.Add(this.chkLogInCommingMessages);
      this.tabActivityLog.Controls.Add(this.chkLogOutgoingMessages);
      this.tabActivityLog.Controls.Add(this.lvActivity);
      this.tabActivityLog.Controls.Add(this.btnSaveActivityLogToFile);
      this.tabActivityLog.Controls.Add(this.btnClearActivityListView);
      this.tabActivityLog.Location = new System.Drawing.Point(4, 22);
      this.tabActivityLog.Name = "tabActivityLog";
      this.tabActivityLog.Size = new System.Drawing.Size(540, 214);
      this.tabActivityLog.TabIndex = 5;
      this.tabActivityLog.Text = "Activity Log";
      this.tabActivityLog.UseVisualStyleBackColor = true;
      // 
      // label3
      // 
      this.label3.AutoSize = true;
      this.label3.Location = new System.Drawing.Point(270, 13);
      this.label3.Name = "label3";
      this.label3.Size = new System.Drawing.Size(76, 13);
      this.label3.TabIndex = 4;
      this.label3.Text = "Serial Number:";
      this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // lblSerialNumber
      // 
      this.lblSerialNumber.AutoSize = true;
      this.lblSerialNumber.Location = new System.Drawing.Point(346, 13);
      this.lblSerialNumber.Name = "lblSerialNumber";
      this.lblSerialNumber.Size = new System.Drawing.Size(43, 13);
      this.lblSerialNumber.TabIndex = 5;
      this.lblSerialNumber.Text = "123456";
      this.lblSerialNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // lblFirmware
      // 
      this.lblFirmware.AutoSize = true;
      this.lblFirmware.Location = new System.Drawing.Point(237, 13);
      this.lblFirmware.Name = "lblFirmware";
      this.lblFirmware.Size = new System.Drawing.Size(13, 13);
      this.lblFirmware.TabIndex = 3;
      this.lblFirmware.Text = "0";
      this.lblFirmware.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // lblProduct
      // 
      this.lblProduct.AutoSize = true;
      this.lblProduct.Location = new System.Drawing.Point(37, 13);
      this.lblProduct.Name = "lblProduct";
      this.lblProduct.Size = new System.Drawing.Size(22, 13);
      this.lblProduct.TabIndex = 1;
      this.lblProduct.Text = "NA";
      this.lblProduct.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // label2
      // 
      this.label2.AutoSize = true;
      this.label2.Location = new System.Drawing.Point(184, 13);
      this.label2.Name = "label2";
      this.label2.Size = new System.Drawing.Size(52, 13);
      this.label2.TabIndex = 2;
      this.label2.Text = "Firmware:";
      this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // picDeviceIcon
      // 
      this.picDeviceIcon.Location = new System.Drawing.Point(0, 3);
      this.picDeviceIcon.Name = "picDeviceIcon";
      this.picDeviceIcon.Size = new System.Drawing.Size(28, 25);
      this.picDeviceIcon.TabIndex = 39;
      this.picDeviceIcon.TabStop = false;
      this.toolTip1.SetToolTip(this.picDeviceIcon, "Indicates the actual input state of bit 0.  State is low when light is on.");
      // 
      // label52
      // 
      this.label52.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.label52.ForeColor = System.Drawing.Color.DarkBlue;
      this.label52.Location = new System.Drawing.Point(14, 219);
      this.label52.Name = "label52";
      this.label52.Size = new System.Drawing.Size(599, 40);
      this.label52.TabIndex = 7;
      this.label52.Text = "Connection Closed.";
      this.label52.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      this.label52.Visible = false;
      // 
      // label55
      // 
      this.label55.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.label55.ForeColor = System.Drawing.Color.DarkBlue;
      this.label55.Location = new System.Drawing.Point(14, 219);
      this.label55.Name = "label55";
      this.label55.Size = new System.Drawing.Size(599, 40);
      this.label55.TabIndex = 7;
      this.label55.Text = "Connection Closed.";
      this.label55.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      this.label55.Visible = false;
      // 
      // toolTip1
      // 
      this.toolTip1.AutomaticDelay = 0;
      this.toolTip1.AutoPopDelay = 30000;
      this.toolTip1.InitialDelay = 50;
      this.toolTip1.ReshowDelay = 50;
      // 
      // miniToolStrip
      // 
      this.miniToolStrip.AutoSize = false;
      this.miniToolStrip.Dock = System.Windows.Forms.DockStyle.None;
      this.miniToolStrip.Location = new System.Drawing.Point(736, 32);
      this.miniToolStrip.Name = "miniToolStrip";
      this.miniToolStrip.Size = new System.Drawing.Size(734, 27);
      this.miniToolStrip.TabIndex = 65;
      // 
      // toolStripStatusLabel1
      // 
      this.toolStripStatusLabel1.Name = "toolStripStatusLabel1";
      this.toolStripStatusLabel1.Size = new System.Drawing.Size(510, 22);
      this.toolStripStatusLabel1.Spring = true;
      this.toolStripStatusLabel1.Text = "Ready";
      this.toolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.toolStripStatusLabel1.ToolTipText = "Displays the last message added to the QSB Activity Log.";
      // 
      // statusStrip1
      // 
      this.statusStrip1.AutoSize = false;
      this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripStatusLabel1,
            this.lblVersion});
      this.statusStrip1.Location = new System.Drawing.Point(0, 284);
      this.statusStrip1.Name = "statusStrip1";
      this.statusStrip1.Size = new System.Drawing.Size(573, 27);
      this.statusStrip1.TabIndex = 65;
      this.statusStrip1.Text = "statusStrip1";
      // 
      // lblVersion
      // 
      this.lblVersion.Name = "lblVersion";
      this.lblVersion.Size = new System.Drawing.Size(48, 22);
      this.lblVersion.Text = "Version:";
      // 
      // flowLayoutPanel1
      // 
      this.flowLayoutPanel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.flowLayoutPanel1.Controls.Add(this.tabConfiguration);
      this.flowLayoutPanel1.Location = new System.Drawing.Point(10, 34);
      this.flowLayoutPanel1.Name = "flowLayoutPanel1";
      this.flowLayoutPanel1.Size = new System.Drawing.Size(553, 247);
      this.flowLayoutPanel1.TabIndex = 66;
      // 
      // DevicePanelEQUAD
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.AutoScroll = true;
      this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
      this.BackColor = System.Drawing.SystemColors.Control;
      this.Controls.Add(this.statusStrip1);
      this.Controls.Add(this.picToggleUp);
      this.Controls.Add(this.picDeviceIcon);
      this.Controls.Add(this.picToggleDown);
      this.Controls.Add(this.label3);
      this.Controls.Add(this.lblSerialNumber);
      this.Controls.Add(this.lblFirmware);
      this.Controls.Add(this.lblProduct);
      this.Controls.Add(this.label2);
      this.Controls.Add(this.flowLayoutPanel1);
      this.MinimumSize = new System.Drawing.Size(560, 311);
      this.Name = "DevicePanelEQUAD";
      this.Size = new System.Drawing.Size(573, 311);
      this.Load += new System.EventHandler(this.DevicePanelEQUAD_Load);
      ((System.ComponentModel.ISupportInitialize)(this.nudDebounceTime)).EndInit();
      this.quadratureModePanel.ResumeLayout(false);
      this.grpDebounce.ResumeLayout(false);
      this.grpPolarity.ResumeLayout(false);
      this.grpOutputMode.ResumeLayout(false);
      this.grpInputMode.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.picToggleDown)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.picToggleUp)).EndInit();
      this.tabConfiguration.ResumeLayout(false);
      this.tabEncoder.ResumeLayout(false);
      this.panelConnectionClosed1.ResumeLayout(false);
      this.tabActivityLog.ResumeLayout(false);
      this.tabActivityLog.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.picDeviceIcon)).EndInit();
      this.statusStrip1.ResumeLayout(false);
      this.statusStrip1.PerformLayout();
      this.flowLayoutPanel1.ResumeLayout(false);
      this.ResumeLayout(false);
      this.PerformLayout();

    }
        #endregion

    }

}
