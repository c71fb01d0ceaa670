namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System.ServiceModel;

    /// <summary>Message body for the GetScreenStatus response.</summary>
    [MessageContract(IsWrapped = true, WrapperName = "ScreenStatusResponseType", WrapperNamespace = "urn:wsdisp")]
    public sealed class ScreenStatusResponse
    {
        /// <summary>
        /// The flags are ints, not bools, so whatever integer the device sends is passed through
        /// unchanged.
        /// </summary>
        [MessageBodyMember(Name = "deviceReady", Namespace = "")]
        private readonly int _deviceReady;

        [MessageBodyMember(Name = "displayReady", Namespace = "")]
        private readonly int _displayReady;

        /// <summary>Gets the device ready status.</summary>
        public int DeviceReady => this._deviceReady;

        /// <summary>Gets the display ready status</summary>
        public int DisplayReady => this._displayReady;

        /// <summary>Initializes a new instance of the <see cref="ScreenStatusResponse" /> class.</summary>
        public ScreenStatusResponse()
        {
        }

        /// <summary>Initializes a new instance of the <see cref="ScreenStatusResponse" /> class.</summary>
        public ScreenStatusResponse(int deviceReady, int displayReady)
        {
            this._deviceReady = deviceReady;
            this._displayReady = displayReady;
        }
    }
}
