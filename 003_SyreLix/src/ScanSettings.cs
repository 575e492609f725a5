using System.Threading;

namespace SyreLix
{
    /// <summary>
    /// How a device type is tried on a port.
    /// </summary>
    public class ScanSettings
    {
        /// <summary>True to try every baud rate in BaudRates, false for BaudRate only.</summary>
        public bool ScanBaudRateOptions { get; set; }
        public string ProductType { get; set; }
        public int BaudRate { get; set; }
        public int[] BaudRates { get; set; }
        /// <summary>How long a device has to answer, in milliseconds.</summary>
        public int Timeout { get; set; } = 300;
        public CancellationToken CancellationToken { get; set; }
    }
}
