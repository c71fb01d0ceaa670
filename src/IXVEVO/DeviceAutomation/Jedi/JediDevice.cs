using System;
using System.Diagnostics;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using IXVEVO.DeviceAutomation.Jedi.Oxpd.UIConfiguration;


namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// JEDI based printer/MFP device.
    /// </summary>
    [DebuggerDisplay("Address = {Address}")]
    public class JediDevice : IDevice, IDisposable
    {
        /// <summary>
        /// Gets the network address (IP or hostname) of the device.
        /// </summary>
        public string Address { get; }

        /// <summary>
        /// Gets the device's administrator password.
        /// </summary>
        public string AdminPassword { get; }

        /// <summary>
        /// Gets the device's firmware type.
        /// </summary>
        /// <returns>
        /// Always returns "Jedi".
        /// </returns>
        public string FirmwareType => "Jedi";

        /// <summary>
        /// Gets the <see cref="Snmp"/> API for the device.
        /// </summary>
        public Snmp Snmp { get; }

        /// <summary>
        /// Gets the <see cref="JediWebServices"/> API for the device.
        /// </summary>
        public JediWebServices WebServices { get; }

        /// <summary>
        /// Gets the <see cref="JediPowerManager"/> API for the device.
        /// </summary>
        public JediPowerManager PowerManagement { get; }

        /// <summary>
        /// Gets the <see cref="JediSystemTest"/> API for the device.
        /// </summary>
        public JediSystemTest SystemTest { get; }

        /// <summary>
        /// Gets the <see cref="JediDiagnostics"/> API for the device.
        /// </summary>
        public JediDiagnostics Diagnostics { get; }


        /// <summary>
        /// Initializes a new instance of the <see cref="JediDevice"/> class.
        /// </summary>
        /// <param name="address">Address of the device.</param>
        /// <exception cref="FormatException">
        ///     <para><paramref name="address" /> is an invalid IP address.</para>
        /// </exception>
        public JediDevice(string address) : this(address, null) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="JediDevice"/> class.
        /// </summary>
        /// <param name="address">IP address of the device.</param>
        public JediDevice(IPAddress address) : this(address, null) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="JediDevice"/> class.
        /// </summary>
        /// <param name="address">Address of the device.</param>
        /// <param name="adminPassword">Device's administrator password.</param>
        /// <exception cref="FormatException">
        ///     <para><paramref name="address" /> is an invalid IP address.</para>
        /// </exception>
        public JediDevice(string address, string adminPassword)
            : this(new DeviceConstructionParameterCollection(address, adminPassword)) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="JediDevice"/> class.
        /// </summary>
        /// <param name="address">IP address of the device.</param>
        /// <param name="adminPassword">Device's administrator password.</param>
        public JediDevice(IPAddress address, string adminPassword)
            : this(new DeviceConstructionParameterCollection(address, adminPassword)) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="JediDevice"/> class.
        /// </summary>
        /// <param name="parameters">A collection of parameters to pass to the constructor.</param>
        /// <exception cref="ArgumentNullException">
        ///     <para><paramref name="parameters" /> cannot be <see langword="null"/>.</para>
        /// </exception>
        /// <exception cref="ArgumentException">
        ///     <para>Parameters in <paramref name="parameters" /> could not be arranged to satisfy any of the constructors of this type.</para>
        /// </exception>
        /// <exception cref="FormatException">
        ///     <para>An <see cref="IPAddress"/> object in <paramref name="parameters" /> specifies an
        ///         invalid IP address.</para>
        /// </exception>
        public JediDevice(DeviceConstructionParameterCollection parameters)
        {
            // Null is rejected before any service object is created.
            if (parameters == null) { throw new ArgumentNullException(nameof(parameters)); }

            // The address and password come from the collection. Derived device constructors read
            // them again from the same collection, so both target one device.
            DeviceNetworkAddress address = parameters.GetAddress();
            string adminPassword = parameters.GetAdminPassword();

            // Only the string form is exposed. The services below receive the DeviceNetworkAddress
            // object itself.
            Address = address.StringAddress;
            // May be null, as the single-address constructors pass null. It is handed on unchanged
            // to the services.
            AdminPassword = adminPassword;

            // Snmp and WebServices must exist before PowerManagement, which is built from both.
            Snmp = new Snmp(address);
            WebServices = new JediWebServices(address, adminPassword);
            // Shares the same Snmp and WebServices instances rather than opening its own.
            PowerManagement = new JediPowerManager(WebServices, Snmp);
            SystemTest = new JediSystemTest(address, adminPassword);
            // The only member released by Dispose below.
            Diagnostics = new JediDiagnostics(address, adminPassword);
        }


        /// <summary>
        /// Gets device hardware/firmware information.
        /// </summary>
        /// <returns>
        /// Device information.
        /// </returns>
        public JediDeviceInfo GetDeviceInfo()
        {
            // Each call runs fresh SNMP queries; nothing is cached between calls.
            JediDeviceInfo info = JediDeviceInfo.Retrieve(Snmp);
            return info;
        }

        /// <summary>
        /// The interface caller gets the same fresh JediDeviceInfo, typed as IDeviceInfo.
        /// </summary>
        IDeviceInfo IDevice.GetDeviceInfo() => GetDeviceInfo();

        /// <summary>
        /// Gets status information for the device.
        /// </summary>
        /// <returns>
        /// Device status object.
        /// </returns>
        public DeviceStatus GetDeviceStatus()
        {
            // Queried over SNMP on every call; no cached status is kept.
            DeviceStatus status = DeviceSnmp.GetDeviceStatus(Snmp);
            return status;
        }

        /// <summary>
        /// Gets the device's printer status.
        /// </summary>
        /// <returns>
        /// <see cref="PrinterStatus"/> containing status information for the device.
        /// </returns>
        public PrinterStatus GetPrinterStatus()
        {
            PrinterStatus status = DeviceSnmp.GetPrinterStatus(Snmp);
            return status;
        }

        /// <summary>
        /// Releases all resources used by this <see cref="JediDevice" />.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            // Standard dispose pattern: stops a finalizer declared in a derived type from running
            // after an explicit Dispose.
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Releases the unmanaged resources used by this <see cref="JediDevice" /> and optionally
        /// releases the managed resources.
        /// </summary>
        /// <param name="disposing">
        ///     <see langword="true"/> to release both managed and unmanaged resources; <see langword="false"/> to release
        ///     only unmanaged resources.
        /// </param>
        protected virtual void Dispose(bool disposing)
        {
            // Managed objects are touched only when disposing is true; a finalizer call (false)
            // releases nothing here. Derived devices call this first and then release their
            // control panel.
            if (disposing)
            {
                ((IDisposable)Diagnostics).Dispose();
            }
        }
    }
}
