/*
 * Tests DeviceManager end to end. Each test gets a fresh manager, its status, connection and port
 * events are collected into queues, and Dispose shuts the manager down. Devices come from StandIn
 * objects created on /dev/ttyUSB links with product and serial arguments, while /dev/ttyS0 acts as
 * a port where nothing answers. Asynchronous scans and hot-plug are awaited by polling
 * StandIn.WaitFor or by waiting on OnScanComplete, not by fixed sleeps.
 */
using System.Collections.Concurrent;
using System.Linq;
using Microsoft.Win32;
using Xunit;

namespace SyreLix.Tests
{
    public sealed class DeviceManagerTests : System.IDisposable
    {
        private readonly DeviceManager mManager = new DeviceManager();
        /// <summary>
        /// These are concurrent queues because asynchronous scans and hot-plug may raise events
        /// away from the test thread.
        /// </summary>
        private readonly ConcurrentQueue<string> mStatus = new ConcurrentQueue<string>();
        private readonly ConcurrentQueue<DeviceManager.DeviceConnectionEventArgs> mConnections = new ConcurrentQueue<DeviceManager.DeviceConnectionEventArgs>();
        private readonly ConcurrentQueue<PortChangedEventArgs> mPortChanges = new ConcurrentQueue<PortChangedEventArgs>();

        public DeviceManagerTests()
        {
            mManager.OnStatusUpdate += args => mStatus.Enqueue(args.Message);
            mManager.OnConnectionChanged += args => mConnections.Enqueue(args);
            mManager.OnPortChanged += args => mPortChanges.Enqueue(args);
        }

        public void Dispose()
        {
            mManager.Shutdown();
        }

        [Fact]
        public void InitializeWithNoDeviceCompletesTheScan()
        {
            var complete = false;
            mManager.OnScanComplete += (s, e) => complete = true;
            // With null device types, every known type is tried, as the asserted QSB-S status line
            // shows.
            mManager.Initialize(new[] { "/dev/ttyS0" }, null, true);
            Assert.True(complete);
            Assert.Equal(0, mManager.Count);
            Assert.Contains("Scanning device type QSB-S on /dev/ttyS0", mStatus);
            Assert.Contains("Scan complete.", mStatus);
            Assert.Contains("/dev/ttyS0", mManager.GetPortNames());
            // The products are sorted, so the check does not depend on the order GetDeviceTypes
            // returns.
            Assert.Equal(new[] { "EQUAD", "QSB-S" }, mManager.GetDeviceTypes().Select(t => t.Product).OrderBy(p => p));
        }

        [Fact]
        public void CancelScanStopsAnAsyncScan()
        {
            var complete = new System.Threading.ManualResetEventSlim();
            mManager.OnScanComplete += (s, e) => complete.Set();
            // Ten copies of one port keep the scan busy long enough for CancelScan to land part
            // way through. The test then waits on OnScanComplete rather than on the call
            // returning.
            mManager.ScanForDevices(Enumerable.Repeat("/dev/ttyS0", 10).ToArray(), null, mManager.GetDeviceTypes().ToList(), true);
            // The test waits until the scan has started, so the cancel cannot arrive before there
            // is anything to stop.
            Assert.True(StandIn.WaitFor(() => mStatus.Contains("Scanning for devices on /dev/ttyS0...")));
            mManager.CancelScan();
            // Canceling still raises OnScanComplete, here within 3 s.
            Assert.True(complete.Wait(3000));
            Assert.Contains("Scan canceled.", mStatus);
        }

        [Fact]
        public void FindsDevicesWithFiltersAndRemovesThem()
        {
            using (var qsb = new StandIn("/dev/ttyUSB91", "--serial 11"))
            using (var equad = new StandIn("/dev/ttyUSB92", "--product EQUAD --serial 12"))
            {
                var ports = new[] { qsb.Link, equad.Link, "/dev/ttyS0" };
                // Two of the three ports have a device, and ScanForDevices returns the number it
                // found.
                Assert.Equal(2, mManager.ScanForDevices(ports, null, mManager.GetDeviceTypes().ToList()));
                Assert.Equal(2, mConnections.Count(c => c.IsConnected));
                var found = (QSB_S)mManager.GetDeviceOfType(0, typeof(QSB_S));
                Assert.Equal(qsb.Link, found.Connection);
                Assert.Equal(11u, found.SerialNumber);
                // Index 1 is past the only QSB_S, so the result is null rather than an exception.
                Assert.Null(mManager.GetDeviceOfType(1, typeof(QSB_S)));
                Assert.Single(mManager.GetDeviceListOfType<EQUAD>(typeof(EQUAD)));
                Assert.Equal(1, mManager.GetNumberDevicesOnBus(equad.Link));

                mManager.RemoveDevice(found);
                Assert.Equal(1, mManager.Count);
                Assert.False(mConnections.Last().IsConnected);
                found.Close();

                // Initializing again with only EQUAD still leaves exactly one device, so the EQUAD
                // found earlier is not listed twice and the QSB-S port is skipped.
                mManager.Initialize(ports, new[] { "EQUAD" }, true);
                Assert.IsType<EQUAD>(mManager.Devices.Single());
                var equadDevice = mManager.Devices[0];
                // Close closes every listed device and empties the list.
                mManager.Close();
                Assert.False(equadDevice.IsOpen);
                Assert.Equal(0, mManager.Count);
            }
        }

