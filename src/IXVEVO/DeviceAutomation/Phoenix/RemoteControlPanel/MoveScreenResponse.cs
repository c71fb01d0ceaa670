namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System.ServiceModel;

    /// <summary>Message body for the MoveScreen response.</summary>
    [MessageContract(IsWrapped = true, WrapperName = "ScreenDeviceMoveResponseType", WrapperNamespace = "urn:wsdisp")]
    public sealed class MoveScreenResponse
    {
        /// <summary>
        /// The reply echoes the distances under the same element names as the request; MoveScreen
        /// in the client reads only result.
        /// </summary>
        [MessageBodyMember(Name = "distance-x", Namespace = "")]
        private readonly int _distanceX;

        [MessageBodyMember(Name = "distance-y", Namespace = "")]
        private readonly int _distanceY;

        /// <summary>
        /// A code from the device; this class gives its values no meaning.
        /// </summary>
        [MessageBodyMember(Name = "result", Namespace = "")]
        private readonly int _result;

        /// <summary>Gets the the number of pixels to move in the horizontal direction.</summary>
        public int DistanceX => this._distanceX;

        /// <summary>Gets the number of pixels to move in the vertical direction.</summary>
        public int DistanceY => this._distanceY;

        /// <summary>Gets the result code.</summary>
        public int Result => this._result;

        /// <summary>Initializes a new instance of the <see cref="MoveScreenResponse" /> class.</summary>
        public MoveScreenResponse()
        {
        }

        /// <summary>Initializes a new instance of the <see cref="MoveScreenResponse" /> class.</summary>
        public MoveScreenResponse(int distanceX, int distanceY, int result)
        {
            this._distanceX = distanceX;
            this._distanceY = distanceY;
            this._result = result;
        }
    }
}
