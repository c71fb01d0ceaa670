/*
 * Defines the error WebInspector.SendCommand throws when its web socket is null or not open; since
 * it derives from WebInspectorException, handlers for that type also catch it.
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
    public class WebInspectorDisconnectedException : WebInspectorException
    {
        public WebInspectorDisconnectedException() { }
        public WebInspectorDisconnectedException(string message) : base(message) { }
        public WebInspectorDisconnectedException(string message, Exception innerException) : base(message, innerException) { }
        /// <summary>
        /// Serialization constructor that rebuilds the exception from SerializationInfo, as the
        /// Serializable attribute needs.
        /// </summary>
        protected WebInspectorDisconnectedException(
          SerializationInfo info,
          StreamingContext context) : base(info, context) { }
    }
}
