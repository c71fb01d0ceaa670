/*
 * Empty wrapped message contract: the request body is only the GetScreenCapture wrapper element in
 * the OXPd test namespace.
 */
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Jedi.Oxpd.Test
{
    [MessageContract(IsWrapped = true, WrapperName = "GetScreenCapture", WrapperNamespace = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14")]
    public sealed class GetScreenCaptureRequest
    {
    }
}
