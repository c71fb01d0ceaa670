/*
 * Sends one Tcl script per call to a device's underware REST endpoint as a blocking JSON POST
 * addressed to a named target service. It waits for the reply within a timeout and returns the
 * response text, decoding it from base64 when the reply says so. A timeout or an error status
 * raises UDWException, the type DuneUnderware catches while it polls for readiness.
 */
using System;
using System.Net.Http;
using Newtonsoft.Json.Linq;
using System.Threading.Tasks;


namespace IXVEVO.DeviceAutomation.Dune.UDW
{
    class TclRestClient
    {
        private string _addr;
        /// <summary>
        /// The target names the device service that runs the script, such as "connectivityApp" or
        /// an app key from DuneUnderware.
        /// </summary>
        private string _target;
        const string API_ENDPOINT = "/hp/device/WSFramework/underware/v1/command";

        public TclRestClient (string ip, string target)
        {
            _addr = ip;
            _target = target;
        }

        public string Execute (string script, int timeOut = 15)
        {
            JObject bodyJson = new JObject();
            // Line breaks are removed before sending, so callers cannot rely on them reaching the device.
            script = script.Replace("\n", "").Replace("\r", "");
            bodyJson.Add("version", "1.0.0");
            bodyJson.Add("targetService", _target);
            bodyJson.Add("blocking", true);
            bodyJson.Add("command", script);

            var bodyString = bodyJson.ToString();
            // A new HttpClient is created and disposed on every call, so no connection is kept
            // between commands.
            using (var httpClient = new HttpClient())
            {
                using (var message = new HttpRequestMessage(HttpMethod.Post, "http://" + _addr + API_ENDPOINT))
                {
                    message.Content = new StringContent(bodyString);
                    Task<HttpResponseMessage> httpTask = null;
                    try
                    {
                        // Task.Run unwraps the task that SendAsync returns, so httpTask finishes
                        // when the response arrives.
                        httpTask = System.Threading.Tasks.Task.Run(() => httpClient.SendAsync(message));
                    }
                    catch (Exception ex)
                    {
                        throw new UDWException(ex.Message, ex);
                    }
                    // The timeout bounds only the send. With timeOut 15, a reply after 16 s
                    // throws. With timeOut 0 the check is skipped, and the next step waits for the
                    // result with no limit.
                    if (!httpTask.Wait(TimeSpan.FromSeconds(timeOut)) && timeOut > 0)
                        throw new UDWException(String.Format("Command '{0}' timed out after {1} seconds", script, timeOut));

                    //The Content.ReadAsStringAsync() is an async method; use .Result to force synchronous behavior
                    System.Threading.Tasks.Task<string> httpRespContentTask = System.Threading.Tasks.Task.Run(() => httpTask.Result.Content.ReadAsStringAsync());
                    // Reading the body has no timeout of its own.
                    httpRespContentTask.Wait();
                    string httpRespStr = httpRespContentTask.Result;

                    // Any status of 300 or more, redirects included, is logged with its body and
                    // raised as UDWException.
                    if ((int)httpTask.Result.StatusCode >= 300)
                    {
                        Logger.Error(String.Format("Command '{0}' failed with status {1}", script, httpTask.Result.StatusCode));
                        Logger.Error("Response: " + httpRespStr);
                        throw new UDWException(String.Format("Command '{0}' failed with status {1}", script, httpTask.Result.StatusCode));
                    }

                    // Convert back from base64 to ascii if needed
                    var res_obj = JObject.Parse(httpRespStr);
                    // The reply must be JSON with "response" and "encoding" fields. Plain text is
                    // trimmed, so " 1\n" becomes "1", the form callers compare against.
                    var result = res_obj["response"].ToString().Trim();
                    if (res_obj["encoding"].ToString().Equals("base64", StringComparison.OrdinalIgnoreCase))
                    {
                        // The untrimmed response is decoded, so the decoded text keeps its own
                        // whitespace and line breaks, which DuneUnderware trims itself.
                        result = System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(res_obj["response"].ToString()));
                    }

                    return result;
                }
            }
        }
    }

    /// <summary>
    /// The serialization constructor below lets the exception be serialized and rebuilt like a
    /// standard exception.
    /// </summary>
    [Serializable]
    public class UDWException : Exception
    {
        //
        // For guidelines regarding the creation of new exception types, see
        //    http://msdn.microsoft.com/library/default.asp?url=/library/en-us/cpgenref/html/cpconerrorraisinghandlingguidelines.asp
        // and
        //    http://msdn.microsoft.com/library/default.asp?url=/library/en-us/dncscol/html/csharp07192001.asp
        //

        public UDWException() { }
        public UDWException(string message) : base(message) { }
        public UDWException(string message, Exception innerException) : base(message, innerException) { }
        protected UDWException(
          System.Runtime.Serialization.SerializationInfo info,
          System.Runtime.Serialization.StreamingContext context)
            : base(info, context) { }
    }
}
