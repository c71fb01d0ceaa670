using System;
using System.Net;

namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Represents a Sirius v2 UI device.
    /// </summary>
    public class SiriusUIv2Device : SiriusDevice
    {
        /// <summary>
        /// Gets the control panel for the device.
        /// </summary>
        public SiriusUIv2ControlPanel ControlPanel { get; }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusUIv2Device"/> class.
        /// </summary>
        /// <param name="address">The address of the device.</param>
        public SiriusUIv2Device(string address) : this(address, null) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusUIv2Device"/> class.
        /// </summary>
        /// <param name="address">The address of the device.</param>
        public SiriusUIv2Device(IPAddress address) : this(address, null) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusUIv2Device"/> class.
        /// </summary>
        /// <param name="address">The address of the device.</param>
        /// <param name="adminPassword">The administrator password for the device.</param>
        public SiriusUIv2Device(string address, string adminPassword) : this(new DeviceConstructionParameterCollection(address, adminPassword)) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusUIv2Device"/> class.
        /// </summary>
        /// <param name="address">The address of the device.</param>
        /// <param name="adminPassword">The administrator password for the device.</param>
        public SiriusUIv2Device(IPAddress address, string adminPassword) : this(new DeviceConstructionParameterCollection(address, adminPassword)) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusUIv2Device"/> class.
        /// </summary>
        /// <param name="parameters">The parameters used to connect to the device.</param>
        public SiriusUIv2Device(DeviceConstructionParameterCollection parameters) : base(parameters)
        {
            // This check runs after the base constructor has already received the parameters, so
            // it cannot stop the base from seeing a null.
            if (parameters == null)
            {
                throw new ArgumentNullException(nameof(parameters));
            }
            // The control panel is built from the same address and password that the base device
            // receives.
            var networkAddress = parameters.GetAddress();
            var adminPassword = parameters.GetAdminPassword();
            // A null address from the parameters makes the control panel constructor throw
            // ArgumentNullException.
            ControlPanel = new SiriusUIv2ControlPanel(networkAddress, adminPassword);
        }
    }
}
