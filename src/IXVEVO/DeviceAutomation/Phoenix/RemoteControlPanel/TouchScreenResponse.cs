namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System.ServiceModel;

    /// <summary>Message body for the TouchScreen response.</summary>
    [MessageContract(IsWrapped = true, WrapperName = "ScreenDeviceTouchResponseType", WrapperNamespace = "urn:wsdisp")]
    public sealed class TouchScreenResponse
    {
        /// <summary>
        /// The device echoes the touched coordinates; TouchScreen in the client reads only result.
        /// </summary>
        [MessageBodyMember(Name = "x", Namespace = "")]
        private readonly int _x;

        [MessageBodyMember(Name = "y", Namespace = "")]
        private readonly int _y;

        /// <summary>
        /// A result code whose values this class does not interpret.
        /// </summary>
        [MessageBodyMember(Name = "result", Namespace = "")]
        private readonly int _result;

        /// <summary>Gets the x coordinate touched.</summary>
        public int X => this._x;

        /// <summary>Gets the y coordinate touched.</summary>
        public int Y => this._y;

        /// <summary>Gets the result code.</summary>
        public int Result => this._result;

        /// <summary>Initializes a new instance of the <see cref="TouchScreenResponse" /> class.</summary>
        public TouchScreenResponse()
        {
        }

        /// <summary>Initializes a new instance of the <see cref="TouchScreenResponse" /> class.</summary>
        public TouchScreenResponse(int x, int y, int result)
        {
            this._x = x;
            this._y = y;
            this._result = result;
        }
    }
}
