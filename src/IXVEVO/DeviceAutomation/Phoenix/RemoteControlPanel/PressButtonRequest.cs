namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System.ServiceModel;

    /// <summary>Message body for the PressButton request.</summary>
    [MessageContract(IsWrapped = true, WrapperName = "cpDevicePressButton", WrapperNamespace = "urn:wsdisp")]
    public sealed class PressButtonRequest
    {
        /// <summary>
        /// Sent unchanged; the client does not check the name against GetAvailablePhysicalButtons.
        /// </summary>
        [MessageBodyMember(Name = "buttonName", Namespace = "")]
        private readonly string _buttonName;

        /// <summary>
        /// Milliseconds between press and release; 0 and negative values reach the device as given.
        /// </summary>
        [MessageBodyMember(Name = "delay", Namespace = "")]
        private readonly int _delay;

        /// <summary>Gets the button name.</summary>
        public string ButtonName => this._buttonName;

        /// <summary>Gets the button press duration in milliseconds.</summary>
        public int Delay => this._delay;

        /// <summary>Initializes a new instance of the <see cref="PressButtonRequest" /> class.</summary>
        public PressButtonRequest()
        {
        }

        /// <summary>Initializes a new instance of the <see cref="PressButtonRequest" /> class.</summary>
        public PressButtonRequest(string buttonName, int delay)
        {
            this._buttonName = buttonName;
            this._delay = delay;
        }
    }
}
