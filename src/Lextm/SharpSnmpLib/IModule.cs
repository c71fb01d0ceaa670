using System.Collections.Generic;

namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// This interface represents a MIB module.
    /// </summary>
    public interface IModule
    {
        /// <summary>
        /// Name of this module.
        /// </summary>
        string Name { get; }

        /// <summary>
        /// Objects.
        /// </summary>
        /// <remarks>For internal use only.</remarks>
        IList<IEntity> Objects { get; }

        /// <summary>
        /// Entities.
        /// </summary>
        IList<IEntity> Entities { get; }

        /// <summary>
        /// Names of dependent modules.
        /// </summary>
        IList<string> Dependents { get; }
    }
}
