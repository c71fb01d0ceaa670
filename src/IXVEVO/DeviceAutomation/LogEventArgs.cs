using System;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// The data of a <see cref="Logger"/> event.
    /// </summary>
    public class LogEventArgs : EventArgs
    {
        /// <summary>
        /// Gets the logged message.
        /// </summary>
        public object Message { get; }

        /// <summary>
        /// Gets the logged exception, or <c>null</c> if none was logged.
        /// </summary>
        public Exception Exception { get; }

        /// <summary>
        /// Initializes a new instance of the <see cref="LogEventArgs"/> class.
        /// </summary>
        /// <param name="message">The logged message.</param>
        public LogEventArgs(object message)
        {
            Message = message;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="LogEventArgs"/> class.
        /// </summary>
        /// <param name="message">The logged message.</param>
        /// <param name="exception">The logged exception.</param>
        public LogEventArgs(object message, Exception exception) : this(message)
        {
            Exception = exception;
        }
    }
}
