using System.IO;

namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// ISnmpData.
    /// </summary>
    public interface ISnmpData
    {
        /// <summary>
        /// Snmp Data Type.
        /// </summary>
        SnmpType TypeCode { get; }

        /// <summary>
        /// Append bytes to a <see cref="System.IO.Stream"/>.
        /// </summary>
        /// <param name="stream"><see cref="System.IO.Stream"/>.</param>
        void AppendBytesTo(Stream stream);

        /// <summary>
        /// String representation of this instance.
        /// </summary>
        /// <returns>String.</returns>
        string ToString();
    }
}
