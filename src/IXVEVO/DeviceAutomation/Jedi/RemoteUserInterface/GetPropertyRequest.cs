/*
 * Unwrapped request for GetProperty. Its body is one GetProperty element holding a GetPropertyType
 * with a control name and a property path, and the string constructor builds that inner object.
 */
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Jedi.RemoteUserInterface
{
    [MessageContract(IsWrapped = false)]
    public sealed class GetPropertyRequest
    {
        [MessageBodyMember(Name = "GetProperty", Namespace = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26")]
        private readonly GetPropertyType _getProperty;

        /// <summary>
        /// The null-conditional reads return null when the request was built with the parameterless
        /// constructor or with a null inner object.
        /// </summary>
        public string ControlName => _getProperty?.ControlName;

        public string PropertyPath => _getProperty?.PropertyPath;

        public GetPropertyRequest()
        {
        }

        public GetPropertyRequest(GetPropertyType getPropertyType)
        {
            _getProperty = getPropertyType;
        }

        public GetPropertyRequest(string controlName, string propertyPath) : this(new GetPropertyType(controlName, propertyPath))
        {
        }
    }
}
