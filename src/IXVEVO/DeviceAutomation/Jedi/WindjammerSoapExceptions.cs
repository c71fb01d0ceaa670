/*
 * Defines serializable device exceptions for Windjammer and web-services operations. The
 * selector-required case derives from the web-services one, so a catch for
 * WebServicesInvalidOperationException also catches it. Each class has the standard four
 * constructors, and each one only forwards to its base.
 */
using System;
using System.Runtime.Serialization;

namespace IXVEVO.DeviceAutomation.Jedi
{
    [Serializable]
    public class WindjammerInvalidOperationException : DeviceInvalidOperationException
    {
        public WindjammerInvalidOperationException() { }
        public WindjammerInvalidOperationException(string message) : base(message) { }
        public WindjammerInvalidOperationException(string message, Exception innerException) : base(message, innerException) { }
        /// <summary>
        /// This protected constructor rebuilds the exception from SerializationInfo during
        /// deserialization, as the Serializable exception pattern requires.
        /// </summary>
        protected WindjammerInvalidOperationException(SerializationInfo info, StreamingContext context) : base(info, context){}
    }

    [Serializable]
    public class WebServicesInvalidOperationException : DeviceInvalidOperationException
    {
        public WebServicesInvalidOperationException() { }
        public WebServicesInvalidOperationException(string message) : base(message) { }
        public WebServicesInvalidOperationException(string message, Exception innerException) : base(message, innerException) { }
        protected WebServicesInvalidOperationException(SerializationInfo info, StreamingContext context) : base(info, context){}
    }

    /// <summary>
    /// Derives from the web-services exception, not directly from DeviceInvalidOperationException.
    /// </summary>
    [Serializable]
    public class WebServicesSelectorRequiredException : WebServicesInvalidOperationException
    {
        public WebServicesSelectorRequiredException() { }
        public WebServicesSelectorRequiredException(string message) : base(message) { }
        public WebServicesSelectorRequiredException(string message, Exception innerException) : base(message, innerException) { }
        protected WebServicesSelectorRequiredException(SerializationInfo info, StreamingContext context) : base(info, context){}
    }
}
