using System.IO.Ports;

namespace SyreLix
{
    public static class ComPorts
    {
        /// <summary>
        /// Gets the names of the serial ports present now.
        /// </summary>
        public static string[] GetActivePortNames()
        {
            return SerialPort.GetPortNames();
        }
    }
}
