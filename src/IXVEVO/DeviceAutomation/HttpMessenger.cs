using System;
using System.IO;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// Builds and sends plain HTTP(S) requests to a device.
    /// </summary>
    public sealed class HttpMessenger
    {
        /// <summary>
        /// Gets or sets the content type of the requests built.
        /// </summary>
        public string ContentType { get; set; }

        /// <summary>
        /// Gets or sets the credential of the requests built; <c>null</c> sends none.
        /// </summary>
        public NetworkCredential Credential { get; set; }

        /// <summary>
        /// Gets or sets the encoding of request payloads.
        /// </summary>
        public Encoding Encoding { get; set; } = Encoding.UTF8;

        /// <summary>
        /// Gets or sets a value indicating whether a request with a body waits for an interim
        /// 100-Continue reply before sending it.
        /// </summary>
        public bool Expect100Continue { get; set; } = true;

        /// <summary>
        /// Builds a request with the settings of this messenger. A payload is written to the
        /// request at once.
        /// </summary>
        /// <param name="uri">The request URI.</param>
        /// <param name="verb">The HTTP method.</param>
        /// <param name="payload">The request body, or <c>null</c> for none.</param>
        /// <returns>The request, ready for <see cref="ExecuteRequest"/>.</returns>
        public HttpWebRequest BuildRequest(Uri uri, HttpVerb verb, XElement payload = null)
        {
            var request = (HttpWebRequest)WebRequest.Create(uri);
            request.Method = verb.ToString().ToUpperInvariant();
            request.ContentType = ContentType;
            request.Credentials = Credential;
            request.PreAuthenticate = Credential != null;
            request.ServicePoint.Expect100Continue = Expect100Continue;

            if (payload != null)
            {
                var bytes = Encoding.GetBytes(payload.ToString(SaveOptions.DisableFormatting));
                request.ContentLength = bytes.Length;

                // Writing the body opens the connection, so the protocol override comes first.
                NetworkConfiguration.OverrideSecurityProtocol();
                using (var stream = request.GetRequestStream())
                {
                    stream.Write(bytes, 0, bytes.Length);
                }
            }
            else if (verb != HttpVerb.Get)
            {
                request.ContentLength = 0;
            }

            return request;
        }

        /// <summary>
        /// Sends the request and reads the response.
        /// </summary>
        /// <param name="request">The request to send.</param>
        /// <param name="parseResponse">Whether to read the response body.</param>
        /// <returns>The response; its body is <c>null</c> when <paramref name="parseResponse"/> is <c>false</c>.</returns>
        /// <exception cref="WebException">The request failed or the device answered with an error status.</exception>
        public static HttpMessengerResponse ExecuteRequest(HttpWebRequest request, bool parseResponse = true)
        {
            NetworkConfiguration.OverrideSecurityProtocol();
            using (var response = (HttpWebResponse)request.GetResponse())
            {
                string body = null;
                if (parseResponse)
                {
                    using (var reader = new StreamReader(response.GetResponseStream()))
                    {
                        body = reader.ReadToEnd();
                    }
                }

                return new HttpMessengerResponse(body);
            }
        }
    }

    /// <summary>
    /// A response read by <see cref="HttpMessenger.ExecuteRequest"/>.
    /// </summary>
    public sealed class HttpMessengerResponse
    {
        /// <summary>
        /// Gets the response body, or <c>null</c> if it was not read.
        /// </summary>
        public string Body { get; }

        internal HttpMessengerResponse(string body)
        {
            Body = body;
        }
    }
}
