/*
 * Builds the connected-module list from two SNMP walks, one for indexes and one for names, paired
 * by position. The collection is created lazily on first access, which triggers the first refresh.
 * It wraps the same list, so later RefreshModules calls show through it.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace IXVEVO.DeviceAutomation.S900
{
    internal sealed class ConnectedModuleManager
    {
        private const string _connectedModuleIndexesOid = "1.3.6.1.2.1.25.3.2.1.1";
        private const string _connectedModuleNamesOid = "1.3.6.1.2.1.25.3.2.1.3";

        private readonly Snmp _snmp;
        private readonly List<ConnectedModule> _modules = new List<ConnectedModule>();
        private readonly Lazy<ConnectedModuleCollection> _moduleCollection;

        public ConnectedModuleCollection ConnectedModules => _moduleCollection.Value;

        public ConnectedModuleManager(Snmp snmp)
        {
            _snmp = snmp;
            _moduleCollection = new Lazy<ConnectedModuleCollection>(CreateModuleCollection);
        }

        private ConnectedModuleCollection CreateModuleCollection()
        {
            RefreshModules();

            var result = new ConnectedModuleCollection(_modules);
            return result;
        }

        public void RefreshModules()
        {
            // Cleared first so a refresh replaces entries instead of appending duplicates.
            _modules.Clear();

            var indexes = _snmp.Walk(_connectedModuleIndexesOid);
            var names = _snmp.Walk(_connectedModuleNamesOid);
            // Zip stops at the shorter walk, so an extra index or name is dropped.
            _modules.AddRange(
                indexes.Zip(names, (i, n) => new ConnectedModule(i.ToType<int>(), n.Value.ToString())));
        }
    }
}
