using System;
using System.Net;
using System.Runtime.Serialization;

namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Represents an exception that is thrown when an operation attempts to interact with a sirius device, but the request has failed.
    /// <para>
    /// This object might contain an <see cref="HttpStatusCode"/> if it represents a failed http request.
    /// </para>
    /// </summary>
    [Serializable]
    public class SiriusInvalidOperationException : DeviceInvalidOperationException
    {
        /// <summary>
        /// Gets the HttpStatusCode for the exception.
        /// </summary>
        public HttpStatusCode StatusCode { get; } = HttpStatusCode.OK;

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusInvalidOperationException"/> class.
        /// </summary>
        public SiriusInvalidOperationException()
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusInvalidOperationException"/> class
        /// containing the specified status code.
        /// </summary>
        /// <param name="statusCode">The status code associated with this exception.</param>
        public SiriusInvalidOperationException(HttpStatusCode statusCode)
            : this()
        {
            // Chaining to the parameterless constructor leaves Message and InnerException at their
            // base defaults; only the status code differs from OK.
            StatusCode = statusCode;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusInvalidOperationException"/> class
        /// with a specified error message.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        public SiriusInvalidOperationException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusInvalidOperationException"/> class
        /// with a specified error message and containing the specified status code.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        /// <param name="statusCode">The status code associated with this exception.</param>
        public SiriusInvalidOperationException(string message, HttpStatusCode statusCode)
            : this(message)
        {
            // The initializer has already set OK, so this assignment replaces it with the code the
            // caller passed.
            StatusCode = statusCode;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusInvalidOperationException"/> class
        /// with a specified error message and a reference to the inner exception that is the cause of the current exception.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        /// <param name="innerException">The exception that is the cause of the current exception, or null if no inner exception is specified.</param>
        public SiriusInvalidOperationException(string message, Exception innerException)
            : base(message, innerException)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusInvalidOperationException"/> class
        /// with a specified error message and containing the specified status code.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        /// <param name="statusCode">The status code associated with this exception.</param>
        /// <param name="innerException">The exception that is the cause of the current exception, or null if no inner exception is specified.</param>
        public SiriusInvalidOperationException(string message, HttpStatusCode statusCode, Exception innerException)
            : this(message, innerException)
        {
            // Without this line the status code would stay OK even though the caller supplied one,
            // because the chained constructor does not take a status code.
            StatusCode = statusCode;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusInvalidOperationException"/> class
        /// with serialized data.
        /// </summary>
        /// <param name="info">The object that holds the serialized object data.</param>
        /// <param name="context">The contextual information about the source or destination.</param>
        protected SiriusInvalidOperationException(SerializationInfo info, StreamingContext context) 
            : base(info, context)
        {
        }

        /// <summary>
        /// When overridden in a derived class, sets the <see cref="SerializationInfo" /> with information about the exception.
        /// </summary>
        /// <param name="info">The <see cref="SerializationInfo" /> that holds the serialized object data about the exception being thrown.</param>
        /// <param name="context">The <see cref="StreamingContext" /> that contains contextual information about the source or destination.</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // The base call runs first so the inherited fields are written even when the status
            // code cannot be added.
            base.GetObjectData(info, context);
            // A null info returns quietly instead of throwing from AddValue.
            if (info == null)
            {
                return;
            }
            // The serialization constructor does not read this entry back, so after a round trip
            // StatusCode is OK again.
            info.AddValue("StatusCode", StatusCode);
        }
    }
}
