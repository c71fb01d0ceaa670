using System.Net;


namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// Debug IP address of a Jedi device.
    /// </summary>
    public class JediDebugAddressParameter : DeviceConstructionParameter
    {
        /// <summary>
        /// The four-line and Omni device constructors pass this to their control panel. There it
        /// reaches only the user interaction service; the test service keeps the main address.
        /// </summary>
        internal DeviceNetworkAddress Address { get; }


        /// <summary>
        /// Gets the parameter name.
        /// </summary>
        public override string Name => "JediDebugAddress";


        /// <summary>
        /// Gets the parameter value.
        /// </summary>
        public override object Value => Address;


        /// <summary>
        /// Initializes a new instance of the <see cref="JediDebugAddressParameter" /> class.
        /// </summary>
        /// <param name="address">Address of the device or hostname of the device.</param>
        /// <exception cref="FormatException">
        ///     <para><paramref name="address" /> is an invalid IP address.</para>
        /// </exception>
        public JediDebugAddressParameter(string address)
        {
            // A malformed string fails here with FormatException, at construction rather than on
            // first use.
            Address = new DeviceNetworkAddress(address);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="JediDebugAddressParameter" /> class.
        /// </summary>
        /// <param name="address">Address of the device.</param>
        public JediDebugAddressParameter(IPAddress address)
        {
            Address = new DeviceNetworkAddress(address);
        }
    }
}
