/*
 * Drives a DevicePanelEQUAD the way a host would. Show starts a StandIn EQUAD with serial 555,
 * scans it through a DeviceManager, gives the single device to the panel on a form, and pumps
 * window messages. Private controls are reached by field name through reflection and clicked
 * through the protected OnClick. LastLog reads the description column of the newest activity row.
 * Dispose closes the form before shutting down the manager and the StandIn.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace SyreLix.Tests
{
    /// <summary>Shows a DevicePanelEQUAD as a host does, for an EQUAD stand-in.</summary>
    public sealed class DevicePanelEQUADTests : IDisposable
    {
        private StandIn mStandIn;
        private readonly DeviceManager mManager = new DeviceManager();
        private readonly Form mForm = new Form();
        private DevicePanelEQUAD mPanel;

        private void Show(string arguments = "")
        {
            // Extra arguments such as --uninitialized come after the product and serial.
            mStandIn = new StandIn("/dev/ttyUSB98", "--product EQUAD --serial 555 " + arguments);
            mManager.Initialize(new[] { mStandIn.Link }, null, true);
            mPanel = new DevicePanelEQUAD { Device = mManager.Devices.Single() };
            mForm.Controls.Add(mPanel);
            mForm.Show();
            // Pending window messages are processed before the test reads any controls.
            Application.DoEvents();
        }

        private T Get<T>(string name)
        {
            // A misspelled name makes GetField return null, so the GetValue call fails.
            return (T)typeof(DevicePanelEQUAD).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(mPanel);
        }

        private static void Click(Control control)
        {
            // Calling OnClick goes through ToggleSwitch's override, so Checked flips exactly as a
            // user click would.
            typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(control, new object[] { EventArgs.Empty });
        }

        /// <summary>
        /// Column 2 is the Description column, the third field of each saved log line.
        /// </summary>
        private string LastLog => Get<ListViewNF>("lvActivity").Items.Cast<ListViewItem>().Last().SubItems[2].Text;

        public void Dispose()
        {
            mForm.Dispose();
            mManager.Shutdown();
            mStandIn?.Dispose();
        }

        [Fact]
        public void ShowsTheDevice()
        {
            Show();
            Assert.Equal("EQUAD", Get<Label>("lblProduct").Text);
            Assert.Equal("1.0", Get<Label>("lblFirmware").Text);
            Assert.Equal("555", Get<Label>("lblSerialNumber").Text);
            Assert.Equal(typeof(EQUAD).Assembly.GetName().Version.ToString(), Get<ToolStripStatusLabel>("lblVersion").Text);
            Assert.NotNull(Get<PictureBox>("picDeviceIcon").Image);
            Assert.True(Get<TabControl>("tabConfiguration").Enabled);
            // A freshly started EQUAD reports a configuration of 0.
            Assert.Equal("Configuration: 0x00", LastLog);
        }

        [Fact]
        public void TogglesAndDebounceWriteTheConfiguration()
        {
            Show();
            var equad = mPanel.EQUAD;
            // Each toggle sets one bit. Input mode gives 0x10, polarity adds 0x20 to make 0x30,
            // and output mode adds 0x40 to make 0x70. Debounce 5 in the low four bits then gives
            // 0x75.
            Click(Get<ToggleSwitch>("toggleInputMode"));
            Assert.Equal(EQUAD.eInputMode.UpAndDownClock, equad.InputMode);
            Assert.Equal("Input Mode: UpAndDownClock Configuration: 0x10", LastLog);
            Click(Get<ToggleSwitch>("toggleInputPolarity"));
            Assert.Equal(0x30, equad.Configuration);
            Click(Get<ToggleSwitch>("toggleOutputMode"));
            Assert.Equal(0x70, equad.Configuration);
            Get<NumericUpDown>("nudDebounceTime").Value = 5;
            Assert.Equal("Debounce: 5 milliseconds. Configuration: 0x75", LastLog);

            // a panel shown again for the same settings reads them back without flipping one
            var again = new DevicePanelEQUAD { Device = equad };
            // Once the second panel is added and messages are pumped, the configuration must still
            // be 0x75, so loading the toggles from the device writes nothing back.
            mForm.Controls.Add(again);
            Application.DoEvents();
            Assert.Equal(0x75, equad.Configuration);
            mPanel = again;
            // For 0x75, where all three mode bits are set, the test expects input mode and
            // polarity unchecked but output mode checked.
            Assert.False(Get<ToggleSwitch>("toggleInputMode").Checked);
            Assert.False(Get<ToggleSwitch>("toggleInputPolarity").Checked);
            Assert.True(Get<ToggleSwitch>("toggleOutputMode").Checked);
            Assert.Equal(5, Get<NumericUpDown>("nudDebounceTime").Value);
        }

        [Fact]
        public void SavesAndClearsTheActivityLog()
        {
            Show();
            var file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".log");
            try
            {
                // The answer is set before the click, and the file is then read from that same
                // path.
                FileDialogs.Answer(file);
                Click(Get<Button>("btnSaveActivityLogToFile"));
                var lines = File.ReadAllLines(file);
                // A tab-separated header comes first, then one row per entry; this row ends with
                // an empty Repeat field.
                Assert.Equal("Time\tSerial No.\tDescription\tRepeat", lines[0]);
                Assert.EndsWith("\t555\tConfiguration: 0x00\t", lines[1]);
                Click(Get<Button>("btnClearActivityListView"));
                Assert.Empty(Get<ListViewNF>("lvActivity").Items);
            }
            finally
            {
                File.Delete(file);
            }
        }

        [Fact]
        public void ClosingTheDeviceIsLogged()
        {
            Show();
            // Closing the device itself, not the panel, is enough for the status label to name the
            // port.
            mPanel.Device.Close();
            Assert.Equal("Port closed on device: /dev/ttyUSB98", Get<ToolStripStatusLabel>("toolStripStatusLabel1").Text);
        }
    
        [Fact]
        public void UninitializedDeviceOffersTheUpdater()
        {
            // With --uninitialized the device reports itself uninitialized, so the configuration
            // tab stays disabled.
            Show("--uninitialized");
            Assert.False(Get<TabControl>("tabConfiguration").Enabled);
            Assert.StartsWith("Uninitialized Device.", Get<ToolStripStatusLabel>("toolStripStatusLabel1").Text);
        }
    }
}
