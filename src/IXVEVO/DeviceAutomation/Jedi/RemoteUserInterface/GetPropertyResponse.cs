/*
 * Unwrapped reply for GetProperty: its single GetPropertyResponse body element is read as a string
 * and exposed through Value.
 */
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Jedi.RemoteUserInterface
{
    [MessageContract(IsWrapped = false)]
    public sealed class GetPropertyResponse
    {
        [MessageBodyMember(Name = "GetPropertyResponse", Namespace = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26")]
        private readonly string _value;

        public string Value => _value;

        public GetPropertyResponse()
        {
        }

        public GetPropertyResponse(string value)
        {
            _value = value;
        }
    }
}
