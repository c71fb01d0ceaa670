/*
 * Message contract for the screen capture reply. WCF reads the GetScreenCaptureResult body
 * element, which is base64 encoded, into a private byte array, and GetImageBytes hands that array
 * out.
 */
using System.ServiceModel;
using System.Xml.Serialization;

namespace IXVEVO.DeviceAutomation.Jedi.Oxpd.Test
{
    [MessageContract(IsWrapped = true, WrapperName = "GetScreenCaptureResponse", WrapperNamespace = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14")]
    public sealed class GetScreenCaptureResponse
    {
        [MessageBodyMember(Name = "GetScreenCaptureResult", Namespace = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14", Order = 0)]
        [XmlElement(DataType = "base64Binary")]
        private readonly byte[] _image;

        /// <summary>
        /// Returns the stored array itself, not a copy, so a caller that changes it also changes
        /// this response's data.
        /// </summary>
        public byte[] GetImageBytes()
        {
            var value = _image;
            return value;
        }

        public GetScreenCaptureResponse()
        {
        }

        public GetScreenCaptureResponse(byte[] image)
        {
            _image = image;
        }
    }
}
