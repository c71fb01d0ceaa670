using System.Collections.Generic;

namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// PDU.
    /// </summary>
    public interface ISnmpPdu : ISnmpData
    {
        /// <summary>
        /// RequestId.
        /// </summary>
        Integer32 RequestId { get; }

        /// <summary>
        /// Error status.
        /// </summary>
        Integer32 ErrorStatus { get; }

        /// <summary>
        /// Error index.
        /// </summary>
        Integer32 ErrorIndex { get; }

        /// <summary>
        /// <see cref="Variable"/> collection.
        /// </summary>
        IList<Variable> Variables { get; }
    }
}
