using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.IO.Ports;
using System.Reflection;
using System.Threading.Tasks;
using System.Management;
using System.IO;
using System.Threading;
using System.Globalization;
using System.Security.Principal;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using SyreLix.Properties;

namespace SyreLix
{
    /// <summary>
    /// Class that manages devices
    /// </summary>
    public class DeviceManager
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public DeviceManager()
        {
            mDevices = new List<IDevice>();
            mDeviceTypes = new List<IDevice>();
            mIgnoreEventsList = new List<string>();
        }

        /// <summary>
        /// Initializes the <see cref="DeviceManager" /> using default settings
        /// </summary>
        /// <param name="isAsync">if set to <c>true</c> executes the search asynchronously</param>
        public void Initialize(bool isAsync = false)
        {            
            Initialize(null, null, null, isAsync);
        }

        /// <summary>
        /// Initializes the <see cref="DeviceManager" /> with the specified port to scan and device type to filter.
        /// </summary>
        /// <param name="portsToScan">The ports to scan.  Set to null to scan all active ports</param>
        /// <param name="deviceTypeFilters">The device types to filter.  Set to null to scan for all USD device types.</param>
        /// <param name="scanDefaultBaudRateOnly">True to only scan on the default baud rate.  False to scan all possible baud rates.</param>
        /// <param name="isAsync">if set to <c>true</c> executes the search asynchronously</param>        
        public void Initialize(string[] portsToScan, string[] deviceTypeFilters, bool scanDefaultBaudRateOnly, bool isAsync = false)
        {
            // Device types must be loaded before the baud rate option is applied, because the flag
            // is set on each loaded type instance.
            if (mDeviceTypes == null || mDeviceTypes.Count == 0)
                LoadSupportedDeviceTypes();

            // ScanBaudRateOptions is the inverse of scanDefaultBaudRateOnly: true means every baud
            // rate the device type supports is tried.
            mDeviceTypes.ForEach(x => x.ScanSettings.ScanBaudRateOptions = !scanDefaultBaudRateOnly);
            
            Initialize(portsToScan, deviceTypeFilters, mDeviceTypes, isAsync);
        }

