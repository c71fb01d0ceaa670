using System;
using System.Net;

namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Represents a Sirius v3 UI device.
    /// </summary>
    public class SiriusUIv3Device : SiriusDevice
    {
        /// <summary>
        /// Gets the control panel for the device.
        /// </summary>
        public SiriusUIv3ControlPanel ControlPanel { get; }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusUIv3Device"/> class.
        /// </summary>
        /// <param name="address">The address of the device.</param>
        public SiriusUIv3Device(string address) : this(address, null) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusUIv3Device"/> class.
        /// </summary>
        /// <param name="address">The address of the device.</param>
        public SiriusUIv3Device(IPAddress address) : this(address, null) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusUIv3Device"/> class.
        /// </summary>
        /// <param name="address">The address of the device.</param>
        /// <param name="adminPassword">The administrator password for the device.</param>
        public SiriusUIv3Device(string address, string adminPassword) : this(new DeviceConstructionParameterCollection(address, adminPassword)){ }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusUIv3Device"/> class.
        /// </summary>
        /// <param name="address">The address of the device.</param>
        /// <param name="adminPassword">The administrator password for the device.</param>
        public SiriusUIv3Device(IPAddress address, string adminPassword): this(new DeviceConstructionParameterCollection(address, adminPassword)) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusUIv3Device"/> class.
        /// </summary>
        /// <param name="parameters">The parameters used to connect to the device.</param>
        public SiriusUIv3Device(DeviceConstructionParameterCollection parameters) : base(parameters)
        {
            if (parameters == null)
            {
                throw new ArgumentNullException(nameof(parameters));
            }
            var networkAddress = parameters.GetAddress();
            var adminPassword = parameters.GetAdminPassword();
            ControlPanel = new SiriusUIv3ControlPanel(networkAddress, adminPassword);
        }
    }
}
