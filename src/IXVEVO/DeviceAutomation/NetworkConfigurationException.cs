using System;
using System.Runtime.Serialization;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// The exception that is thrown when network configuration fails.
    /// </summary>
    [Serializable]
    public class NetworkConfigurationException : DeviceCommunicationException
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="NetworkConfigurationException"/> class.
        /// </summary>
        public NetworkConfigurationException() { }

        /// <summary>
        /// Initializes a new instance of the <see cref="NetworkConfigurationException"/> class
        /// with a specified error message.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        public NetworkConfigurationException(string message) : base(message) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="NetworkConfigurationException"/> class
        /// with a specified error message and a reference to the inner exception that is
        /// the cause of this exception.
        /// </summary>
        /// <param name="message">The error message that explains the reason for the exception.</param>
        /// <param name="innerException">The exception that is the cause of the current exception, or a null reference
        /// if no inner exception is specified.</param>
        public NetworkConfigurationException(string message, Exception innerException) : base(message, innerException) { }

        /// <summary>
        /// Initializes a new instance of the System.Exception class with serialized data.
        /// </summary>
        /// <param name="info">The object that holds the serialized object data.</param>
        /// <param name="context">The contextual information about the source or destination.</param>
        /// <exception cref="T:System.ArgumentNullException">The info parameter is null.</exception>
        /// <exception cref="T:System.Runtime.Serialization.SerializationException">The class name is null or System.Exception.HResult is zero (0).</exception>
        protected NetworkConfigurationException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }
}
