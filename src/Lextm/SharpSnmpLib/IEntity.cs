using System;
using System.Collections.Generic;

namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// This interface represents a SNMP MIB definition.
    /// </summary>
    [CLSCompliant(false)]
    public interface IEntity : IConstruct
    {
        /// <summary>
        /// Parent of this instance.
        /// </summary>
        string Parent { get; set; }

        /// <summary>
        /// OID value.
        /// </summary>
        [CLSCompliant(false)]
        uint Value { get; set; }

        /// <summary>
        /// Parent module of this instance.
        /// </summary>
        string ParentModule { get; set; }

        /// <summary>
        /// Validates whether this instance is valid.
        /// </summary>
        /// <param name="knownConstructs">Known constructs.</param>
        /// <param name="fileName">Path to file.</param>
        /// <returns>true if valid; otherwise, false.</returns>
        bool Validate(List<IConstruct> knownConstructs, string fileName);
    }
}
