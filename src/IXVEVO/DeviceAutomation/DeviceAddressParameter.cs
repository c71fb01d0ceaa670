using System.Net;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// The network address of the device to construct.
    /// </summary>
    public class DeviceAddressParameter : DeviceConstructionParameter
    {
        internal DeviceNetworkAddress Address { get; }

        /// <summary>
        /// Gets the parameter name.
        /// </summary>
        public override string Name => "Address";

        /// <summary>
        /// Gets the parameter value.
        /// </summary>
        public override object Value => Address;

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceAddressParameter" /> class.
        /// </summary>
        /// <param name="address">Address or host name of the device.</param>
        /// <exception cref="System.FormatException"><paramref name="address" /> is an invalid IP address.</exception>
        public DeviceAddressParameter(string address)
        {
            Address = new DeviceNetworkAddress(address);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceAddressParameter" /> class.
        /// </summary>
        /// <param name="address">Address of the device.</param>
        public DeviceAddressParameter(IPAddress address)
        {
            Address = new DeviceNetworkAddress(address);
        }
    }
}
