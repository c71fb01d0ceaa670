using System;

namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// Security Level Enumerator.
    /// </summary>
    [Serializable]
    [Flags]
    public enum Levels
    {
        /// <summary>
        /// Authentication.
        /// </summary>
        Authentication = 1,
        /// <summary>
        /// Privacy.
        /// </summary>
        Privacy = 2,
        /// <summary>
        /// Reportable.
        /// </summary>
        Reportable = 4
    }
}
