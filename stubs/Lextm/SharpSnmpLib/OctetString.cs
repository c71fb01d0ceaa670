// Stand-in replacement for the SNMP library (only the members this project calls).
using System;
using System.Text;

namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// OCTET STRING. Text is UTF-8.
    /// </summary>
    public sealed class OctetString : SimpleData
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="OctetString"/> class.
        /// </summary>
        /// <param name="content">Text.</param>
        public OctetString(string content)
            : base(SnmpType.OctetString, Encoding.UTF8.GetBytes(content ?? throw new ArgumentNullException(nameof(content)))) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="OctetString"/> class.
        /// </summary>
        /// <param name="raw">Raw octets.</param>
        public OctetString(byte[] raw)
            : base(SnmpType.OctetString, (byte[])(raw ?? throw new ArgumentNullException(nameof(raw))).Clone()) { }

        /// <summary>
        /// Returns a copy of the raw octets.
        /// </summary>
        public byte[] GetRaw() => (byte[])Content.Clone();

        /// <summary>
        /// Returns the octets as text.
        /// </summary>
        public override string ToString() => Encoding.UTF8.GetString(Content);
    }
}
