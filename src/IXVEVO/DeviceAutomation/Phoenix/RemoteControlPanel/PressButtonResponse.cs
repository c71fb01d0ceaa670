namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System.ServiceModel;

    /// <summary>Message body for the PressButton response.</summary>
    [MessageContract(IsWrapped = true, WrapperName = "cpDevicePressButtonResponseType", WrapperNamespace = "urn:wsdisp")]
    public sealed class PressButtonResponse
    {
        /// <summary>
        /// This is also the reply type for PressVirtualButton, so both operations must keep this
        /// wrapper name and these elements.
        /// </summary>
        [MessageBodyMember(Name = "buttonName", Namespace = "")]
        private readonly string _buttonName;

        /// <summary>
        /// An echo of the requested delay; the client reads only buttonName.
        /// </summary>
        [MessageBodyMember(Name = "delay", Namespace = "")]
        private readonly int _delay;

        /// <summary>Gets the button name.</summary>
        public string ButtonName => this._buttonName;

        /// <summary>Gets the button press duration in milliseconds.</summary>
        public int Delay => this._delay;

        /// <summary>Initializes a new instance of the <see cref="PressButtonResponse" /> class.</summary>
        public PressButtonResponse()
        {
        }

        /// <summary>Initializes a new instance of the <see cref="PressButtonResponse" /> class.</summary>
        public PressButtonResponse(string buttonName, int delay)
        {
            this._buttonName = buttonName;
            this._delay = delay;
        }
    }
}