        [Fact]
        public void AsyncScanFindsTheDevice()
        {
            using (var qsb = new StandIn("/dev/ttyUSB91"))
            {
                var complete = new System.Threading.ManualResetEventSlim();
                mManager.OnScanComplete += (s, e) => complete.Set();
                // The fourth argument set to true gives a scan the test must await through
                // OnScanComplete, for up to 10 s.
                mManager.Initialize(new[] { qsb.Link }, null, true, true);
                Assert.True(complete.Wait(10000));
                Assert.IsType<QSB_S>(mManager.Devices.Single());
                mManager.Shutdown();
                Assert.Equal(0, mManager.Count);
            }
        }

        [Fact]
        public void HotPlugAddsAndRemovesTheDevice()
        {
            // Initializing with no ports finds nothing; the devices below arrive only through
            // hot-plug.
            mManager.Initialize(new string[0], null, true);
            // Events for a port on this list are not raised, which the DoesNotContain check below
            // confirms.
            mManager.AddPortNameToIgnoreEventsList("/dev/ttyUSB94");
            using (var ignored = new StandIn("/dev/ttyUSB94"))
            using (var qsb = new StandIn("/dev/ttyUSB93"))
            {
                Assert.True(StandIn.WaitFor(() => mConnections.Any(c => c.IsConnected)), string.Join("\n", mStatus));
                Assert.Equal(qsb.Link, mManager.Devices.Single().Connection);
                Assert.Contains(mPortChanges, p => p.Connection == qsb.Link && p.IsAdded);
                Assert.DoesNotContain(mPortChanges, p => p.Connection == ignored.Link);
            }
            // Disposing the StandIn objects removes their links, which must produce a disconnect
            // event.
            Assert.True(StandIn.WaitFor(() => mConnections.Any(c => !c.IsConnected)));
            // the device leaves the list once its handlers have run
            Assert.True(StandIn.WaitFor(() => mManager.Count == 0));
            // A second removal returns false because the name is already gone.
            Assert.True(mManager.RemovePortNameFromIgnoreEventsList("/dev/ttyUSB94"));
            Assert.False(mManager.RemovePortNameFromIgnoreEventsList("/dev/ttyUSB94"));

            // a subscriber that throws does not end hot-plug
            var thrown = false;
            // This handler throws once on the first connection event. The device on /dev/ttyUSB89
            // afterwards shows that hot-plug keeps adding devices.
            mManager.OnConnectionChanged += args => { if (!thrown) { thrown = true; throw new System.InvalidOperationException(); } };
            using (new StandIn("/dev/ttyUSB90"))
                Assert.True(StandIn.WaitFor(() => thrown));
            using (new StandIn("/dev/ttyUSB89"))
                Assert.True(StandIn.WaitFor(() => mManager.Devices.Any(d => d.Connection == "/dev/ttyUSB89")));
        }

        [Fact]
        public void FoundDeviceGetsLatencyTimerOne()
        {
            // The key's PortName is the link with COM in front, the name the asserted status line
            // reports for this port.
            var key = ComPortLatencyManagerTests.AddFtdiDevice("VID_0403+PID_6001+T95", "COM/dev/ttyUSB95", 16);
            try
            {
                using (var qsb = new StandIn("/dev/ttyUSB95"))
                {
                    mManager.Initialize(new[] { qsb.Link }, null, true);
                    // Finding the device sets the latency timer to 1, which shows both in the
                    // status message and in the registry value.
                    Assert.Contains("LatencyTimer set to 1 for COM/dev/ttyUSB95.", mStatus);
                    using (var parameters = Registry.LocalMachine.OpenSubKey(ComPortLatencyManagerTests.FtdiBus + @"\" + key + @"\0000\Device Parameters"))
                        Assert.Equal(1, parameters.GetValue("LatencyTimer"));
                }
            }
            finally
            {
                ComPortLatencyManagerTests.RemoveFtdiDevice(key);
            }
        }
    }
}
