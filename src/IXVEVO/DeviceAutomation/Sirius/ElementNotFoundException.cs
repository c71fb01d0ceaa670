namespace IXVEVO.DeviceAutomation.Sirius
{
    using System;
    using System.Runtime.Serialization;

    /// <summary>
    ///     Exception thrown when an element could not be found.
    /// </summary>
    [Serializable]
    public class ElementNotFoundException : SiriusInvalidOperationException
    {
        /// <summary>
        ///     Initializes a new instance of the <see cref="ElementNotFoundException" /> class.
        /// </summary>
        public ElementNotFoundException()
        {
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="ElementNotFoundException" /> class.
        /// </summary>
        /// <param name="message">A message that describes the error.</param>
        public ElementNotFoundException(string message)
           : base(message)
        {
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="ElementNotFoundException" /> class.
        /// </summary>
        /// <param name="message">A message that describes the error.</param>
        /// <param name="innerException">The exception that caused this exception.</param>
        public ElementNotFoundException(string message, Exception innerException)
           : base(message, innerException)
        {
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="ElementNotFoundException" /> class.
        /// </summary>
        /// <param name="info">The serialization info.</param>
        /// <param name="context">The streaming context.</param>
        protected ElementNotFoundException(SerializationInfo info, StreamingContext context)
           : base(info, context)
        {
        }
    }
}
