/*
 * Marker exception with no members of its own. It adds nothing beyond its
 * WindjammerInvalidOperationException base, so callers can catch it on its own while handlers for
 * the base still catch it.
 */
#pragma warning disable 1591 // Missing XML comment for publicly visible type or member

using System;
using System.Runtime.Serialization;
using System.Security.Permissions;


namespace IXVEVO.DeviceAutomation.Jedi
{
    [Serializable]
    public class ControlNotFoundException : WindjammerInvalidOperationException
    {
        #region Constructors

        public ControlNotFoundException()
        {
        }

        public ControlNotFoundException(string message)
            : base(message)
        {
        }

        public ControlNotFoundException(string message, Exception innerException)
            : base(message, innerException)
        {
        }

        /// <summary>
        /// Deserialization constructor that [Serializable] exceptions need. It hands the state to
        /// the base so instances can be serialized and restored.
        /// </summary>
        protected ControlNotFoundException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        #endregion
    }
}

#pragma warning restore 1591
