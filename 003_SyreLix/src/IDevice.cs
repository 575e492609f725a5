using System;
using System.Collections.Generic;
using System.Drawing;

namespace SyreLix
{
    /// <summary>
    /// A device that the <see cref="DeviceManager" /> finds on a connection and manages.
    /// </summary>
    public interface IDevice
    {
        ScanSettings ScanSettings { get; }
        string Product { get; }
        string Connection { get; }
        uint SerialNumber { get; }
        string FirmwareVersion { get; }
        bool IsOpen { get; }
        void Close();
        Icon GetIcon();
        event EventHandler OnClosed;
        event ErrorMessageEventHandler OnError;

        /// <summary>
        /// Tries this device type on the connection and returns a new opened instance when a
        /// device of this type answers there; otherwise null.
        /// </summary>
        IDevice USDInternalCreateInstance(string connection, ScanSettings scanSettings);
    }

    /// <summary>
    /// A device that manages child devices of its own.
    /// </summary>
    public interface IParentDevice
    {
        bool ManagesChildren { get; }
        IEnumerable<IDevice> Devices { get; }
    }
}
