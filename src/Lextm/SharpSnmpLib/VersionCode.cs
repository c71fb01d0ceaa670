using System;

namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// This enum defines the supported SNMP versions.
    /// </summary>
    [Serializable]
    public enum VersionCode
    {
        /// <summary>
        /// SNMP version 1.
        /// </summary>
        V1 = 0,

        /// <summary>
        /// SNMP version 2c.
        /// </summary>
        V2 = 1,

        /// <summary>
        /// SNMP version 2u.
        /// </summary>
        [Obsolete("This version of SNMP is obsolete and replaced by v3.")]
        V2U = 2,

        /// <summary>
        /// SNMP version 3.
        /// </summary>
        V3 = 3
    }
}
