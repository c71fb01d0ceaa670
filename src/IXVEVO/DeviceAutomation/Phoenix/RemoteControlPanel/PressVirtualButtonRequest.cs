namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System.ServiceModel;

    /// <summary>Message body for the PressVirtualButton request.</summary>
    [MessageContract(IsWrapped = true, WrapperName = "cpPressVirtualButton", WrapperNamespace = "urn:wsdisp")]
    public sealed class PressVirtualButtonRequest
    {
        /// <summary>
        /// Only a name is sent. Unlike a physical press there is no delay element, so the length of
        /// the press is left to the device.
        /// </summary>
        [MessageBodyMember(Name = "buttonName", Namespace = "")]
        private readonly string _buttonName;

        /// <summary>Gets the button name.</summary>
        public string ButtonName => this._buttonName;

        /// <summary>Initializes a new instance of the <see cref="PressVirtualButtonRequest" /> class.</summary>
        public PressVirtualButtonRequest()
        {
        }

        /// <summary>Initializes a new instance of the <see cref="PressVirtualButtonRequest" /> class.</summary>
        public PressVirtualButtonRequest(string buttonName)
        {
            this._buttonName = buttonName;
        }
    }
}
