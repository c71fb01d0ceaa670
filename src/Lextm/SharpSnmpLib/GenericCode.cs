using System;

namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// Generic Code.
    /// </summary>
    [Serializable]
    public enum GenericCode
    {
        /// <summary>
        /// Cold Start.
        /// </summary>
        ColdStart = 0,
        /// <summary>
        /// Warm Start.
        /// </summary>
        WarmStart = 1,
        /// <summary>
        /// Link Down.
        /// </summary>
        LinkDown = 2,
        /// <summary>
        /// Link Up.
        /// </summary>
        LinkUp = 3,
        /// <summary>
        /// Authentication Failure.
        /// </summary>
        AuthenticationFailure = 4,
        /// <summary>
        /// EGP Neighbor Loss.
        /// </summary>
        EgpNeighborLoss = 5,
        /// <summary>
        /// Enterprise Specific.
        /// </summary>
        EnterpriseSpecific = 6
    }
}
