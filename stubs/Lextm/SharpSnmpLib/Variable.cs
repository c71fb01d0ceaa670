// Stand-in replacement for the SNMP library (only the members this project calls).
using System;

namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// Variable binding: an OID and its value.
    /// </summary>
    public sealed class Variable
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="Variable"/> class.
        /// </summary>
        /// <param name="id">OID.</param>
        /// <param name="data">Value.</param>
        public Variable(ObjectIdentifier id, ISnmpData data)
        {
            Id = id ?? throw new ArgumentNullException(nameof(id));
            Data = data ?? throw new ArgumentNullException(nameof(data));
        }

        /// <summary>
        /// OID.
        /// </summary>
        public ObjectIdentifier Id { get; }

        /// <summary>
        /// Value.
        /// </summary>
        public ISnmpData Data { get; }
    }
}
