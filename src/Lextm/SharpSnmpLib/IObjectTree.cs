using System;
using System.Collections.Generic;

namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// This interface represents a SNMP MIB tree.
    /// </summary>
    [CLSCompliant(false)]
    public interface IObjectTree
    {
        /// <summary>
        /// Root definition.
        /// </summary>
        IDefinition Root { get; }

        /// <summary>
        /// Loaded modules.
        /// </summary>
        ICollection<string> LoadedModules { get; }

        /// <summary>
        /// Pending modules.
        /// </summary>
        ICollection<string> PendingModules { get; }

        /// <summary>
        /// Finds definition by module name and object name.
        /// </summary>
        /// <param name="moduleName">Module name.</param>
        /// <param name="name">Object name.</param>
        /// <returns>Definition.</returns>
        IDefinition Find(string moduleName, string name);

        /// <summary>
        /// Removes the module from object tree.
        /// </summary>
        /// <param name="moduleName">Module name.</param>
        void Remove(string moduleName);

        /// <summary>
        /// Imports the module.
        /// </summary>
        /// <param name="modules">Modules to import.</param>
        void Import(IEnumerable<IModule> modules);
        
        /// <summary>
        /// Refreshes the object tree to accommodate newly-added modules.
        /// </summary>
        void Refresh();

        /// <summary>
        /// Searchs the object tree.
        /// </summary>
        /// <param name="id">Numeric OID.</param>
        /// <returns>The search result.</returns>
        SearchResult Search(uint[] id);
    }
}
