namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// The HTTP methods <see cref="HttpMessenger"/> sends.
    /// </summary>
    public enum HttpVerb
    {
        /// <summary>
        /// HTTP GET.
        /// </summary>
        Get,

        /// <summary>
        /// HTTP POST.
        /// </summary>
        Post,

        /// <summary>
        /// HTTP PUT.
        /// </summary>
        Put
    }
}
