using Microsoft.Win32;
using System;

namespace SyreLix
{
    /// <summary>
    /// Provides methods for managing the latency settings of FTDI-based COM ports.
    /// </summary>
    public class ComPortLatencyManager
    {
        /// <summary>
        /// Retrieves the current latency setting for the specified COM port.
        /// </summary>
        /// <param name="portName">The name of the COM port (e.g., "COM3").</param>
        /// <returns>
        /// The current latency value in milliseconds, or -1 if the operation fails.
        /// </returns>
        public static int GetComPortLatency(string portName)
        {
            // Every failure, including the argument checks below, is caught here, so callers only
            // ever see -1 and never an exception.
            try
            {
                if (string.IsNullOrEmpty(portName))
                {
                    // This exception is caught by the handler below and reaches the caller as -1
                    // plus a console message.
                    throw new ArgumentNullException(nameof(portName), "COM port name cannot be null or empty.");
                }

                // Clean up the port name (remove "COM" and any extra characters)
                var cleanedPortName = portName.Replace("COM", "").Trim();

                // Access the FTDI registry path
                using (var ftdiRegistry = Registry.LocalMachine.OpenSubKey(@"SYSTEM\CurrentControlSet\Enum\FTDIBUS"))
                {
                    if (ftdiRegistry != null)
                    {
                        foreach (string subKeyName in ftdiRegistry.GetSubKeyNames())
                        {
                            // The cleaned port number is matched as a substring of the device key
                            // name, and the first key in enumeration order that matches and holds
                            // a LatencyTimer value decides the result.
                            if (subKeyName.Contains(cleanedPortName))
                            {
                                // Only the first device instance, 0000, under the matching key is
                                // read.
                                using (var deviceParameters = ftdiRegistry.OpenSubKey($@"{subKeyName}\0000\Device Parameters"))
                                {
                                    if (deviceParameters != null)
                                    {
                                        var latencyValue = deviceParameters.GetValue("LatencyTimer");
                                        if (latencyValue != null)
                                        {
                                            // The registry value is read as an object, so it is
                                            // converted here; a value that cannot be converted
                                            // throws and ends as -1.
                                            return Convert.ToInt32(latencyValue);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                // This is also reached when the FTDIBUS key is absent, for example on a machine
                // with no such adapter installed.
                return -1; // Latency setting not found
            }
            catch (Exception ex)
            {
                Console.WriteLine($"Error getting latency for {portName}: {ex.Message}");
                return -1; // Return -1 on error
            }
        }

        /// <summary>
        /// Sets the latency setting for the specified COM port.
        /// </summary>
        /// <param name="portName">The name of the COM port (e.g., "COM3").</param>
        /// <param name="latency">The desired latency value in milliseconds (1-255).</param>
        /// <returns>
        /// True if the latency setting was successfully updated; otherwise, false.
        /// </returns>
        public static bool SetComPortLatency(string portName, int latency)
        {
            try
            {
                if (string.IsNullOrEmpty(portName))
                {
                    throw new ArgumentNullException(nameof(portName), "COM port name cannot be null or empty.");
                }

                // Out-of-range values are rejected before any registry key is opened, so nothing
                // is written.
                if (latency < 1 || latency > 255)
                {
                    throw new ArgumentException("Latency must be between 1 and 255 milliseconds.", nameof(latency));
                }

                // Clean up the port name (remove "COM" and any extra characters)
                var cleanedPortName = portName.Replace("COM", "").Trim();

                // Access the FTDI registry path with write permissions
                using (var ftdiRegistry = Registry.LocalMachine.OpenSubKey(@"SYSTEM\CurrentControlSet\Enum\FTDIBUS", true))
                {
                    if (ftdiRegistry != null)
                    {
                        foreach (string subKeyName in ftdiRegistry.GetSubKeyNames())
                        {
                            if (subKeyName.Contains(cleanedPortName))
                            {
                                // Write access is needed on this subkey as well; opening it
                                // without the flag would make SetValue throw.
                                using (var deviceParameters = ftdiRegistry.OpenSubKey($@"{subKeyName}\0000\Device Parameters", true))
                                {
                                    if (deviceParameters != null)
                                    {
                                        // The value is stored as a DWORD; for example, a latency
                                        // of 2 is written as 0x00000002.
                                        deviceParameters.SetValue("LatencyTimer", latency, RegistryValueKind.DWord);
                                        // Only the first matching key is changed; later keys that
                                        // also contain the port number are left as they are.
                                        return true; // Latency set successfully
                                    }
                                }
                            }
                        }
                    }
                }

                return false; // COM port not found or failed to set latency
            }
            catch (Exception ex)
            {
                // Both invalid arguments and registry access errors end up here as false.
                Console.WriteLine($"Error setting latency for {portName}: {ex.Message}");
                return false; // Return false on error
            }
        }
    }
}
