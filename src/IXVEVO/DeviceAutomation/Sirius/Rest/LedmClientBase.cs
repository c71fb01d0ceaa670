/*
 * Base for clients that call LEDM REST paths on a device over HTTPS. Each call builds a request
 * through one HttpMessenger set up for UTF-8 XML with admin credentials, then runs it with the
 * static ExecuteRequest. GET returns the body string, while PUT and POST return nothing.
 * LedmGetStream reads the response itself and returns an in-memory copy.
 */
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace IXVEVO.DeviceAutomation.Sirius.Rest
{
    public abstract class LedmClientBase
    {
        private readonly HttpMessenger _messenger;

        public string Address { get; }

        protected LedmClientBase(string address, string adminPassword)
        {
            Address = address ?? throw new ArgumentNullException(nameof(address));
            // The user name is fixed as admin; the password is passed through as given, even when
            // null.
            _messenger = new HttpMessenger
            {
                ContentType = "text/xml",
                Credential = new NetworkCredential("admin", adminPassword),
                Encoding = Encoding.UTF8,
                Expect100Continue = false
            };
        }

        protected string LedmGet(string path)
        {
            Logger.Trace($"LEDM call to {Address}: GET /{path}");
            var request = BuildRequest(path, HttpVerb.Get);
            var response = HttpMessenger.ExecuteRequest(request);
            var result = response.Body;
            return result;
        }

        protected string LedmGet(string path, TimeSpan timeout)
        {
            Logger.Trace($"LEDM call to {Address}: GET /{path}");
            var request = BuildRequest(path, HttpVerb.Get);
            // ReadWriteTimeout limits stream reads and writes in milliseconds, so 10 seconds
            // becomes 10000; the request's Timeout is not changed.
            request.ReadWriteTimeout = (int)timeout.TotalMilliseconds;
            var response = HttpMessenger.ExecuteRequest(request);
            var result = response.Body;
            return result;
        }

        protected void LedmPut(string path, XElement payload)
        {
            Logger.Trace($"LEDM call to {Address}: PUT /{path}");
            var request = BuildRequest(path, HttpVerb.Put, payload);
            // The response body is not parsed, so nothing is returned to the caller.
            HttpMessenger.ExecuteRequest(request, parseResponse: false);
        }

        protected void LedmPost(string path, XElement payload)
        {
            Logger.Trace($"LEDM call to {Address}: POST /{path}");
            var request = BuildRequest(path, HttpVerb.Post, payload);
            HttpMessenger.ExecuteRequest(request, parseResponse: false);
        }

        protected Stream LedmGetStream(string path)
        {
            Logger.Trace($"LEDM call to {Address}: GET /{path}");
            var request = BuildRequest(path, HttpVerb.Get);

            // Called before GetResponse, which sends the HTTPS request directly here.
            NetworkConfiguration.OverrideSecurityProtocol();
            using (var response = request.GetResponse())
            {
                MemoryStream memoryStream = null;
                try
                {
                    // The body is copied into memory so the stream stays readable after the
                    // response is disposed. Position goes back to 0 so reading starts at the
                    // beginning, and the caller owns the stream.
                    memoryStream = new MemoryStream();
                    response.GetResponseStream().CopyTo(memoryStream);
                    memoryStream.Position = 0;
                    return memoryStream;
                }
                catch
                {
                    // On a failed copy the partial buffer is closed before the exception
                    // propagates.
                    memoryStream?.Close();
                    throw;
                }
            }
        }

        private HttpWebRequest BuildRequest(string path, HttpVerb verb, XElement payload = null)
        {
            // Always HTTPS on port 443, with Address as host and path as the URI path.
            var uriBuilder = new UriBuilder(Uri.UriSchemeHttps, Address, 443, path);
            var request = _messenger.BuildRequest(uriBuilder.Uri, verb, payload);
            return request;
        }
    }
}
