using System.Runtime.Serialization.Json;
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Jedi.Diagnostics
{
    /// <summary>
    /// Represents the response to a CrashDumpRequest.
    /// </summary>
    [MessageContract(IsWrapped = false)]
    public sealed class CrashDumpResponse
    {
        /// <summary>
        /// This value determines the JSON object behavior.
        /// </summary>
        [MessageBodyMember(Name = "CreateCrashDumpResponse",
        Namespace = "http://www.vendor.example/schemas/imaging/con/service/diagnostics/2009/10/27")]
        private readonly string _response;

        /// <summary>
        /// Gets the response from the diagnostics service.
        /// </summary>
        public string Response
        {
            // This field is only ever set by the string constructor; the parameterless one leaves
            // it null.
            get { return _response; }
        }

        /// <summary>
        /// This constructor is used in EP1. This will not work in EP2 and higher.
        /// </summary>
        public CrashDumpResponse()
        {
        }

        /// <summary>
        /// This constructor is used in EP2 and higher.
        /// </summary>
        /// <param name="response">A string that indicates the result of the request.</param>
        /// <remarks>
        /// The response should be a string, but the deserialization of a string is causing
        /// the method to hang.
        /// </remarks>
        public CrashDumpResponse(string response)
        {
            _response = response;
        }
    }
}
