using System;
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// Releases service clients whose channel may have faulted.
    /// </summary>
    internal static class CommunicationObjectExtensions
    {
        /// <summary>
        /// Closes the client, or aborts it when closing fails because a failed call left the
        /// channel faulted or the close times out.
        /// </summary>
        public static void CloseOrAbort(this ICommunicationObject client)
        {
            try
            {
                client.Close();
            }
            catch (CommunicationException)
            {
                client.Abort();
            }
            catch (TimeoutException)
            {
                client.Abort();
            }
        }
    }
}
