// Stand-in for WMI (System.Management): Mono has no hardware event source, so this watcher polls
// the serial port list and raises a creation or deletion event for each port that appears or
// disappears, shaped as the Win32_USBControllerDevice event of a USB serial adapter.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO.Ports;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;

namespace System.Management
{
    public class ConnectionOptions
    {
        public bool EnablePrivileges { get; set; }
    }

    public class ManagementScope
    {
        /// <summary>
        /// The path is ignored in this stub, whereas System.Management keeps it as the scope's
        /// Path.
        /// </summary>
        public ManagementScope(string path) { }

        public ConnectionOptions Options { get; } = new ConnectionOptions();
    }

    public class WqlEventQuery
    {
        public WqlEventQuery(string queryString) { QueryString = queryString; }

        public string QueryString { get; }
    }

    public class PropertyData
    {
        public object Value { get; set; }
    }

    public class ManagementBaseObject : IDisposable
    {
        public string ClassPath { get; set; }

        public Dictionary<string, PropertyData> Properties { get; } = new Dictionary<string, PropertyData>();

        public void Dispose() { }
    }

    public class EventArrivedEventArgs : EventArgs
    {
        public ManagementBaseObject NewEvent { get; set; }
    }

    public delegate void EventArrivedEventHandler(object sender, EventArrivedEventArgs e);

    public class ManagementEventWatcher
    {
        private readonly TimeSpan mWithin;
        private Timer mTimer;
        private string[] mPorts;

        public ManagementEventWatcher(ManagementScope scope, WqlEventQuery query)
        {
            // Only the WITHIN seconds (1 if absent) are read from the query; the stub ignores the
            // event class and any WHERE clause, which WMI would evaluate.
            var within = Regex.Match(query.QueryString, @"within\s+([0-9.]+)");
            mWithin = TimeSpan.FromSeconds(within.Success ? double.Parse(within.Groups[1].Value, CultureInfo.InvariantCulture) : 1);
        }

        public event EventArrivedEventHandler EventArrived;

        public void Start()
        {
            mPorts = SerialPort.GetPortNames();
            mTimer = new Timer(_ => Poll(), null, mWithin, mWithin);
        }

        public void Stop()
        {
            mTimer?.Dispose();
            mTimer = null;
        }

        private void Poll()
        {
            var ports = SerialPort.GetPortNames();
            foreach (var port in ports.Except(mPorts))
                Raise("__InstanceCreationEvent", port);
            foreach (var port in mPorts.Except(ports))
                Raise("__InstanceDeletionEvent", port);
            mPorts = ports;
        }

        private void Raise(string eventClass, string port)
        {
            var target = new ManagementBaseObject { ClassPath = "Win32_USBControllerDevice" };
            target.Properties["Dependent"] = new PropertyData
            {
                Value = "\\\\.\\root\\cimv2:Win32_PnPEntity.DeviceID=\"FTDIBUS\\\\VID_0403+PID_6001+" + port.Replace('/', '_') + "\\\\0000\""
            };
            var newEvent = new ManagementBaseObject { ClassPath = "\\\\.\\root\\cimv2:" + eventClass };
            newEvent.Properties["TargetInstance"] = new PropertyData { Value = target };
            EventArrived?.Invoke(this, new EventArrivedEventArgs { NewEvent = newEvent });
        }
    }
}
