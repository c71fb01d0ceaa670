using System;
using System.Runtime.Serialization;

namespace IXVEVO.DeviceAutomation.Phoenix
{
    /// <summary>
    /// The exception that is thrown when a Phoenix device operation is called when the device is in a state
    /// in which the operation would not normally occur.
    /// </summary>
    [Serializable()]
    public class PhoenixInvalidOperationException : DeviceInvalidOperationException
    {
        /// <summary> 
        /// Initializes a new instance of the PhoenixInvalidOperationException type class. 
        /// </summary>
        public PhoenixInvalidOperationException()
        {
        }

        /// <summary> 
        /// Initializes a new instance of the PhoenixInvalidOperationException type className using the specified exception message.
        /// </summary>
        /// <param name="message">The message that describes the error.</param> 
        public PhoenixInvalidOperationException(string message) : base(message)
        {
        }

        /// <summary> 
        /// Initializes a new instance of the PhoenixInvalidOperationException type using the specified exception message and inner exception.
        /// </summary>
        /// <param name="message">The message that describes the error.</param> 
        /// <param name="innerException">The exception thrown before this exception.</param>
        public PhoenixInvalidOperationException(string message, Exception innerException)
            : base(message, innerException)
        {
        }

        /// <summary> 
        /// Initializes a new instance of the PhoenixInvalidOperationException class using the specified 
        /// <see cref="SerializationInfo"/> and <see cref="StreamingContext"/>.
        /// </summary>
        /// <param name="info"><see cref="SerializationInfo"/> that holds the serialized object data about the exception being thrown.</param>
        /// <param name="context"><see cref="StreamingContext"/> that contains contextual information about the source or destination.</param>
        protected PhoenixInvalidOperationException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
