using System;
using System.Net;

namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Represents a standard Sirius device.
    /// </summary>
    [System.Diagnostics.DebuggerDisplay("Address = {Address}")]
    public class SiriusDevice : IDevice, IDisposable
    {
        /// <summary>
        /// Gets the device address.
        /// </summary>
        /// <value>
        /// A <see cref="System.String" /> representing the device IP address.</value>
        public string Address { get; }

        /// <summary>
        /// Gets the device administrator password.
        /// </summary>
        /// <value>
        /// A <see cref="System.String" /> representing the device administrator password.</value>
        public string AdminPassword { get; }

        /// <summary>
        /// Gets the device firmware type.
        /// </summary>
        public string FirmwareType => "Sirius";

        /// <summary>
        /// Gets the device SNMP data.
        /// </summary>
       
        public Snmp Snmp { get; }

        /// <summary>
        /// The power manager is given this device's Snmp instance rather than its own, so both use
        /// the same SNMP settings.
        /// </summary>
        public SiriusPowerManager PowerManagement { get; }
        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusDevice" /> class.
        /// </summary>
        /// <param name="address">The device IP address.</param>
        public SiriusDevice(string address)
            : this(address, null) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusDevice" /> class.
        /// </summary>
        /// <param name="address">The device IP address.</param>
        public SiriusDevice(IPAddress address)
            : this(address, null) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusDevice" /> class.
        /// </summary>
        /// <param name="address">The device IP address.</param>
        /// <param name="adminPassword">The admin password.</param>
        public SiriusDevice(string address, string adminPassword)
            : this(new DeviceConstructionParameterCollection(address, adminPassword)) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusDevice" /> class.
        /// </summary>
        /// <param name="address">The device IP address.</param>
        /// <param name="adminPassword">The admin password.</param>
        public SiriusDevice(IPAddress address, string adminPassword)
            : this(new DeviceConstructionParameterCollection(address, adminPassword)) 
        { 
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusDevice" /> class.
        /// </summary>
        /// <param name="parameters">Device construction parameters.</param>
        public SiriusDevice(DeviceConstructionParameterCollection parameters)
        {
            // A null collection is rejected before any address or password is read.
            if (parameters == null)
            {
                throw new ArgumentNullException(nameof(parameters));
            }

            var address = parameters.GetAddress();
            var password = parameters.GetAdminPassword();

            this.Address = address.StringAddress;
            // The constructors that take only an address pass null here, so AdminPassword may be
            // null.
            this.AdminPassword = password;

            this.Snmp = new Snmp(address, true);

            this.PowerManagement = new SiriusPowerManager(address, password, this.Snmp);
        }

        /// <summary>
        /// Gets device information.
        /// </summary>
        /// <returns>Device information.</returns>
        public SiriusDeviceInfo GetDeviceInfo()
        {
            var deviceInfo = SiriusDeviceInfo.Retrieve(this.Snmp);
            return deviceInfo;
        }

        /// <summary>
        /// This is an explicit implementation of the interface. IDevice callers get the same result
        /// as the public GetDeviceInfo, which returns the concrete SiriusDeviceInfo type.
        /// </summary>
        IDeviceInfo IDevice.GetDeviceInfo()
        {
            var deviceInfo = GetDeviceInfo();
            return deviceInfo;
        }

        /// <summary>
        /// Gets the device status.
        /// </summary>
        /// <returns>Device status.</returns>
        public DeviceStatus GetDeviceStatus()
        {
            var status = DeviceSnmp.GetDeviceStatus(Snmp);
            return status;
        }

		public PrinterStatus GetPrinterStatus()
		{
			var status = DeviceSnmp.GetPrinterStatus(Snmp);
			return status;
		}

        /// <summary>
        /// Releases resources used by the device.
        /// </summary>
        public void Dispose()
        {
            // Follows the standard dispose pattern. Dispose(bool) releases nothing at this level;
            // subclasses override it to free their own resources.
            Dispose(true);
            // Finalization is skipped once Dispose has run, so the cleanup is not repeated by the
            // finalizer.
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Releases resources used by the device.
        /// </summary>
        /// <param name="disposing">True when called from <see cref="Dispose()" />.</param>
        protected virtual void Dispose(bool disposing)
        {
        }
    }
}
