/*
 * Empty wrapped message contract: the Controls request body carries only its wrapper element in
 * the remote user interface namespace.
 */
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Jedi.RemoteUserInterface
{
    [MessageContract(IsWrapped = true, WrapperName = "Controls", WrapperNamespace = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26")]
    public sealed class ControlsRequest
    {
    }
}
