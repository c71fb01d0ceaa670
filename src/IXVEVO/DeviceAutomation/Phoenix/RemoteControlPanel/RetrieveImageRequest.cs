namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System.ServiceModel;

    /// <summary>Message body for the RetreiveImage request.</summary>
    [MessageContract(IsWrapped = true, WrapperName = "ScreenDeviceRetrieveImageRequest", WrapperNamespace = "urn:wsdisp")]
    public sealed class RetrieveImageRequest
    {
    }
}
