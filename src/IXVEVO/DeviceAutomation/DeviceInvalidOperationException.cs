using System;
using System.Runtime.Serialization;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// The exception that is thrown when a device rejects or cannot perform an operation.
    /// </summary>
    [Serializable]
    public class DeviceInvalidOperationException : Exception
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceInvalidOperationException"/> class.
        /// </summary>
        public DeviceInvalidOperationException() { }

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceInvalidOperationException"/> class
        /// with a specified error message.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        public DeviceInvalidOperationException(string message) : base(message) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceInvalidOperationException"/> class
        /// with a specified error message and a reference to the inner exception that is
        /// the cause of this exception.
        /// </summary>
        /// <param name="message">The error message that explains the reason for the exception.</param>
        /// <param name="innerException">The exception that is the cause of the current exception, or a null reference
        /// if no inner exception is specified.</param>
        public DeviceInvalidOperationException(string message, Exception innerException) : base(message, innerException) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceInvalidOperationException"/> class with serialized data.
        /// </summary>
        /// <param name="info">The object that holds the serialized object data.</param>
        /// <param name="context">The contextual information about the source or destination.</param>
        protected DeviceInvalidOperationException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }
}
