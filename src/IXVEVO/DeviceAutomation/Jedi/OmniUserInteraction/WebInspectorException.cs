/*
 * Defines the general WebInspector failure: no free inspectable page, a failed socket connection,
 * a command error or an invalid response.
 */
using System;
using System.Runtime.Serialization;
using System.Security;

namespace IXVEVO.DeviceAutomation.Jedi.OmniUserInteraction
{
    /// <summary>
    /// Captures an error that occured with the web inspector connection.
    /// </summary>
    [Serializable]
    public class WebInspectorException : Exception
    {
        public WebInspectorException() { }
        public WebInspectorException(string message) : base(message) { }
        /// <summary>
        /// Keeps the underlying cause, as DiscoverInspectablePages does with WebException and
        /// InvalidOperationException.
        /// </summary>
        public WebInspectorException(string message, Exception innerException) : base(message, innerException) { }
        protected WebInspectorException(
          SerializationInfo info,
          StreamingContext context) : base(info, context) { }
    }
}
