using System;
using System.Net;
using IXVEVO.DeviceAutomation.Jedi.Oxpd.UIConfiguration;
using System.Linq;


namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// JEDI based printer/MFP device which uses the Omni (seven-inch touch display) UI.
    /// </summary>
    public class JediOmniDevice : JediDevice
    {
        /// <summary>
        /// Gets the <see cref="JediOmniControlPanel"/> API for the device.
        /// </summary>
        public JediOmniControlPanel ControlPanel { get; }


        /// <summary>
        /// Initializes a new instance of the <see cref="JediOmniDevice"/> class.
        /// </summary>
        /// <param name="address">Address of the device.</param>
        /// <exception cref="FormatException">
        ///     <para><paramref name="address" /> is an invalid IP address.</para>
        /// </exception>
        public JediOmniDevice(string address) : this(address, null) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="JediOmniDevice"/> class.
        /// </summary>
        /// <param name="address">IP address of the device.</param>
        public JediOmniDevice(IPAddress address) : this(address, null) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="JediOmniDevice"/> class.
        /// </summary>
        /// <param name="address">Address of the device.</param>
        /// <param name="adminPassword">Device's administrator password.</param>
        /// <exception cref="FormatException">
        ///     <para><paramref name="address" /> is an invalid IP address.</para>
        /// </exception>
        public JediOmniDevice(string address, string adminPassword)
            : this(new DeviceConstructionParameterCollection(address, adminPassword)) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="JediOmniDevice"/> class.
        /// </summary>
        /// <param name="address">IP address of the device.</param>
        /// <param name="adminPassword">Device's administrator password.</param>
        public JediOmniDevice(IPAddress address, string adminPassword)
            : this(new DeviceConstructionParameterCollection(address, adminPassword)) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="JediOmniDevice"/> class.
        /// </summary>
        /// <param name="parameters">A collection of parameters to pass to the constructor.</param>
        /// <exception cref="ArgumentNullException">
        ///     <para><paramref name="parameters" /> is <see langword="null"/>.</para>
        /// </exception>
        /// <exception cref="ArgumentException">
        ///     <para>Parameters in <paramref name="parameters" /> could not be arranged to satisfy any of the constructors of this type.</para>
        /// </exception>
        /// <exception cref="FormatException">
        ///     <para>An <see cref="IPAddress"/> object in <paramref name="parameters" /> specifies an
        ///         invalid IP address.</para>
        /// </exception>
        public JediOmniDevice(DeviceConstructionParameterCollection parameters) : base(parameters)
        {
            // The base constructor has already run, so Snmp, web services and diagnostics exist
            // before the control panel is created.
            if (parameters == null) { throw new ArgumentNullException(nameof(parameters)); }

            // Read again from the same collection the base constructor used, so the panel targets
            // the same device and password.
            DeviceNetworkAddress address = parameters.GetAddress();
            string adminPassword = parameters.GetAdminPassword();

            // Only the first debug parameter is used; any further ones are ignored.
            JediDebugAddressParameter debugParam = parameters.OfType<JediDebugAddressParameter>().FirstOrDefault();
            // With no debug parameter, the control panel talks to the main address only.
            if (debugParam != null)
            {
                DeviceNetworkAddress debugAddress = debugParam.Address;
                ControlPanel = new JediOmniControlPanel(address, debugAddress, adminPassword);
            }
            else
            {
                ControlPanel = new JediOmniControlPanel(address, adminPassword);
            }
        }


        /// <summary>
        /// Base disposal runs first and releases diagnostics; the control panel follows.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);

            // When called with false, the control panel is left untouched.
            if (disposing)
            {
                ((IDisposable)ControlPanel).Dispose();
            }
        }
    }
}
