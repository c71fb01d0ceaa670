/*
 * Unwrapped reply for CurrentForm: its single CurrentFormResponse body element is read as a string
 * and exposed by CurrentForm.
 */
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Jedi.RemoteUserInterface
{
    [MessageContract(IsWrapped = false)]
    public sealed class CurrentFormResponse
    {
        [MessageBodyMember(Name = "CurrentFormResponse", Namespace = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26")]
        private readonly string _currentForm;

        public string CurrentForm => _currentForm;

        public CurrentFormResponse()
        {
        }

        public CurrentFormResponse(string currentForm)
        {
            _currentForm = currentForm;
        }
    }
}
