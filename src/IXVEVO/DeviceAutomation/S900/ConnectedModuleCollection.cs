/*
 * Read-only list of connected modules that looks up a module by name through StringMatcher. A miss
 * is reported as ConnectedModuleNotFoundException instead of InvalidOperationException.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

namespace IXVEVO.DeviceAutomation.S900
{
    public sealed class ConnectedModuleCollection : ReadOnlyCollection<ConnectedModule>
    {
        /// <summary>
        /// Null is rejected before the base constructor sees it.
        /// </summary>
        public ConnectedModuleCollection(IList<ConnectedModule> connectedModules)
            : base(connectedModules ?? throw new ArgumentNullException(nameof(connectedModules)))
        { }

        public ConnectedModule Find(string name)
        {
            if (name == null)
            {
                throw new ArgumentNullException(nameof(name));
            }

            try
            {
                // Returns the first module, in list order, whose name matches exactly; First
                // throws InvalidOperationException when none matches.
                return this.First(n => StringMatcher.IsMatch(name, n.Name, StringMatch.Exact, true));
            }
            catch (InvalidOperationException)
            {
                throw new ConnectedModuleNotFoundException($"Could not find connected module '{name}'.");
            }
        }

        /// <summary>
        /// Same lookup as Find(name) but with the caller's match mode, so with a looser mode
        /// several modules can match and the earliest wins.
        /// </summary>
        public ConnectedModule Find(string name, StringMatch match)
        {
            if (name == null)
            {
                throw new ArgumentNullException(nameof(name));
            }

            try
            {
                return this.First(n => StringMatcher.IsMatch(name, n.Name, match, true));
            }
            catch (InvalidOperationException)
            {
                throw new ConnectedModuleNotFoundException($"Could not find connected module '{name}'.");
            }
        }
    }
}
