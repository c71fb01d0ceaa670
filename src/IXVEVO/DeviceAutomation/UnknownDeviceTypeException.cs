namespace IXVEVO.DeviceAutomation
{
    using System;
    using System.Runtime.Serialization;

    /// <summary>
    ///     An exception that is thrown when the type of device is unknown.
    /// </summary>
    [Serializable]
    public class UnknownDeviceTypeException : Exception
    {
        /// <summary>
        ///     Initializes a new instance of the <see cref="UnknownDeviceTypeException" /> class.
        /// </summary>
        public UnknownDeviceTypeException()
        {
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="UnknownDeviceTypeException" /> class.
        /// </summary>
        /// <param name="message">An explanation for the error.</param>
        public UnknownDeviceTypeException(string message)
           : base(message)
        {
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="UnknownDeviceTypeException" /> class.
        /// </summary>
        /// <param name="message">An explanation for the error.</param>
        /// <param name="innerException">The exception that caused this exception.</param>
        public UnknownDeviceTypeException(string message, Exception innerException)
           : base(message, innerException)
        {
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="UnknownDeviceTypeException" /> class.
        /// </summary>
        /// <param name="info">The serialization info.</param>
        /// <param name="context">The streaming context.</param>
        protected UnknownDeviceTypeException(SerializationInfo info, StreamingContext context)
           : base(info, context)
        {
        }
    }
}
