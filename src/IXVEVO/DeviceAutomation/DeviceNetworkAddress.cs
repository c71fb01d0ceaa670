using System;
using System.Linq;
using System.Net;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// The network address of a device: an IP address or a host name.
    /// </summary>
    public sealed class DeviceNetworkAddress
    {
        /// <summary>
        /// Gets the address as given: the IP address text or the host name.
        /// </summary>
        public string StringAddress { get; }

        /// <summary>
        /// Gets the IP address, or <c>null</c> when the address is a host name; callers that need
        /// an IP address then look the name up themselves.
        /// </summary>
        public IPAddress IPAddress { get; }

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceNetworkAddress"/> class.
        /// </summary>
        /// <param name="address">The IP address or host name of the device.</param>
        /// <exception cref="ArgumentNullException"><paramref name="address"/> is <c>null</c> or empty.</exception>
        /// <exception cref="FormatException"><paramref name="address"/> is an invalid IP address.</exception>
        public DeviceNetworkAddress(string address)
        {
            if (string.IsNullOrEmpty(address))
                throw new ArgumentNullException(nameof(address));

            // Text of only digits and dots, or with a colon (IPv6), is taken as an IP address, so
            // "10.0.0.300" throws FormatException instead of being looked up as a host name.
            if (address.All(n => char.IsDigit(n) || n == '.') || address.Contains(':'))
                IPAddress = IPAddress.Parse(address);

            StringAddress = address;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceNetworkAddress"/> class.
        /// </summary>
        /// <param name="address">The IP address of the device.</param>
        /// <exception cref="ArgumentNullException"><paramref name="address"/> is <c>null</c>.</exception>
        public DeviceNetworkAddress(IPAddress address)
        {
            IPAddress = address ?? throw new ArgumentNullException(nameof(address));
            StringAddress = address.ToString();
        }

        /// <inheritdoc />
        public override string ToString()
        {
            return StringAddress;
        }
    }
}