        /// <summary>
        /// Initializes the <see cref="DeviceManager" /> with the specified port to scan and device type to filter and the list of prepared devices.
        /// </summary>
        /// <param name="portsToScan">The ports to scan.  Set to null to scan all active ports</param>
        /// <param name="deviceTypeFilters">The device types to filter.  Set to null to scan for all device types.</param>            
        /// <param name="deviceList">The list of prepared devices</param>
        /// <param name="isAsync">if set to <c>true</c> executes the search asynchronously</param>
        public void Initialize(string[] portsToScan, string[] deviceTypeFilters, List<IDevice> deviceList, bool isAsync = false)
        {
            this.DeviceTypeFilters = deviceTypeFilters;
            this.DeviceList = deviceList;

            // register for device notifications
            try
            {
                // create an event that is polled every 0.5 seconds when a device is plugged in or unplugged
                ManagementScope scope = new ManagementScope("root\\CIMV2") {Options = {EnablePrivileges = true}};
                // The WQL text embeds a decimal interval; in cultures with a comma separator 0.5
                // would be written as 0,5 and the query would be rejected. The thread culture
                // stays invariant after this call.
                Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;  // this is needed because .5 becomes 0,5 in certain cultures

                // Both creation and deletion events match __InstanceOperationEvent;
                // GetConnectionEvent tells them apart by class name.
                WqlEventQuery usbDeviceEventQuery =
                        new WqlEventQuery(
                            "select * from __InstanceOperationEvent within " +
                            Convert.ToString(0.5, CultureInfo.InvariantCulture) +
                            " where TargetInstance ISA 'Win32_USBControllerdevice'");

                // Handle what happens on a new WMI event. A watcher from an earlier
                // Initialize is stopped first, so that it does not handle every event again.
                if (mEventWatcher != null)
                    mEventWatcher.Stop();
                mEventWatcher = new ManagementEventWatcher(scope, usbDeviceEventQuery);
                mEventWatcher.EventArrived += mEventWatcher_EventArrived;

                // Start listen for events.
                mEventWatcher.Start();
            }
            catch (Exception ex)
            {
                MessageBox.Show("Caught exception in Initialize() Registering for plug and play events: Exception Message = " + ex.Message + 
                    Resources.DeviceManager_Initialize_ + (ex.InnerException == null ? "" : ex.InnerException.ToString()), 
                    Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            // load the device types
            try
            {
                // Each stage has its own try block, so a failed WMI registration still lets device
                // types load and the scan run.
                if (mDeviceTypes == null || mDeviceTypes.Count == 0)
                    LoadSupportedDeviceTypes();
            }
            catch (Exception e)
            {
                MessageBox.Show("Caught exception in Initialize() Loading supported device types: Exception Message = " + e.Message + 
                    Resources.DeviceManager_Initialize_ + (e.InnerException == null ? "" : e.InnerException.ToString()), 
                    Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            // scan for the devices
            try
            {
                ScanForDevices(portsToScan, deviceTypeFilters, DeviceList, isAsync);
            }
            catch (Exception e)
            {
                MessageBox.Show("Caught exception in Initialize() Scanning for devices: Exception Message = " + e.Message +
                    Resources.DeviceManager_Initialize_ + (e.InnerException == null ? "" : e.InnerException.ToString()),
                    Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Cancels any currently running asynchronous ScanForDevice method.
        /// </summary>
        public void CancelScan()
        {
            try
            {
                if (mCancellationTokenSource != null)
                    mCancellationTokenSource.Cancel();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Delegate for the device connection event.
        /// </summary>
        public delegate void DeviceConnectionEventHandler(DeviceConnectionEventArgs args);

        /// <summary>
        /// Event for the device connection event.
        /// </summary>
        public event DeviceConnectionEventHandler OnConnectionChanged;

        /// <summary>
        /// Event for the error or status changed event.
        /// </summary>
        public event ErrorMessageEventHandler OnStatusUpdate;

        /// <summary>
        /// Event that is fired when a serial port is added or removed.
        /// </summary>
        public event PortChangedEventHandler OnPortChanged;

        /// <summary>
        /// Event that is fired when a device scan is started.
        /// </summary>
        public event EventHandler OnScanStarted;

        /// <summary>
        /// Event that is fired when a device scan is complete.
        /// </summary>
        public event EventHandler OnScanComplete;

        /// <summary>
        /// Gets the number of added or removed.
        /// </summary>        
        /// <param name="deviceInfo">Connection to the serial device</param>
        /// <param name="device">The added or removed device</param>
        /// <param name="connected">True if the device was added or false if the device was removed.</param>
        /// <param name="numDevices">The number of added or removed devices</param>
        /// <seealso cref="System.EventArgs" />
        [ClassInterface(ClassInterfaceType.AutoDual)]
        public class DeviceConnectionEventArgs : EventArgs
        {
            private readonly string mDeviceInfo;
            private readonly IDevice mDevice;
            private readonly bool mConnected;
            private readonly int mNumberOfDevicesOnBus;

            /// <summary>
            /// Initializes a new instance of the <see cref="DeviceConnectionEventArgs"/> class.
            /// </summary>
            /// <param name="device">The added or removed device</param>
            /// <param name="deviceInfo">The COM port where the device was added or removed</param>            
            /// <param name="connected">True if a device was added or false if a device was removed.</param>
            public DeviceConnectionEventArgs(IDevice device, string deviceInfo, bool connected)
            {
                mDevice = device;
                mDeviceInfo = deviceInfo;
                mConnected = connected;
                // With this constructor the count is 1 for a connect and 0 for a disconnect.
                mNumberOfDevicesOnBus = mConnected?1:0;
            }

            /// <summary>
            /// Initializes a new instance of the <see cref="DeviceConnectionEventArgs" /> class.
            /// </summary>
            /// <param name="device">The device added or removed.</param>
            /// <param name="deviceInfo">The COM port where the device was added or removed</param>
            /// <param name="connected">True if a device was added or false if a device was removed.</param>
            /// <param name="numDevices">The number of devices on the same COM port as the added or removed device.</param>
            public DeviceConnectionEventArgs(IDevice device, string deviceInfo, bool connected, int numDevices)
            {
                mDevice = device;
                mDeviceInfo = deviceInfo;
                mConnected = connected;
                mNumberOfDevicesOnBus = numDevices;
            }

            /// <summary>
            /// Gets the COM port where the device was added or removed.
            /// </summary>
            /// <value>
            /// The COM port.
            /// </value>
            public string DeviceInfo
            {
                get { return mDeviceInfo; }
            }

            /// <summary>
            /// Gets the added or removed device.
            /// </summary>
            /// <value>
            /// The added or removed device.
            /// </value>
            public IDevice Device
            {
                get { return mDevice; }
            }

            /// <summary>
            /// Gets whether the device was added (true) or removed (false).
            /// </summary>
            /// <value>
            ///   <c>true</c> if a device was added; otherwise, <c>false</c>.
            /// </value>
            public bool IsConnected
            {
                get { return mConnected; }
            }

            /// <summary>
            /// Gets the number of devices on same COM port as the added or removed device.
            /// </summary>
            /// <value>
            /// The number of devices.
            /// </value>
            public int NumberOfDevicesOnBus
            {
                get { return mNumberOfDevicesOnBus; }
            }
        }

        private const string ALL = "All";
        private ManagementEventWatcher mEventWatcher;        // WMI object to register for hardware events
        private readonly List<IDevice> mDeviceTypes;
        private string[] mDeviceTypeFilters;
        private readonly List<IDevice> mDevices;
        private CancellationTokenSource mCancellationTokenSource;
        private bool mIsScanning = false;
        private List<IDevice> mDeviceList;
        private List<string> mPorts = new List<string>();

        private readonly object mDeviceListLock = new object();
        private readonly object mHardwareEventQueueLock = new object();
        private readonly ConcurrentQueue<EventArrivedEventArgs> mHardwareEventQueue = new ConcurrentQueue<EventArrivedEventArgs>();
        private readonly List<string> mIgnoreEventsList;
        private Task mHardwareEventTask;

        /// <summary>
        /// Gets/Sets the device type filters
        /// </summary>
        public string[] DeviceTypeFilters
        {
            get { return mDeviceTypeFilters; }
            set
            {
                if (mDeviceTypeFilters != value)
                {
                    mDeviceTypeFilters = value;
                }
            }
        }

        /// <summary>
        /// Gets/Sets the list of device types
        /// </summary>
        public List<IDevice> DeviceList
        {
            get { return mDeviceList; }
            set
            {
                if (mDeviceList != value)
                    mDeviceList = value;
            }
        }

        /// <summary>
        /// Add the specified port name to the ignored events
        /// </summary>
        /// <param name="portName">Specified Serial Port Name</param>
        public void AddPortNameToIgnoreEventsList(string portName)
        {
            if (!mIgnoreEventsList.Contains(portName))
            {
                mIgnoreEventsList.Add(portName);
            }
        }

        /// <summary>
        /// Remove the specified port name from the ignored events list.
        /// </summary>
        /// <param name="portName">Port Name</param>
        /// <returns>true if the name was in the list, false otherwise</returns>
        public bool RemovePortNameFromIgnoreEventsList(string portName)
        {
            return mIgnoreEventsList.Remove(portName);
        }

        #region Plug-n-Play Event Handler

        private void mEventWatcher_EventArrived(object sender, EventArrivedEventArgs e)
        {
            // The WMI callback only queues the event and starts a worker, so the watcher thread is
            // never blocked by port scanning. The queue is a concurrent one, because it is filled
            // here without the lock that the worker holds while it drains.
            mHardwareEventQueue.Enqueue(e);

            if (mHardwareEventTask == null || mHardwareEventTask.IsCompleted)
            {
                // A worker is started only when none is running; the worker clears this field
                // when it finishes so the next event starts a new one. A worker that finishes
                // before StartNew returns leaves its finished task recorded here.
                mHardwareEventTask = Task.Factory.StartNew(ProcessHardwareEvents);
            }
        }

        /// <summary>
        /// Processes the hardware events.
        /// </summary>
        private void ProcessHardwareEvents()
        {
            // Only one drain loop runs at a time; a second task that starts while one is draining
            // exits and leaves the queued events to the running loop.
            if (IsProcessingHardwareEvent)
            {
                mHardwareEventTask = null;
                return;
            }

            IsProcessingHardwareEvent = true;

            try
            {
                // The queue lock is held for the whole drain, including device scans, so events keep
                // accumulating in the queue while a scan on a new port is running.
                lock (mHardwareEventQueueLock)
                {
                    while (mHardwareEventQueue.TryDequeue(out var eventArgs))
                    {
                        // TargetInstance is a Win32_USBControllerDevice association, so the USB device
                        // identity is read from its Dependent property below; a null value skips
                        // matching but the event object is still disposed.
                        var evt = (ManagementBaseObject)(eventArgs.NewEvent.Properties["TargetInstance"].Value);

                        if (evt != null)
                        {
                            // We got some kind of event so process it.  We're filtering on USB FT245 and USB UART.
                            var eventType = GetConnectionEvent(eventArgs.NewEvent.ClassPath.ToString());
                            var eventDesc = evt.Properties["Dependent"].Value.ToString();

                            PostStatusUpdate("Received hardware event " + eventDesc + ", " + eventType, Priority.System);

                            // Only these vendor and product id patterns are acted on; any other USB
                            // event is logged and otherwise ignored.
                            if (eventDesc.Contains(@"USBComm\\VID_09C9&PID_0044"))
                            {
                                PostStatusUpdate("USB4 device not supported at this time in US Digital Device Explorer: " + eventType + ".", Priority.System);
                            }
                            else if (eventDesc.Contains(@"FTDIBUS\\VID_0403+PID_6001") || eventDesc.Contains(@"VID_04D8&PID_000A"))
                            {
                                // include adapters using USB-to-UART
                                var ports = GetPortNames();
                                // Ports are diffed against the snapshot taken at the last scan or
                                // event, so one plug-in that raises several WMI events reports each
                                // port only once. Ports in the ignore list never produce an added or
                                // removed notification.
                                var addedPorts = ports.Except(mPorts).Except(mIgnoreEventsList).ToList();
                                var removedPorts = mPorts.Except(ports).Except(mIgnoreEventsList).ToList();

                                // The snapshot is replaced before notifying, so a handler that
                                // triggers another event compares against the new port set.
                                mPorts = ports.ToList();

                                // Removals are posted before additions, so a port that vanished and
                                // came back under another name is closed before the new one is
                                // scanned.
                                foreach (var port in removedPorts)
                                {
                                    PostSerialDeviceRemoved(port);
                                }

                                foreach (var port in addedPorts)
                                {
                                    PostSerialDeviceAdded(port);
                                }
                            }
                        }

                        // Both WMI objects are disposed for every event, even when the event was not
                        // one of the handled device types.
                        eventArgs.NewEvent.Dispose();

                        if (evt != null)
                        {
                            evt.Dispose();
                        }
                    }
                }
            }
            finally
            {
                // The flag is reset also when a handler throws, so that later events are still handled.
                IsProcessingHardwareEvent = false;
                mHardwareEventTask = null;
            }
        }

        private bool IsProcessingHardwareEvent { get; set; }

        /// <summary>
        /// Posts the status update.
        /// </summary>
        /// <param name="status">The status.</param>
        /// <param name="priority">The priority.</param>
        public void PostStatusUpdate(string status, Priority priority)
        {
            OnStatusUpdate?.Invoke(new ErrorMessageEventArgs(this, status, 0, priority));
        }

        private void PostSerialDeviceAdded(string connection)
        {
            // notify subscribers that a device has been connected.
            if (OnPortChanged != null)
            {
                if (connection.Length > 0)
                {
                    OnPortChanged(new PortChangedEventArgs(connection, true));
                }
            }

            // notify subscribers that a device has been connected.
            if (OnConnectionChanged != null)
            {
                // only scan for devices if we are not currently scanning
                if (IsScanning)
                    return;


                if (connection.Length > 0)
                {
                    try
                    {
                        // A new hot-plug scan cancels whatever scan is still using the shared
                        // token before replacing it.
                        if (mCancellationTokenSource != null)
                        {
                            mCancellationTokenSource.Cancel();
                            mCancellationTokenSource.Dispose();
                        }
                    }
                    catch (Exception)
                    {
                        // do not handle, as it contains a disposed token from a previous scan. Probably
                        // Did not capture the following scenario: cancellationTokenSource was disposed, but a
                        // previous call to PostSerialDeviceAdded was waiting to call cancel
                    }
                  
                    mCancellationTokenSource = new CancellationTokenSource();
                    // This scan runs synchronously on the hardware event worker.
                    var device = ScanForDeviceOnConnection(connection, DeviceTypeFilters, DeviceList, mCancellationTokenSource.Token);

                    if (device != null)
                    {
                        lock (mDeviceListLock)
                        {
                            mDevices.Add(device);
                            device.OnClosed += device_OnClosed;
                            
                            // The latency timer is set only for a device that was found, and only
                            // while the device list lock is held.
                            SetLatencyTimer(device.Connection);

                            OnConnectionChanged(new DeviceConnectionEventArgs(device, device.Connection, true, GetNumberDevicesOnBus(device.Connection)));

                            // if the item added is a device manager, then check to see if it has & manages
                            // its own children
                            if (device.GetType().GetInterface("IParentDevice") != null && ((IParentDevice)device).ManagesChildren)
                            {
                                foreach (var childDevice in (((IParentDevice)device).Devices))
                                {
                                    mDevices.Add(childDevice);
                                    childDevice.OnClosed += device_OnClosed;
                                    OnConnectionChanged(new DeviceConnectionEventArgs(childDevice, device.Connection, true, GetNumberDevicesOnBus(childDevice.Connection)));
                                }
                            }                            
                        }
                    }
                }
            }
        }

        private void device_OnClosed(object sender, EventArgs e)
        {
            var device = sender as IDevice;
            PostStatusUpdate("Received device close event from device on " + device + ".", Priority.User);
            RemoveDevice(device);
        }

        public void RemoveDevice(IDevice device)
        {
            device.OnClosed -= device_OnClosed;
            
            // if not already closed, then just remove the device from the list.  
            if (!device.IsOpen)
            {
                PostSerialDeviceRemoved(device.Connection);
            }
            // otherwise, respond to the event like a normal remove action and also close the device.
            else 
            {
                lock (mDeviceListLock)
                {
                    mDevices.Remove(device);
                    // An open device is only dropped from the list here; it is not closed.
                    OnConnectionChanged?.Invoke(new DeviceConnectionEventArgs(device, device.Connection, false, GetNumberDevicesOnBus(device.Connection)));
                }
            }
        }

        private void PostSerialDeviceRemoved(string connection)
        {
            // notify subscribers that a device has been disconnected.
            if (OnPortChanged != null)
            {
                if (connection.Length > 0)
                {
                    OnPortChanged(new PortChangedEventArgs(connection, false));
                }
            }

            if (OnConnectionChanged != null)
            {
                if (connection.Length > 0)
                {
                    var removedDevices = new List<IDevice>();

                    var numDevRemoved = 1;
                    // The list is walked backwards and the count checked on every step, because
                    // handlers raised inside the loop may change the collection.
                    for (int i = Devices.Count - 1; i >= 0; i--)
                    {
                        if (Devices.Count > i)
                        {
                            if (Devices[i].Connection == connection)
                            {
                                var device = Devices[i];
                                removedDevices.Add(device);

                                device.OnClosed -= device_OnClosed;
                                device.Close();
                                // Counts the devices that remain on this connection, excluding the
                                // one just closed; if three shared the port, the first removal
                                // reports 2. The initial value of 1 is never reported.
                                numDevRemoved = mDevices.Where(d => d.Connection == device.Connection && d != device).Count();

                                OnConnectionChanged(new DeviceConnectionEventArgs(device, connection, false, numDevRemoved));
                            }
                        }
                    }

                    // protect against changes to the collection made between raising/handling of this event while we are trying to remove
                    lock (mDeviceListLock)
                    {
                        // Removal is deferred until after every event is raised, so handlers still
                        // see the removed devices in Devices while they run.
                        foreach(var device in removedDevices)
                            mDevices.Remove(device);
                        removedDevices.Clear();
                    }
                }
            }
        }

        /// <summary>
        /// Any event class other than a creation event is reported as disconnected, including
        /// modification events.
        /// </summary>
        private string GetConnectionEvent(string sEvent)
        {
            var eventDesc="disconnected";

            if (sEvent.Contains("__InstanceCreationEvent"))
            {
                eventDesc = "connected";
            }
            
            return eventDesc;
        }

        #endregion Plug-n-Play Event Handler

        /// <summary>
        /// Loads the supported device types from the USD*.dll files in the application directory.
        /// </summary>
        public void LoadSupportedDeviceTypes()
        {
            // Only assemblies named USD*.dll in the startup folder are searched; this clears and
            // rebuilds mDeviceTypes each time it is called.
            var files = Directory.GetFiles(Application.StartupPath, "USD*.dll");

            // search all the USD*.dll files found in the applications directory.

            mDeviceTypes.Clear();

            foreach (var dllPath in files)
            {
                try
                {
                    Assembly assembly = null;                    
                    
                    try
                    {
                        // LoadFrom takes the full path returned by GetFiles, so the assembly
                        // resolves from the application folder and not from the probing path.
                        assembly = Assembly.LoadFrom(dllPath);  // more than just the file name is needed because this is the "full" path
                    }
                    catch (Exception ex)
                    {
                        PostStatusUpdate("Caught exception loading " + dllPath + ": " + ex.Message, Priority.System);
                    }
                    
                    if (assembly != null)
                    {
                        // for all the items in the assembly, check if it is a USD object that is not an interface.
                        foreach (var type in assembly.GetTypes())
                        {
                            try
                            {
                                var interfaces = type.GetInterface("IDevice");
                                if (type.BaseType != null)
                                {
                                    // for all the items in the assembly, check if it is a USD object that is not an interface.
                                    if (type != null && type.BaseType != null && interfaces != null && type.IsClass)
                                    {
                                        // Only direct subclasses of Object, EDevice or
                                        // BiSSUsbAdapterDeviceBase count; classes deeper in an
                                        // inheritance chain are skipped even when they implement
                                        // IDevice.
                                        if (type.BaseType.Name == "Object" || type.BaseType.Name == "EDevice" || type.BaseType.Name == "BiSSUsbAdapterDeviceBase")
                                        {
                                            if (!type.IsAbstract && !type.Name.Contains("SEIBus"))
                                            {
                                                // One instance per type is kept as a prototype; it
                                                // needs a public parameterless constructor, and a
                                                // failure here only skips that type.
                                                var newDev = (IDevice)Activator.CreateInstance(type);
                                                mDeviceTypes.Add(newDev);
                                            }
                                        }
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                PostStatusUpdate("Caught exception loading supported device types from " + dllPath + ": " + ex.Message, Priority.System);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    PostStatusUpdate("Caught exception loading supported device types from " + dllPath + ": " + ex.Message, Priority.System);
                }
            }
        }

        /// <summary>
        /// Returns the list of successfully discovered devices.
        /// </summary>
        /// <value>
        /// The list of successfully discovered devices.
        /// </value>
        public System.Collections.ObjectModel.ReadOnlyCollection<IDevice> Devices => mDevices.AsReadOnly();

        /// <summary>
        /// Scans the known devices on all ports.
        /// </summary>
        /// <param name="isAsync">if set to <c>true</c> [is asynchronous].</param>
        /// <returns></returns>
        public int ScanForDevices(bool isAsync=false)
        {
            return ScanForDevices(null, null, DeviceList, isAsync);
        }

        /// <summary>
        /// Scans the known devices on a specified port.
        /// </summary>
        /// <param name="portsToScan">The ports to scan.  Set to null to scan all active ports.</param>
        /// <param name="deviceTypeFilterStrings">The device type filter used to scan devices.   Set to null to scan for all USD device types.</param>
        /// <param name="scanDefaultBaudRateOnly">True to only scan on the default baud rate.  False to scan all possible baud rates.</param>
        /// <param name="isAsync">if set to <c>true</c> executes the search asynchronously</param>
        public int ScanForDevices(string[] portsToScan, string[] deviceTypeFilterStrings, bool scanDefaultBaudRateOnly, bool isAsync = false)
        {
            mDeviceTypes?.ForEach(x => x.ScanSettings.ScanBaudRateOptions = !scanDefaultBaudRateOnly);

            return ScanForDevices(portsToScan, deviceTypeFilterStrings, mDeviceList, isAsync);
        }

        /// <summary>
        /// Scans the known devices on a specified port.
        /// </summary>
        /// <param name="portsToScan">The ports to scan.  Set to null to scan all active ports.</param>
        /// <param name="deviceTypeFilterStrings">The device type filter used to scan devices.   Set to null to scan for all device types.</param>
        /// <param name="deviceList">The list of devices to scan used to prepare via the device ScanSettings.</param>
        /// <param name="isAsync">if set to <c>true</c> executes the search asynchronously</param>
        public int ScanForDevices(string[] portsToScan, string[] deviceTypeFilterStrings, List<IDevice> deviceList, bool isAsync=false)
        {
            this.DeviceTypeFilters = deviceTypeFilterStrings;
            this.DeviceList = deviceList;
            // The port snapshot is refreshed first, so the next hot-plug event diffs against the
            // ports that exist at scan time.
            mPorts = GetPortNames().ToList();
            
            OnScanStarted?.Invoke(this, new EventArgs());
            // Existing devices are closed and forgotten before the new scan, and port ignores are
            // reset, so every scan starts from an empty set.
            Close();

            lock (mDeviceListLock)
            {
                mDevices.Clear();
                mIgnoreEventsList.Clear();
            }

            try
            {
                if (mCancellationTokenSource != null)
                {
                    mCancellationTokenSource.Cancel();
                    mCancellationTokenSource.Dispose();
                }
            }
            catch (Exception)
            {
                // do not handle, as it contains a disposed token from a previous scan. Probably
                // Did not capture the following scenario: cancellationTokenSource was disposed, but a
                // previous call to 'ScanForDevices' was waiting to call cancel
            }

            mCancellationTokenSource = new CancellationTokenSource();

            if (isAsync)
            {
                // In async mode the returned count is read before the scan has added anything and
                // is usually 0; results arrive through OnConnectionChanged.
                Task.Factory.StartNew(() => PerformScan(portsToScan, deviceTypeFilterStrings, deviceList), mCancellationTokenSource.Token);
            }                
            else
                PerformScan(portsToScan, deviceTypeFilterStrings, deviceList);

            // In sync mode this is the number of devices found, including managed children.
            return mDevices.Count;
        }

        /// <summary>
        /// Performs the scan.
        /// </summary>
        /// <param name="portsToScan">The ports to scan.</param>
        /// <param name="deviceTypeFilterStrings">The device type filter strings.</param>
        /// <param name="deviceList">The device list.</param>
        private void PerformScan(string[] portsToScan, string[] deviceTypeFilterStrings, List<IDevice> deviceList)
        {
            // Ports are scanned in name order whether given or discovered; blank names are skipped
            // below.
            var serialPortNames = portsToScan == null ? GetPortNames().OrderBy(name => name) : portsToScan.OrderBy(name => name);
            var deviceTypeFilter = deviceTypeFilterStrings == null ? string.Empty : string.Join(",", deviceTypeFilterStrings);

            PostStatusUpdate("Scanning for connected devices using device filter = {" + deviceTypeFilter + "}", Priority.System);

            foreach (var portName in serialPortNames)
            {
                if (!string.IsNullOrWhiteSpace(portName))
                {
                    try
                    {
                        // open and close the port to make sure we can communicate with it
                        // I don't know why this works but it seems to work as of 01/11/13.
                        using (var test = new SerialPort(portName))
                        {
                            // The port has to open before any device type is tried; if it cannot,
                            // the exception skips the port. The 10 ms wait returns early when the
                            // scan is cancelled.
                            test.Open();
                            mCancellationTokenSource.Token.WaitHandle.WaitOne(10);
                            test.Close();
                        }

                        PostStatusUpdate("Scanning for devices on " + portName + "...", Priority.System);
                        
                        var device = ScanForDeviceOnConnection(portName, deviceTypeFilterStrings, deviceList, mCancellationTokenSource.Token);

                        if (device != null)
                        {
                            lock (mDeviceListLock)
                            {
                                mDevices.Add(device);
                                SetLatencyTimer(device.Connection);
                                device.OnClosed += device_OnClosed;
                                // Added check for null because a scan could have even resulted in no devices and thus there would be
                                // no event listeners and this event fired would result in a null exception.
                                if (OnConnectionChanged != null)
                                    OnConnectionChanged(new DeviceConnectionEventArgs(device, device.Connection, true, GetNumberDevicesOnBus(device.Connection)));

                                // if the item added is a device "manager", then check to see if it has & manages
                                // its own children
                                if (device.GetType().GetInterface("IParentDevice") != null && ((IParentDevice)device).ManagesChildren)
                                {
                                    foreach (var childDevice in ((IParentDevice)device).Devices)
                                    {
                                        // if not already in the list, add it.  A _scanning_ device manager may add its device
                                        // to the list in addition to its children
                                        if (!mDevices.Exists(x => x.SerialNumber == childDevice.SerialNumber))
                                        {
                                            mDevices.Add(childDevice);
                                            childDevice.OnClosed += device_OnClosed;
                                            if (OnConnectionChanged != null)
                                                OnConnectionChanged(new DeviceConnectionEventArgs(childDevice, childDevice.Connection, true, GetNumberDevicesOnBus(childDevice.Connection)));
                                        }
                                    }
                                }
                            }
                        }

                        // Cancellation is checked only between ports, so the current port always
                        // finishes first.
                        if (mCancellationTokenSource.Token.IsCancellationRequested)
                        {
                            break;
                        }
                    }
                    catch (Exception ex)
                    {
                        PostStatusUpdate("ScanForDevices Exception: Skip this port (" + portName + ") :" + ex.Message, Priority.System);
                    }
                }
            }

            // The completion message and OnScanComplete are raised for a cancelled scan as well.
            PostStatusUpdate("Scan " + (mCancellationTokenSource.Token.IsCancellationRequested ? "canceled" : "complete") + ".", Priority.System);

            OnScanComplete?.Invoke(this, new EventArgs());
        }

        /// <summary>
        /// Process has permissions to modify registry settings.
        /// </summary>
        /// <returns></returns>
        private bool IsElevated()
        {
            try
            {
                using (var id = WindowsIdentity.GetCurrent())
                {
                    return new WindowsPrincipal(id).IsInRole(WindowsBuiltInRole.Administrator);
                }
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Checks the FTDIBUS properties in the Registry to see of LatencyTimer is active.
        /// Sets it to 1 if it is not, as all FTDI-related communication
        /// write between TestBench, Device Explorer and WPF GUI samples depend on it.
        /// </summary>
        private void SetLatencyTimer(string comPort)
        {
            if (string.IsNullOrWhiteSpace(comPort))
            {
                PostStatusUpdate("Invalid COM port.", Priority.System);
                return;
            }

            if (!comPort.StartsWith("COM", StringComparison.OrdinalIgnoreCase))
            {
                // A bare number such as "5" is matched as "COM5".
                comPort = "COM" + comPort.Trim();
            }

            try
            {
                // The native registry view is chosen so a 32-bit process on 64-bit Windows reads
                // the real FTDIBUS branch and not the redirected one.
                var view = Environment.Is64BitOperatingSystem
                    ? RegistryView.Registry64
                    : RegistryView.Registry32;

                using (var baseKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, view))
                using (var ftdibusKey = baseKey.OpenSubKey(@"SYSTEM\CurrentControlSet\Enum\FTDIBUS", false))
                {
                    if (ftdibusKey == null)
                    {
                        PostStatusUpdate("FTDIBUS registry branch not found.", Priority.System);
                        return;
                    }

                    // Every instance under every vendor and product key is checked, because the
                    // device's COM port is known only from PortName.
                    foreach (var vidpid in ftdibusKey.GetSubKeyNames())
                    {
                        using (var vidpidKey = ftdibusKey.OpenSubKey(vidpid))
                        {
                            if (vidpidKey == null)
                            {
                                continue;
                            }

                            foreach (var instanceName in vidpidKey.GetSubKeyNames())
                            {
                                var relativePath =
                                    @"SYSTEM\CurrentControlSet\Enum\FTDIBUS\" +
                                    vidpid + @"\" + instanceName + @"\Device Parameters";

                                // The subkey is opened for writing, and without elevation that
                                // open can throw UnauthorizedAccessException, which is handled at
                                // the bottom.
                                using (var paramsKey = baseKey.OpenSubKey(relativePath, true)) // writable
                                {
                                    if (paramsKey == null)
                                    {
                                        continue;
                                    }

                                    var portNameValue = paramsKey.GetValue("PortName");
                                    if (portNameValue == null)
                                    {
                                        continue;
                                    }

                                    var portName = portNameValue.ToString().Trim();
                                    if (!string.Equals(portName, comPort, StringComparison.OrdinalIgnoreCase))
                                    {
                                        continue;
                                    }

                                    // Read current value
                                    var currentValue = paramsKey.GetValue("LatencyTimer");
                                    // -1 means missing or unreadable, so it always leads to a
                                    // write.
                                    int latency = -1;

                                    if (currentValue != null)
                                    {
                                        try { latency = Convert.ToInt32(currentValue); }
                                        catch { latency = -1; }
                                    }

                                    // Already correct
                                    if (latency > 0 &&
                                        latency <= 1)
                                    {
                                        // The method returns at the first matching port, whatever
                                        // the result, so duplicate PortName entries are never
                                        // visited.
                                        return;
                                    }

                                    // Needs admin privilege to modify registry
                                    if (!IsElevated())
                                    {
                                        PostStatusUpdate("Not running as Administrator. Cannot persist LatencyTimer registry change.", Priority.System);
                                        return;
                                    }

                                    // Write setting
                                    paramsKey.SetValue("LatencyTimer", 1, RegistryValueKind.DWord);

                                    // Verify immediately
                                    var verify = paramsKey.GetValue("LatencyTimer");
                                    int verifyVal = -1;
                                    if (verify != null)
                                    {
                                        try { verifyVal = Convert.ToInt32(verify); }
                                        catch { verifyVal = -1; }
                                    }

                                    if (verifyVal == 1)
                                    {
                                        PostStatusUpdate("LatencyTimer set to 1 for " + comPort + ".", Priority.System);
                                    }
                                    else
                                    {
                                        PostStatusUpdate(
                                            string.Format(
                                                "Failed to set LatencyTimer to 1 for {0}. Current value: {1}",
                                                comPort,
                                                verify == null ? "<missing>" : verify.ToString()),
                                            Priority.System);
                                    }

                                    return;
                                }
                            }
                        }
                    }
                }
            }
            catch (UnauthorizedAccessException)
            {
                PostStatusUpdate("Permission denied setting LatencyTimer for " + comPort + ". Run as Administrator.", Priority.System);
            }
            catch (Exception ex)
            {
                PostStatusUpdate("Failed to set LatencyTimer for " + comPort + ": " + ex.Message, Priority.System);
            }
        }

        /// <summary>
        /// Sets whether a scan is going on currently
        /// </summary>
        public bool IsScanning
        {
            get { return mIsScanning; }
            set
            {
                if (mIsScanning != value)
                {
                    mIsScanning = value;
                }
            }
        }
        
        #region Scan and Connect to devices

        /// <summary>
        /// Scans for device on connection.
        /// </summary>
        /// <param name="connection">The connection.</param>
        /// <param name="deviceTypeFilterStrings">The device type filter strings.</param>
        /// <param name="deviceList">The device list.</param>
        /// <param name="cancellationToken">The cancellation token.</param>
        /// <returns></returns>
        private IDevice ScanForDeviceOnConnection(string connection, string[] deviceTypeFilterStrings, List<IDevice> deviceList, CancellationToken cancellationToken)
        {
            // Device types are loaded on demand if none have been loaded yet.
            if (mDeviceTypes == null || mDeviceTypes.Count == 0)
                LoadSupportedDeviceTypes();

            // IsScanning is set for the whole type loop, which makes hot-plug events skip their
            // own scan in the meantime.
            IsScanning = true;

            IDevice device = null;

            foreach (var devType in mDeviceTypes)
            {  
                // check to see if the device type was filtered.
                var productType = devType.ScanSettings?.ProductType ?? devType.Product;

                // A type qualifies if there is no filter, the filter has "All", or it names the
                // type's scan product, product, or class name.
                if (deviceTypeFilterStrings == null || deviceTypeFilterStrings.Contains(ALL) || deviceTypeFilterStrings.Contains(productType) || deviceTypeFilterStrings.Contains(devType.Product) || deviceTypeFilterStrings.Contains(devType.GetType().Name))
                {
                    try
                    {
                        ScanSettings devScanSettings = null;
                        if (deviceList != null)
                        {
                            // search for the specified device type by name match the device type search name against the device name to which
                            // the scan settings are applied. 
                            deviceList[0].ToString();
                            // Scan settings are taken from the prepared device whose ToString
                            // matches this type. With no match, devScanSettings stays null and the
                            // access below throws, so the type is skipped through the catch.
                            var search = deviceList.FirstOrDefault(x => x.ToString() == devType.ToString());
                            devScanSettings = search?.ScanSettings;
                        }
                        else
                        {
                            // there weren't any device scan settings passed in, so just use the default for the device type
                            devScanSettings = devType.ScanSettings;
                        }

                        PostStatusUpdate("Scanning device type " + productType + " on " + connection, Priority.System);

                        // add this in so that we can receive progress updates and log
                        devScanSettings.CancellationToken = cancellationToken;
                        // Errors from the type are passed on as status updates only while its own
                        // create call is running.
                        devType.OnError += DevType_OnError;

                        // The first type that returns a device wins; the remaining types are not
                        // tried on this port.
                        device = devType.USDInternalCreateInstance(connection, devScanSettings);

                        devType.OnError -= DevType_OnError;

                        if (cancellationToken.IsCancellationRequested)
                            break;

                        if (device != null)
                            break;
                    }
                    catch (Exception ex)
                    {
                        devType.OnError -= DevType_OnError;
                        if (cancellationToken.IsCancellationRequested)
                            break;

                        PostStatusUpdate("Exception connecting to device on " + connection + ":\n" + ex.Message, Priority.System);
                        // A failed attempt closes the prototype if it was left open, so the next
                        // type can use the port.
                        if (devType != null && devType.IsOpen)
                            devType.Close();
                    }
                }
            }

            IsScanning = false;

            return device;
        }

        private void DevType_OnError(ErrorMessageEventArgs args)
        {
            PostStatusUpdate(args.Message ?? "", args.Priority);
        }

        #endregion Scan and Connect to devices

        #region Manage USD Devices

        /// <summary>
        /// Gets an instance of a Device that is plugged in.
        /// </summary>
        /// <param name="instanceIndex">Index of the instance.</param>
        /// <param name="deviceType">The device type to look for.  Must derive from Device.</param>
        /// <returns></returns>
        public IDevice GetDeviceOfType(int instanceIndex, Type deviceType)
        {
            IDevice result = null;
            foreach (var device in Devices)
            {
                // Subclasses of deviceType match as well; instanceIndex picks the nth match in
                // list order, and null means fewer matches exist.
                if (device.GetType() == deviceType || device.GetType().IsSubclassOf(deviceType))
                {
                    if (instanceIndex == 0)
                    {
                        result = device;
                        break;
                    }
                    else
                        instanceIndex--;
                }
            }
            return result;
        }

        /// <summary>
        /// Gets the list of all devices of the specified type.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="deviceType">The device type to look for.  Must derive from Device.</param>
        /// <returns></returns>
        public List<IDevice> GetDeviceListOfType<T>(Type deviceType)
        {
            var result = new List<IDevice>();

            lock (mDeviceListLock)
            {
                // The type argument T is not used; matching relies only on deviceType.
                result.AddRange(mDevices.Where(device => device.GetType() == deviceType || device.GetType().IsSubclassOf(deviceType)));
            }

            return result;
        }
        #endregion Manage USD Devices


        /// <summary>
        /// Shuts down all communication with the devices and frees up resources to loaded supported dlls, etc.
        /// </summary>
        public void Shutdown()
        {
            try
            {
                // The watcher is stopped first so no hot-plug event is handled during teardown.
                if (mEventWatcher != null)
                    mEventWatcher.Stop();

                foreach (var devType in mDeviceTypes)
                {
                    try
                    {
                        if (devType.IsOpen)
                            devType.Close();
                    }
                    catch (Exception ex)
                    {
                        PostStatusUpdate("Caught exception in Shutdown() :" + ex.Message, Priority.System);
                    }
                }

                Close();
                mDeviceTypes.Clear();

                lock (mDeviceListLock)
                {
                    mDevices.Clear();
                }
            }
            catch (Exception ex)
            {
                PostStatusUpdate("Caught exception in Shutdown() :" + ex.Message, Priority.System);
            }
        }

        /// <summary>
        /// Closes all communication with the USD devices.
        /// </summary>
        public void Close()
        {
            lock (mDeviceListLock)
            {
                // A copy is iterated because closing a device may raise OnClosed, which changes
                // mDevices.
                foreach (var dev in new List<IDevice>(mDevices))
                {
                    dev.Close();
                }
            }
        }

        /// <summary>
        /// Gets the available serial port names
        /// </summary>
        /// <returns></returns>
        public string[] GetPortNames()
        {            
            // Names are deduplicated and sorted without regard to case, so "com3" and "COM3" count
            // as one port.
            return ComPorts.GetActivePortNames()
                .Distinct(StringComparer.OrdinalIgnoreCase)
                .OrderBy(p => p, StringComparer.OrdinalIgnoreCase)
                .ToArray();            
        }

        /// <summary>
        /// Gets a list of supported device types.
        /// </summary>
        /// <returns></returns>
        public IDevice[] GetDeviceTypes()
        {
            if (mDeviceTypes == null || mDeviceTypes.Count == 0)
                LoadSupportedDeviceTypes();

            return mDeviceTypes.ToArray();
        }

        /// <summary>
        /// Gets the total number of devices in the discovered collection of devices mDevices.
        /// </summary>
        /// <value>
        /// The count.
        /// </value>
        public int Count => mDevices.Count;

        /// <summary>
        /// Returns the device number of a known device on a specified port
        /// </summary>
        /// <param name="connection"></param>
        /// <returns></returns>
        public int GetNumberDevicesOnBus(string connection)
        {
            // Compares connections exactly, with case, unlike GetPortNames.
            return mDevices.Where(d => d.Connection == connection).Count();
        }
    }
}
