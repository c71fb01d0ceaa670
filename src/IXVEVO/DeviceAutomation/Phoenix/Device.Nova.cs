using System;
using System.Net;

namespace IXVEVO.DeviceAutomation.Phoenix
{
    /// <summary>
    /// Provides a class to access a Nova device.
    /// </summary>
    public class PhoenixNovaDevice : PhoenixDevice
    {
        /// <summary>
        /// Gets an object used to interact with a Nova device's control panel.
        /// </summary>
        /// <value>A <see cref="PhoenixNovaControlPanel"/> object.</value>
        public PhoenixNovaControlPanel ControlPanel { get; }

        /// <summary>
        /// Initializes a new instance of the <see cref="PhoenixNovaDevice"/> type.
        /// </summary>
        /// <param name="address">The IP address of the device.</param>
        public PhoenixNovaDevice(string address)
            : this(address, (string)null)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PhoenixNovaDevice"/> type.
        /// </summary>
        /// <param name="address">The IP address of the device.</param>
        public PhoenixNovaDevice(IPAddress address)
            : this(address, (string)null)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PhoenixNovaDevice"/> type.
        /// </summary>
        /// <param name="address">The IP address of the device.</param>
        /// <param name="adminPassword">The administrator password of the device.</param>
        public PhoenixNovaDevice(string address, string adminPassword)
            : this(new DeviceConstructionParameterCollection(address, adminPassword))
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PhoenixNovaDevice"/> type.
        /// </summary>
        /// <param name="address">The IP address of the device.</param>
        /// <param name="adminPassword">The administrator password of the device.</param>
        public PhoenixNovaDevice(IPAddress address, string adminPassword)
            : this(new DeviceConstructionParameterCollection(address, adminPassword))
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PhoenixNovaDevice"/> type.
        /// </summary>
        /// <param name="parameters">The parameters to use when constructing the device object.</param>
        /// <exception cref="ArgumentNullException"><paramref name="parameters" /> is <c>null</c>.</exception>
        public PhoenixNovaDevice(DeviceConstructionParameterCollection parameters)
            : base(parameters)
        {
            // The base constructor has already run with the same parameters before this check, so
            // a null reaches the base first.
            if (parameters == null)
            {
                throw new ArgumentNullException(nameof(parameters));
            }

            // The panel shares the device's network address, so both talk to the same printer.
            var address = parameters.GetAddress();
            ControlPanel = new PhoenixNovaControlPanel(address);
        }

        /// <summary>
        /// Releases the unmanaged resources used by the IXVEVO.DeviceAutomation.Phoenix.PhoenixNovaDevice object.
        /// </summary>
        /// <param name="disposing">
        ///   <c>true</c> to release both managed and unmanaged resources; <c>false</c> to release only unmanaged resources.
        /// </param>
        protected override void Dispose(bool disposing)
        {
            // The base device is released first, and then the control panel service.
            base.Dispose(disposing);

            // The panel is released only when disposing is true, because finalization must not
            // touch other managed objects.
            if (disposing)
            {
                ((IDisposable)ControlPanel).Dispose();
            }
        }
    }
}
