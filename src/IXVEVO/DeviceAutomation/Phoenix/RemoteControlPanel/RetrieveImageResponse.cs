namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System.ServiceModel;

    /// <summary>Message body for the RetreiveImage response.</summary>
    [MessageContract(IsWrapped = true, WrapperName = "ScreenDeviceRetrieveImageRequestResponse", WrapperNamespace = "urn:wsdisp")]
    public sealed class RetrieveImageResponse
    {
        /// <summary>
        /// Sent as base64 text inside the XML and decoded into this array; no BMP header or size
        /// check is made here.
        /// </summary>
        [MessageBodyMember(Name = "image", Namespace = "")]
        private readonly byte[] _image;

        /// <summary>Returns a byte array image of a 24-bit-color BMP file.</summary>
        /// <returns>BMP file of the display in 24-bit-color.</returns>
        public byte[] GetImageBytes()
        {
            // The stored array itself is returned, not a copy.
            byte[] returnValue = this._image;
            return returnValue;
        }
        /// <summary>Initializes a new instance of the <see cref="RetrieveImageResponse" /> class.</summary>
        public RetrieveImageResponse()
        {
        }
        /// <summary>Initializes a new instance of the <see cref="RetrieveImageResponse" /> class.</summary>
        public RetrieveImageResponse(byte[] image)
        {
            this._image = image;
        }
    }
}
