using System;
using System.Net;

namespace IXVEVO.DeviceAutomation.Phoenix
{
    /// <summary>
    /// Provides a class to access a Magic Frame device.
    /// </summary>
    public class PhoenixMagicFrameDevice : PhoenixDevice
    {
        /// <summary>
        /// Gets an object used to interact with a Magic Frame device's control panel.
        /// </summary>
        /// <value>A <see cref="PhoenixMagicFrameControlPanel"/> object.</value>
        public PhoenixMagicFrameControlPanel ControlPanel { get; }

        /// <summary>
        /// Initializes a new instance of the <see cref="PhoenixMagicFrameDevice"/> type.
        /// </summary>
        /// <param name="address">The IP address of the device.</param>
        public PhoenixMagicFrameDevice(string address)
            : this(address, (string)null)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PhoenixMagicFrameDevice"/> type.
        /// </summary>
        /// <param name="address">The IP address of the device.</param>
        public PhoenixMagicFrameDevice(IPAddress address)
            : this(address, (string)null)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PhoenixMagicFrameDevice"/> type.
        /// </summary>
        /// <param name="address">The IP address of the device.</param>
        /// <param name="adminPassword">The administrator password of the device.</param>
        public PhoenixMagicFrameDevice(string address, string adminPassword)
            : this(new DeviceConstructionParameterCollection(address, adminPassword))
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PhoenixMagicFrameDevice"/> type.
        /// </summary>
        /// <param name="address">The IP address of the device.</param>
        /// <param name="adminPassword">The administrator password of the device.</param>
        public PhoenixMagicFrameDevice(IPAddress address, string adminPassword)
            : this(new DeviceConstructionParameterCollection(address, adminPassword))
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PhoenixMagicFrameDevice"/> type.
        /// </summary>
        /// <param name="parameters">The parameters to use when constructing the device object.</param>
        /// <exception cref="ArgumentNullException"><paramref name="parameters" /> is <c>null</c>.</exception>
        public PhoenixMagicFrameDevice(DeviceConstructionParameterCollection parameters)
            : base(parameters)
        {
            // The base constructor has already run with the same parameters before this check, so
            // a null reaches the base first.
            if (parameters == null)
            {
                throw new ArgumentNullException(nameof(parameters));
            }

            // The panel is created last, so it exists only when the base device was built without
            // an exception.
            var address = parameters.GetAddress();
            ControlPanel = new PhoenixMagicFrameControlPanel(address);
        }

        /// <summary>
        /// Releases the unmanaged resources used by the IXVEVO.DeviceAutomation.Phoenix.PhoenixMagicFrameDevice object.
        /// </summary>
        /// <param name="disposing">
        ///   <c>true</c> to release both managed and unmanaged resources; <c>false</c> to release only unmanaged resources.
        /// </param>
        protected override void Dispose(bool disposing)
        {
            // The base device is released before the control panel, so the panel service is
            // disposed only after the base cleanup has finished.
            base.Dispose(disposing);

            // Only an explicit dispose releases the panel, because the managed service must not be
            // touched during finalization.
            if (disposing)
            {
                ((IDisposable)ControlPanel).Dispose();
            }
        }
    }
}
