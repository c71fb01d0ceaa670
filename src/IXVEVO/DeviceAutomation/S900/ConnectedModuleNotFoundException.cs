/*
 * Exception for a connected-module lookup that found no match, with the standard constructor set
 * of its DeviceInvalidOperationException base.
 */
using System;
using System.Runtime.Serialization;

namespace IXVEVO.DeviceAutomation.S900
{
    [Serializable]
    public class ConnectedModuleNotFoundException : DeviceInvalidOperationException
    {
        public ConnectedModuleNotFoundException() { }
        public ConnectedModuleNotFoundException(string message) : base(message) { }
        public ConnectedModuleNotFoundException(string message, Exception innerException) : base(message, innerException) { }
        /// <summary>
        /// Rebuilds the exception during serialization-based deserialization.
        /// </summary>
        protected ConnectedModuleNotFoundException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }
}
