/*
 * Unwrapped message contract with no members, so the CurrentForm request is sent with an empty
 * body.
 */
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Jedi.RemoteUserInterface
{
    [MessageContract(IsWrapped = false)]
    public sealed class CurrentFormRequest
    {
    }
}
