using System;
using System.Net;

namespace IXVEVO.DeviceAutomation.Phoenix
{
    /// <summary>
    /// Provides a class to access a Two Line (2LCP) device.
    /// </summary>
    public class PhoenixTwoLineDevice : PhoenixDevice
    {
        /// <summary>
        /// Gets an object used to interact with a Two Line device's control panel.
        /// </summary>
        /// <value>A <see cref="PhoenixTwoLineControlPanel"/> object.</value>
        public PhoenixTwoLineControlPanel ControlPanel { get; }

        /// <summary>
        /// Initializes a new instance of the <see cref="PhoenixTwoLineDevice"/> type.
        /// </summary>
        /// <param name="address">The IP address of the device.</param>
        public PhoenixTwoLineDevice(string address)
            : this(address, (string)null)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PhoenixTwoLineDevice"/> type.
        /// </summary>
        /// <param name="address">The IP address of the device.</param>
        public PhoenixTwoLineDevice(IPAddress address)
            : this(address, (string)null)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PhoenixTwoLineDevice"/> type.
        /// </summary>
        /// <param name="address">The IP address of the device.</param>
        /// <param name="adminPassword">The administrator password of the device.</param>
        public PhoenixTwoLineDevice(string address, string adminPassword)
            : this(new DeviceConstructionParameterCollection(address, adminPassword))
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PhoenixTwoLineDevice"/> type.
        /// </summary>
        /// <param name="address">The IP address of the device.</param>
        /// <param name="adminPassword">The administrator password of the device.</param>
        public PhoenixTwoLineDevice(IPAddress address, string adminPassword)
            : this(new DeviceConstructionParameterCollection(address, adminPassword))
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PhoenixTwoLineDevice"/> type.
        /// </summary>
        /// <param name="parameters">The parameters to use when constructing the device object.</param>
        /// <exception cref="ArgumentNullException"><paramref name="parameters" /> is <c>null</c>.</exception>
        public PhoenixTwoLineDevice(DeviceConstructionParameterCollection parameters)
            : base(parameters)
        {
            // The base constructor has already received these parameters before this null check
            // runs.
            if (parameters == null)
            {
                throw new ArgumentNullException(nameof(parameters));
            }

            // The control panel is bound to the same address as the device.
            var address = parameters.GetAddress();
            ControlPanel = new PhoenixTwoLineControlPanel(address);
        }

        /// <summary>
        /// Releases the unmanaged resources used by the IXVEVO.DeviceAutomation.Phoenix.PhoenixTwoLineDevice object.
        /// </summary>
        /// <param name="disposing">
        ///   <c>true</c> to release both managed and unmanaged resources; <c>false</c> to release only unmanaged resources.
        /// </param>
        protected override void Dispose(bool disposing)
        {
            // The base device is released before the two-line panel service.
            base.Dispose(disposing);

            // The panel is disposed only on an explicit dispose, and never from a finalizer.
            if (disposing)
            {
                ((IDisposable)ControlPanel).Dispose();
            }
        }
    }
}
