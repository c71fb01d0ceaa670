using System;
using System.Runtime.Serialization;
using System.Security;

namespace IXVEVO.DeviceAutomation.Jedi.OmniUserInteraction
{
    /// <summary>
    /// Captures an error that occured while evaluating user interaction script in a web kit .
    /// </summary>
    [Serializable]
    public class RuntimeEvaluateException : Exception
    {
        /// <summary>
        /// Thrown when the evaluated script itself throws inside the page, as opposed to transport
        /// or protocol failures.
        /// </summary>
        public RuntimeEvaluateException() { }
        public RuntimeEvaluateException(string message) : base(message) { }
        public RuntimeEvaluateException(string message, Exception innerException) : base(message, innerException) { }
        protected RuntimeEvaluateException(
          SerializationInfo info,
          StreamingContext context) : base(info, context) { }
    }
}
