using System;
using System.Runtime.Serialization;

namespace IXVEVO.DeviceAutomation.Oz
{
    /// <summary>
    /// The exception that is thrown when the Find method of a WidgetCollection finds more than one Widget that meets the specified criteria.
    /// </summary>
    [Serializable()]
    public class WidgetMatchAmbiguityException : DeviceInvalidOperationException
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="WidgetMatchAmbiguityException"/> class with no message.
        /// </summary>
        public WidgetMatchAmbiguityException()
            : base()
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="WidgetMatchAmbiguityException"/> class with a specified error message.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        public WidgetMatchAmbiguityException(String message)
            : base(message)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="WidgetMatchAmbiguityException"/> class with a specified error message and a reference to the inner exception that is the cause of this exception.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        /// <param name="innerException">The exception that is the cause of the current exception. If the innerException parameter is not a null reference, the current exception is raised in a catch block that handles the inner exception.</param>
        /// <remarks>An exception that is thrown as a direct result of a previous exception should include a reference to the previous exception in the InnerException property. The InnerException property returns the same value that is passed into the constructor, or a null reference if the inner exception value was not supplied to the constructor. This property is read-only.</remarks>
        public WidgetMatchAmbiguityException(String message, Exception innerException)
            : base(message, innerException)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="WidgetMatchAmbiguityException"/> class with serialized data.
        /// </summary>
        /// <param name="info">The <b>SerializationInfo</b> that holds the serialized object data about the exception being thrown.</param>
        /// <param name="context">The <b>StreamingContext</b> that contains contextual information about the source or destination.</param>
        protected WidgetMatchAmbiguityException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
