using System;
using System.IO;
using System.Net;

namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Translates failed LEDM calls into the library's exceptions.
    /// </summary>
    internal static class LedmFailure
    {
        /// <summary>
        /// Gets a value indicating whether <paramref name="ex"/> is a transport failure of an LEDM call.
        /// </summary>
        /// <param name="ex">The exception thrown by the call.</param>
        /// <returns>True for web and stream failures; otherwise, false.</returns>
        public static bool IsTransportFailure(Exception ex)
        {
            return ex is WebException || ex is IOException;
        }

        /// <summary>
        /// Gets a value indicating whether the device answered <paramref name="ex"/> with an HTTP
        /// error other than a refused password.
        /// </summary>
        /// <param name="ex">The exception thrown by the call.</param>
        /// <returns>True when the service answered with an error status; otherwise, false.</returns>
        public static bool IsRefusal(Exception ex)
        {
            var status = ((ex as WebException)?.Response as HttpWebResponse)?.StatusCode;
            return status.HasValue && status != HttpStatusCode.Unauthorized;
        }

        /// <summary>
        /// Builds the exception reported for a transport failure.
        /// </summary>
        /// <param name="ex">The exception thrown by the call.</param>
        /// <param name="service">The name of the service called.</param>
        /// <param name="address">The address of the device.</param>
        /// <returns>The exception to throw.</returns>
        public static Exception Translate(Exception ex, string service, string address)
        {
            var web = ex as WebException;
            if ((web?.Response as HttpWebResponse)?.StatusCode == HttpStatusCode.Unauthorized)
            {
                return new DeviceSecurityException("Admin password for device at " + address + " is not valid.", ex);
            }

            if (web?.Status == WebExceptionStatus.Timeout)
            {
                return new DeviceCommunicationException(service + " at " + address + " did not respond.", ex);
            }

            return new DeviceCommunicationException(service + " at " + address + " could not be contacted.", ex);
        }
    }
}
