namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System.ServiceModel;

    /// <summary>Message body for the GetScreenStatus request.</summary>
    [MessageContract(IsWrapped = true, WrapperName = "cpGetScreenStatus", WrapperNamespace = "urn:wsdisp")]
    public sealed class ScreenStatusRequest
    {
    }
}
