namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Represents vintage info about a sirius device.
    /// </summary>
    public sealed class SiriusVintageInfo
    {
        /// <summary>
        /// Gets the vintage of the sirius device.
        /// </summary>
        public SiriusVintage Vintage { get; }

        /// <summary>
        /// Gets the screen info version
        /// </summary>
        public ScreenInfoVersion ScreenInfoVersion { get; }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusVintageInfo"/> class.
        /// </summary>
        /// <param name="vintage">The vintage of the sirius device.</param>
        /// <param name="screenInfoVersion">The version of the screen info returned by the Sirius device.</param>
        internal SiriusVintageInfo(SiriusVintage vintage, ScreenInfoVersion screenInfoVersion)
        {
            // Both values are fixed at construction, so the object is a snapshot taken at the time
            // it was built.
            Vintage = vintage;
            ScreenInfoVersion = screenInfoVersion;
        }
    }
}
