using System;
using System.Net;
using System.Web;

namespace IXVEVO.DeviceAutomation.Jedi.OmniUserInteraction
{
    /// <summary>
    /// Represents a connection to the Omni Touch HTTP Server.
    /// </summary>
    public sealed class OmniTouchClient
    {
        private readonly string _address;
        /// <summary>
        /// Touch requests use the same fixed port, 9222, as the inspector.
        /// </summary>
        private readonly int _port = 9222;

        /// <summary>
        /// Initializes a new instance of the <see cref="OmniTouchClient"/> class.
        /// </summary>
        /// <param name="address">The IP address or host name of the device.
        /// </param>
        /// <exception cref="ArgumentNullException">Thrown if address is null.</exception>
        public OmniTouchClient(string address)
        {
            _address = address ?? throw new ArgumentNullException(nameof(address));
        }

        /// <summary>
        /// Clicks on the specified location.
        /// </summary>
        /// <param name="x">The x coordinate of the point to click.</param>
        /// <param name="y">The y coordinate of the point to click.</param>
        /// <param name="taps">The number of times to tap the specified location.</param>
        /// <param name="interval">The time between taps in milliseconds.</param>
        public void Tap(int x, int y, int taps, int interval)
        {
            var path = "/test/touch/tap";
            // Values go into the query unencoded; ints only ever format as digits and an optional
            // minus sign, so no escaping is needed.
            var query = $"?x={x}&y={y}&taps={taps}&interval={interval}";

            MakeHttpRequest(path, query);
        }
        /// <summary>
        /// Performs the specified gesture.
        /// </summary>
        /// <param name="startX">The starting x coordinate of the point to perform the gesture.</param>
        /// <param name="startY">The starting y coordinate of the point to perform the gesture.</param>
        /// <param name="endX">The ending x coordinate of the point to perform the gesture.</param>
        /// <param name="endY">The ending y coordinate of the point to perform the gesture.</param>
        /// <param name="duration">The duration of the gesture.</param>
        public void Gesture(int startX, int startY, int endX, int endY, int duration)
        {
            var path = "/test/touch/gesture";
            var query = $"?startx={startX}&starty={startY}&endx={endX}&endy={endY}&duration={duration}";

            MakeHttpRequest(path, query);
        }

        /// <summary>
        /// Make the HTTP request with the specified the path and query.
        /// </summary>
        /// <param name="path">The path value of the request URL.</param>
        /// <param name="query">The query value of the request URL.</param>
        private void MakeHttpRequest(string path, string query)
        {
            // The query string passed here starts with "?", which UriBuilder accepts when building
            // the URI.
            var requestUrl = new UriBuilder(Uri.UriSchemeHttp, _address, _port, path, query).Uri;
            Logger.Trace($"Executing Omni HTTP call {requestUrl}.");

            var request = (HttpWebRequest)WebRequest.Create(requestUrl);

            // Only the request is sent; the response body is ignored.
            HttpMessenger.ExecuteRequest(request);
        }
    }
}
