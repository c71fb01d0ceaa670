/*
 * Exception type for failures of Dune control panel operations; it only forwards the standard
 * message, inner-exception and serialization constructors to Exception.
 */
namespace IXVEVO.DeviceAutomation.Dune
{
    using System;
    using System.Runtime.Serialization;

    [Serializable]
    public class DuneControlPanelOperationException : Exception
    {
        public DuneControlPanelOperationException() : base()
        {
        }

        public DuneControlPanelOperationException(string message) : base(message)
        {
        }

        public DuneControlPanelOperationException(string message, Exception innerException) : base(message, innerException)
        {
        }

        /// <summary>
        /// Serialization constructor that restores the message and inner exception when an instance
        /// is deserialized.
        /// </summary>
        protected DuneControlPanelOperationException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
