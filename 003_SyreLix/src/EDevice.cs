using System;
using System.Collections.Concurrent;
using System.Drawing;
using System.IO.Ports;
using System.Text;
using System.Threading;

namespace SyreLix
{
    /// <summary>
    /// Base of the devices on a serial port. The device talks in text lines: the host sends a
    /// command ("ID", "R reg", "W reg value", "S reg threshold interval"), the device answers
    /// with one line ("I product serial firmware initialized" or "A reg value ticks"), and sends
    /// "E reg value ticks" lines on its own for the registers it streams.
    /// </summary>
    public abstract class EDevice : QSB, IDevice
    {
        private SerialPort mPort;
        private volatile bool mClosing;
        private Thread mReader;
        private readonly BlockingCollection<string[]> mReplies = new BlockingCollection<string[]>();
        private readonly object mCommandLock = new object();

        protected EDevice(string productType, params int[] baudRates)
        {
            ScanSettings = new ScanSettings { ProductType = productType, BaudRate = baudRates[0], BaudRates = baudRates };
        }

        public ScanSettings ScanSettings { get; }
        public string Product => ScanSettings.ProductType;
        public string Connection { get; private set; }
        public uint SerialNumber { get; private set; }
        public string FirmwareVersion { get; private set; }
        /// <summary>The device reports itself initialized.</summary>
        protected bool Initialized { get; private set; }
        public bool IsOpen => mPort != null && mPort.IsOpen;

        public event EventHandler OnOpened;
        public event EventHandler OnClosed;
        public event ErrorMessageEventHandler OnError;

        public Icon GetIcon()
        {
            using (var blank = new Bitmap(16, 16))
                return Icon.FromHandle(blank.GetHicon());
        }

        public override string ToString()
        {
            return Product;
        }

        public IDevice USDInternalCreateInstance(string connection, ScanSettings scanSettings)
        {
            var baudRates = scanSettings.ScanBaudRateOptions ? scanSettings.BaudRates : new[] { scanSettings.BaudRate };
            foreach (var baudRate in baudRates)
            {
                if (scanSettings.CancellationToken.IsCancellationRequested)
                    break;
                var device = (EDevice)Activator.CreateInstance(GetType());
                try
                {
                    if (device.Open(connection, baudRate, scanSettings.Timeout) == Product)
                    {
                        device.OnOpened?.Invoke(device, EventArgs.Empty);
                        return device;
                    }
                }
                catch (Exception ex)
                {
                    OnError?.Invoke(new ErrorMessageEventArgs(this, Product + " not found on " + connection + " at " + baudRate + " baud: " + ex.Message, 0, Priority.System));
                }
                device.Close();
            }
            return null;
        }

        /// <summary>Opens the port and asks the device who it is.</summary>
        /// <returns>The product the device reports.</returns>
        private string Open(string connection, int baudRate, int timeout)
        {
            Connection = connection;
            mPort = new SerialPort(connection, baudRate) { ReadTimeout = 100, WriteTimeout = timeout };
            mPort.Open();
            mReader = new Thread(ReadLines) { IsBackground = true, Name = "EDevice " + connection };
            mReader.Start();
            var id = Command("ID", timeout);
            SerialNumber = uint.Parse(id[2]);
            FirmwareVersion = id[3];
            Initialized = id[4] == "1";
            return id[1];
        }

        public void Close()
        {
            if (mPort == null || mClosing)
                return;
            mClosing = true;
            var wasOpen = mPort.IsOpen;
            // The reader ends first: a read still pending on a closed port could take data from
            // the next port opened under the same descriptor.
            if (mReader != null && mReader != Thread.CurrentThread)
                mReader.Join();
            try { mPort.Close(); }
            catch (Exception) { }
            if (wasOpen)
                OnClosed?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// Reads the device's lines on a thread of its own (Mono never raises DataReceived).
        /// A failing read means the device is gone, which closes it.
        /// </summary>
        private void ReadLines()
        {
            var buffer = new byte[256];
            var line = new StringBuilder();
            while (!mClosing)
            {
                int count;
                try
                {
                    count = mPort.BaseStream.Read(buffer, 0, buffer.Length);
                }
                catch (TimeoutException)
                {
                    continue;
                }
                catch (Exception ex)
                {
                    if (!mClosing)
                    {
                        OnError?.Invoke(new ErrorMessageEventArgs(this, "Lost " + this + " on " + Connection + ": " + ex.Message, 0, Priority.User));
                        Close();
                    }
                    return;
                }
                for (var i = 0; i < count; i++)
                {
                    var c = (char)buffer[i];
                    if (c == '\r')
                        continue;
                    if (c != '\n')
                    {
                        line.Append(c);
                        continue;
                    }
                    var fields = line.ToString().Split(' ');
                    line.Clear();
                    if (fields[0] == "E")
                        OnEvent(fields);
                    else
                        mReplies.Add(fields);
                }
            }
        }

        /// <summary>
        /// Handles an "E reg value ticks" line that the device sent on its own.
        /// </summary>
        protected virtual void OnEvent(string[] fields)
        {
        }

        /// <summary>
        /// Sends a command line and returns the fields of the device's answer.
        /// </summary>
        protected string[] Command(string command, int timeout = 1000)
        {
            lock (mCommandLock)
            {
                while (mReplies.TryTake(out _)) { }
                mPort.Write(command + "\n");
                if (!mReplies.TryTake(out var reply, timeout))
                    throw new TimeoutException("No answer from " + this + " on " + Connection + " to " + command);
                if (reply[0] == "X")
                    throw new InvalidOperationException(this + " refused " + command);
                return reply;
            }
        }

        protected uint Read(string register)
        {
            return uint.Parse(Command("R " + register)[2]);
        }

        protected uint Write(string register, uint value)
        {
            return uint.Parse(Command("W " + register + " " + value)[2]);
        }
    }
}
