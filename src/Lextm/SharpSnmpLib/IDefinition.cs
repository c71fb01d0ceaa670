using System;
using System.Collections.Generic;

namespace Lextm.SharpSnmpLib
{
	/// <summary>
	/// This interface represents a SNMP MIB definition.
    /// </summary>
    [CLSCompliant(false)]
    public interface IDefinition : IEntity
    {
        /// <summary>
        /// Child definitions.
        /// </summary>
        IEnumerable<IDefinition> Children { get; }

        /// <summary>
        /// Parent definition.
        /// </summary>
        IDefinition ParentDefinition { get; }

        /// <summary>
        /// Gets child definition at <paramref name="index"/>.
        /// </summary>
        /// <param name="index">Index.</param>
        /// <returns>Child definition.</returns>
        IDefinition GetChildAt(uint index);

        /// <summary>
        /// Gets numerical form of this OID.
        /// </summary>
        /// <returns>numerical form of this OID.</returns>
        uint[] GetNumericalForm();

        /// <summary>
        /// Definition type of this instance.
        /// </summary>
        DefinitionType Type { get; }

        /// <summary>
        /// Entity instance.
        /// </summary>
        IEntity Entity { get; }
    }
}
