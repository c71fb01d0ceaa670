using System;
using System.Runtime.Serialization;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// The exception that is thrown when a device refuses the given credentials.
    /// </summary>
    [Serializable]
    public class DeviceSecurityException : Exception
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceSecurityException"/> class.
        /// </summary>
        public DeviceSecurityException() { }

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceSecurityException"/> class
        /// with a specified error message.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        public DeviceSecurityException(string message) : base(message) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceSecurityException"/> class
        /// with a specified error message and a reference to the inner exception that is
        /// the cause of this exception.
        /// </summary>
        /// <param name="message">The error message that explains the reason for the exception.</param>
        /// <param name="innerException">The exception that is the cause of the current exception, or a null reference
        /// if no inner exception is specified.</param>
        public DeviceSecurityException(string message, Exception innerException) : base(message, innerException) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceSecurityException"/> class with serialized data.
        /// </summary>
        /// <param name="info">The object that holds the serialized object data.</param>
        /// <param name="context">The contextual information about the source or destination.</param>
        protected DeviceSecurityException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }
}
