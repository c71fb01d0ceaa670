using System.Runtime.Serialization.Json;
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Jedi.Diagnostics
{
    /// <summary>
    /// Represents a request to create a crash dump on an OXP device.
    /// </summary>
    /// <remarks>
    /// This class represents a POST body with no data. This messagebody is used in
    /// EP1s but not in EP2s and greater. This class will be deprecated once EP1 is no longer
    /// supported.
    /// </remarks>
    [MessageContract(IsWrapped = false)]
    public sealed class CrashDumpRequest
    { }
}
