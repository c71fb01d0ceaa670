using System;
using System.Linq;
using System.Net;

namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// Jedi device service for Windjammer OXPd devices (OXD, OXDHE, OXPSE)
    /// </summary>
    public class JediWindjammerDevice : JediDevice
    {

        /// <summary>
        /// Gets the Windjammer control panel service.
        /// </summary>
        /// <value>The Windjammer control panel service.</value>
        public JediWindjammerControlPanel ControlPanel { get; }
        
        /// <summary>
        /// Initializes a new instance of the <see cref="JediWindjammerDevice"/> class.
        /// </summary>
        /// <param name="address">The device IP address or hostname as a <c>System.String</c>.</param>
        public JediWindjammerDevice(string address) : this(address, null)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="JediWindjammerDevice"/> class.
        /// </summary>
        /// <param name="address">The device IP address as a <c>System.Net.IPAddress</c>.</param>
        public JediWindjammerDevice(IPAddress address) : this(address, null)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="JediWindjammerDevice"/> class.
        /// </summary>
        /// <param name="address">The device IP address or hostname as a <c>System.String</c>.</param>
        /// <param name="adminPassword">The device administrator password.</param>
        /// <exception cref="System.ArgumentNullException">The <paramref name="address"/> and/or <paramref name="adminPassword"/> is <c>null</c>, empty, or whitespace.</exception>
        /// <exception cref="System.ArgumentOutOfRangeException">The <paramref name="adminPassword"/> is <c>null</c>, empty, or whitespace.</exception>
        /// <exception cref="System.Net.WebException">The device could not be found at the given address or it is using the wrong administrator password.</exception>
        public JediWindjammerDevice(string address, string adminPassword) : this(new DeviceConstructionParameterCollection(address, adminPassword))
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="JediWindjammerDevice"/> class.
        /// </summary>
        /// <param name="address">The device IP address as a <c>System.Net.IPAddress</c>.</param>
        /// <param name="adminPassword">The device administrator password.</param>
        /// <exception cref="System.ArgumentNullException">The <paramref name="address"/> and/or <paramref name="adminPassword"/> is <c>null</c>, empty, or whitespace.</exception>
        /// <exception cref="System.ArgumentOutOfRangeException">The <paramref name="adminPassword"/> is <c>null</c>, empty, or whitespace.</exception>
        /// <exception cref="System.Net.WebException">The device could not be found at the given address or it is using the wrong administrator password.</exception>
        public JediWindjammerDevice(IPAddress address, string adminPassword) : this(new DeviceConstructionParameterCollection(address, adminPassword))
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="JediWindjammerDevice"/> class.
        /// </summary>
        /// <param name="parameters">The parameters.</param>
        /// <exception cref="System.ArgumentNullException"><paramref name="parameters"/> is <c>null</c>.</exception>
        public JediWindjammerDevice(DeviceConstructionParameterCollection parameters) : base(parameters)
        {
            // The base constructor has already run by this point, so it receives a null collection
            // before this check can throw.
            if (parameters == null) throw new ArgumentNullException("parameters");

            var address = parameters.GetAddress();
            var adminPassword = parameters.GetAdminPassword();

            // A debug address is optional and only the first JediDebugAddressParameter counts. Any
            // others in the collection are ignored.
            var debugParameter = parameters.OfType<JediDebugAddressParameter>().FirstOrDefault();
            if (debugParameter != null)
            {
                var debugAddress = debugParameter.Address;
                // Only the RUI channel uses the debug address; the test service still uses the
                // main address.
                ControlPanel = new JediWindjammerControlPanel(address, debugAddress, adminPassword);
            }
            else
            {
                ControlPanel = new JediWindjammerControlPanel(address, adminPassword);
            }
        }


        /// <summary>
        /// Performs the server-side runtime task of decommitting resources.
        /// </summary>
        /// <param name="disposing">if set to <c>true</c> all server-side managed resources should be decommitted.</param>
        protected override void Dispose(bool disposing)
        {
            // The base class is disposed before the control panel, so the panel's services close
            // only after the base cleanup. An exception thrown by the base skips the panel
            // disposal.
            base.Dispose(disposing);
            if (disposing)
            {
                ((IDisposable)ControlPanel).Dispose();
            }
        }
    }
}
