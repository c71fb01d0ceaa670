namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System.ServiceModel;

    /// <summary>Message body for the TouchScreen request.</summary>
    [MessageContract(IsWrapped = true, WrapperName = "ScreenDeviceTouchScreen", WrapperNamespace = "urn:wsdisp")]
    public sealed class TouchScreenRequest
    {
        /// <summary>
        /// Coordinates are sent unchecked; no range test against the display size is made here.
        /// </summary>
        [MessageBodyMember(Name = "x", Namespace = "")]
        private readonly int _x;

        [MessageBodyMember(Name = "y", Namespace = "")]
        private readonly int _y;

        /// <summary>Gets the x coordinate.</summary>
        public int X => this._x;

        /// <summary>Gets the y coordinate.</summary>
        public int Y => this._y;

        /// <summary>Initializes a new instance of the <see cref="TouchScreenRequest" /> class.</summary>
        public TouchScreenRequest()
        {
        }

        /// <summary>Initializes a new instance of the <see cref="TouchScreenRequest" /> class.</summary>
        public TouchScreenRequest(int x, int y)
        {
            this._x = x;
            this._y = y;
        }
    }
}
