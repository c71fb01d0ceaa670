/*
 * Empty wrapped message contract whose body is only the GetUIAttributes wrapper element in the
 * OXPd UI configuration namespace.
 */
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Jedi.Oxpd.UIConfiguration
{
    [MessageContract(IsWrapped = true, WrapperName = "GetUIAttributes", WrapperNamespace = "http://www.hp.com/schemas/imaging/OXPd/service/uiconfiguration/2010/04/14")]
    public sealed class GetUIAttributesRequest
    {
    }
}
