namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System.ServiceModel;

    /// <summary>Message body for the MoveScreen request.</summary>
    [MessageContract(IsWrapped = true, WrapperName = "ScreenDeviceMoveScreen", WrapperNamespace = "urn:wsdisp")]
    public sealed class MoveScreenRequest
    {
        /// <summary>
        /// The element names contain a hyphen and sit in no namespace, so they must be given here;
        /// they cannot be derived from the field names.
        /// </summary>
        [MessageBodyMember(Name = "distance-x", Namespace = "")]
        private readonly int _distanceX;

        [MessageBodyMember(Name = "distance-y", Namespace = "")]
        private readonly int _distanceY;

        /// <summary>Gets the number of pixels to move in the horizontal direction.</summary>
        public int DistanceX => this._distanceX;

        /// <summary>Gets the number of pixels to move in the vertical direction.</summary>
        public int DistanceY => this._distanceY;

        /// <summary>Initializes a new instance of the <see cref="MoveScreenRequest" /> class.</summary>
        public MoveScreenRequest()
        {
        }

        /// <summary>Initializes a new instance of the <see cref="MoveScreenRequest" /> class.</summary>
        public MoveScreenRequest(int distanceX, int distanceY)
        {
            // Values are sent as given; negative distances are not rejected here, and their
            // meaning is left to the device.
            this._distanceX = distanceX;
            this._distanceY = distanceY;
        }
    }
}
