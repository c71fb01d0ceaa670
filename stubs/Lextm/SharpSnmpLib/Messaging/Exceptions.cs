// Stand-in replacement for the SNMP library (only the members this project calls).
using System;
using System.Net;

namespace Lextm.SharpSnmpLib.Messaging
{
    /// <summary>
    /// The agent answered with a non-zero error status.
    /// </summary>
    public sealed class ErrorException : Exception
    {
        private ErrorException(string message, ISnmpMessage body) : base(message)
        {
            Body = body;
        }

        /// <summary>
        /// The response that carried the error.
        /// </summary>
        public ISnmpMessage Body { get; }

        /// <summary>
        /// Creates the exception for an error response.
        /// </summary>
        /// <param name="message">Message.</param>
        /// <param name="agent">Agent address.</param>
        /// <param name="body">Response.</param>
        /// <returns>The exception.</returns>
        public static ErrorException Create(string message, IPAddress agent, ISnmpMessage body)
        {
            var pdu = body.Pdu();
            return new ErrorException(
                $"{message}: {(ErrorCode)pdu.ErrorStatus.ToInt32()} (index {pdu.ErrorIndex}) from {agent}", body);
        }
    }

    /// <summary>
    /// No response came within the timeout.
    /// </summary>
    public sealed class TimeoutException : Exception
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="TimeoutException"/> class.
        /// </summary>
        /// <param name="message">Message.</param>
        public TimeoutException(string message) : base(message) { }
    }
}
