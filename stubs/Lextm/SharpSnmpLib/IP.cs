// Stand-in replacement for the SNMP library (only the members this project calls).
using System.Net;

namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// IpAddress (IPv4).
    /// </summary>
    public sealed class IP : SimpleData
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="IP"/> class.
        /// </summary>
        /// <param name="ip">Dotted IPv4 address.</param>
        public IP(string ip) : base(SnmpType.IPAddress, IPAddress.Parse(ip).GetAddressBytes()) { }

        internal IP(byte[] content) : base(SnmpType.IPAddress, content) { }

        /// <summary>
        /// Returns the dotted address.
        /// </summary>
        public override string ToString() => new IPAddress(Content).ToString();
    }
}
