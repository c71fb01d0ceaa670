namespace IXVEVO.DeviceAutomation
{
    using System;
    using System.Runtime.Serialization;

    /// <summary>
    ///     Represents an SNMP-related exception.
    /// </summary>
    [Serializable]
    public class SnmpException : DeviceInvalidOperationException
    {
        /// <summary>
        /// SNMP error-status code compared against ErrorCode in SnmpNameNotFound.
        /// </summary>
        private const int _snmpExceptionNoSuchName = 2;

        /// <summary>
        ///     Gets the SNMP error code.
        /// </summary>
        public int ErrorCode { get; }

        /// <summary>
        ///     Initializes a new instance of the <see cref="SnmpException" /> class.
        /// </summary>
        public SnmpException()
        {
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="SnmpException" /> class.
        /// </summary>
        /// <param name="message">A message that describes the error.</param>
        public SnmpException(string message) : base(message)
        {
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="SnmpException" /> class.
        /// </summary>
        /// <param name="message">A message that describes the error.</param>
        /// <param name="errorCode">The SNMP error code for the exception.</param>
        public SnmpException(string message, int errorCode)
           : this(message)
        {
            // Chaining to the message constructor leaves the base class to set Message, and this
            // line then adds only the code.
            ErrorCode = errorCode;
        }

        /// <summary>
        ///     Gets a value indicating whether the SNMP return error code indicates
        ///     that the object identifier is unrecognized.
        /// </summary>
        public bool SnmpNameNotFound
        {
            get
            {
                // Either the message text or the stored error code counts as an unknown OID, so
                // the check still holds when the exception was built without an error code, in
                // which case the code is zero.
                var snmpNameNotFound = Message.Contains("Input string was not in a correct format.")
                                       || ErrorCode == _snmpExceptionNoSuchName;
                return snmpNameNotFound;
            }
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="SnmpException" /> class.
        /// </summary>
        /// <param name="message">A message that describes the error.</param>
        /// <param name="innerException">The exception that caused this exception.</param>
        public SnmpException(string message, Exception innerException)
           : base(message, innerException)
        {
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="SnmpException" /> class.
        /// </summary>
        /// <param name="message">A message that describes the error.</param>
        /// <param name="errorCode">The SNMP error code for the exception.</param>
        /// <param name="innerException">The exception that caused this exception.</param>
        public SnmpException(string message, int errorCode, Exception innerException)
           : this(message, innerException)
        {
            // Chaining to the message-and-inner constructor keeps the inner exception, and this
            // line then adds only the code.
            ErrorCode = errorCode;
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="SnmpException" /> class.
        /// </summary>
        /// <param name="info">The serialization info.</param>
        /// <param name="context">The streaming context.</param>
        protected SnmpException(SerializationInfo info, StreamingContext context)
           : base(info, context)
        {
        }

        /// <summary>
        ///     Populates the specified serialization info with data about the current exception.
        /// </summary>
        /// <param name="info">The serialization info.</param>
        /// <param name="context">The streaming context.</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // The base data is written first. The null check below then only guards the extra
            // field.
            base.GetObjectData(info, context);

            if (info == null)
            {
                return;
            }

            // The serialization constructor does not read this value back, so after a round trip
            // ErrorCode comes back as zero.
            info.AddValue("ErrorCode", ErrorCode);
        }
    }
}
