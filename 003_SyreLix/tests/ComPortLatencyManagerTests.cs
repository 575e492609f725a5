/*
 * Checks ComPortLatencyManager against FTDIBUS device keys that the tests write under HKLM. Each
 * test adds a key whose Device Parameters hold a PortName and a LatencyTimer, calls the manager by
 * port name, and deletes the key in finally, so a failed assertion leaves no entry behind.
 */
using Microsoft.Win32;
using Xunit;

namespace SyreLix.Tests
{
    /// <summary>Runs against Mono's own registry; each test removes the keys it made.</summary>
    public class ComPortLatencyManagerTests
    {
        internal const string FtdiBus = @"SYSTEM\CurrentControlSet\Enum\FTDIBUS";

        /// <summary>Makes an FTDI device key with a Device Parameters subkey and returns its name.</summary>
        internal static string AddFtdiDevice(string name, string portName, int latency)
        {
            // CreateSubKey creates every missing key along the path, so this one call builds the
            // name key, the 0000 key and Device Parameters.
            using (var parameters = Registry.LocalMachine.CreateSubKey(FtdiBus + @"\" + name + @"\0000\Device Parameters"))
            {
                parameters.SetValue("PortName", portName);
                // Stored as a DWord, so the value reads back as an int.
                parameters.SetValue("LatencyTimer", latency, RegistryValueKind.DWord);
            }
            return name;
        }

        internal static void RemoveFtdiDevice(string name)
        {
            // The false argument means a missing tree throws no exception.
            Registry.LocalMachine.DeleteSubKeyTree(FtdiBus + @"\" + name, false);
        }

        [Fact]
        public void SetThenGetLatency()
        {
            var key = AddFtdiDevice("VID_0403+PID_6001+T77", "COM77", 16);
            try
            {
                Assert.Equal(16, ComPortLatencyManager.GetComPortLatency("COM77"));
                Assert.True(ComPortLatencyManager.SetComPortLatency("COM77", 2));
                Assert.Equal(2, ComPortLatencyManager.GetComPortLatency("COM77"));
            }
            finally
            {
                RemoveFtdiDevice(key);
            }
        }

        [Fact]
        public void OutOfRangeOrMissingPortFails()
        {
            var key = AddFtdiDevice("VID_0403+PID_6001+T78", "COM78", 16);
            try
            {
                // Latencies 0 and 256 are refused and leave the stored 16 unchanged. COM99 and the
                // empty name have no key, so Get gives -1 and Set gives false.
                Assert.False(ComPortLatencyManager.SetComPortLatency("COM78", 0));
                Assert.False(ComPortLatencyManager.SetComPortLatency("COM78", 256));
                Assert.Equal(16, ComPortLatencyManager.GetComPortLatency("COM78"));
                Assert.Equal(-1, ComPortLatencyManager.GetComPortLatency("COM99"));
                Assert.False(ComPortLatencyManager.SetComPortLatency("COM99", 1));
                Assert.Equal(-1, ComPortLatencyManager.GetComPortLatency(""));
            }
            finally
            {
                RemoveFtdiDevice(key);
            }
        }
    }
}
