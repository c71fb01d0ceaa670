/*
 * Message contract for the Controls reply. The controls element holds repeated item strings, which
 * are read into a private array and exposed read-only as Controls.
 */
using System.Collections.Generic;
using System.ServiceModel;
using System.Xml.Serialization;

namespace IXVEVO.DeviceAutomation.Jedi.RemoteUserInterface
{
    [MessageContract(IsWrapped = true, WrapperName = "ControlsResponse", WrapperNamespace = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26")]
    public sealed class ControlsResponse
    {
        [MessageBodyMember(Name = "controls", Namespace = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26")]
        [XmlArrayItem("item", IsNullable = false)]
        private readonly string[] _controls;

        /// <summary>
        /// Returns the stored array itself typed as IEnumerable, not a copy.
        /// </summary>
        public IEnumerable<string> Controls => _controls;

        public ControlsResponse()
        {
        }

        public ControlsResponse(string[] controls)
        {
            _controls = controls;
        }
    }
}
