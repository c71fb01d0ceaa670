using System.Collections.Generic;
using System.Linq;

namespace IXVEVO.DeviceAutomation
{
    public sealed partial class Snmp
    {
        private sealed partial class SnmpOidValues
        {
            /// <summary>
            /// A request list: each OID with a Null value.
            /// </summary>
            public SnmpOidValues(IEnumerable<string> oids) : base(oids.Select(n => new SnmpOidValue(n))) { }
        }
    }
}
