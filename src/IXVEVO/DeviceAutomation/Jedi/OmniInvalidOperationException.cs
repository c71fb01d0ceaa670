using System;
using System.Runtime.Serialization;

namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// Represents an error that occurs during a device operation when an invalid variable or operation is specified.
    /// </summary>
    [Serializable]
    public class OmniInvalidOperationException : DeviceInvalidOperationException
    {

        /// <summary>
        /// Initializes a new instance of the <see cref="OmniInvalidOperationException"/> class.
        /// </summary>
        public OmniInvalidOperationException()
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="OmniInvalidOperationException"/> class with a specified error message.
        /// </summary>
        /// <param name="message">A message describing the error.</param>
        public OmniInvalidOperationException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="OmniInvalidOperationException"/> class with a specified error message and a reference to the inner exception that is the cause of this exception.
        /// </summary>
        /// <param name="message">The error message that explains the reason for the exception.</param>
        /// <param name="innerException">The exception that is the cause of the current exception, or a null reference (Nothing in Visual Basic) if no inner exception is specified.</param>
        public OmniInvalidOperationException(string message, Exception innerException)
            : base(message, innerException)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="OmniInvalidOperationException"/> class with serialized data.
        /// </summary>
        /// <param name="info">The object that holds the serialized object data.</param>
        /// <param name="context">The contextual information about the source or destination.</param>
        protected OmniInvalidOperationException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
