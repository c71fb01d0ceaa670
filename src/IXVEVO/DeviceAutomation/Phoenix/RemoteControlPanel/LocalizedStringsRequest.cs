namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System.ServiceModel;

    /// <summary>Message body for the GetLocalizedStrings request.</summary>
    [MessageContract(IsWrapped = true, WrapperName = "cpGetLocStrings", WrapperNamespace = "urn:wsdisp")]
    public sealed class LocalizedStringsRequest
    {
    }
}
