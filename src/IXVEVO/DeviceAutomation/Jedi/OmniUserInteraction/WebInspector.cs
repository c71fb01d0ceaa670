using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Web;
using System.Web.Script.Serialization;
using System.Net;
using WebSocketSharp;

namespace IXVEVO.DeviceAutomation.Jedi.OmniUserInteraction
{
    /// <summary>
    /// Represents a connection to a web browser via the Remote Debugging Protocol.
    /// This connection uses the websocket transport specified in the protocol spec.
    /// </summary>
    public sealed class WebInspector : IDisposable
    {
        private WebSocket _webSocket;

        private readonly string _address;
        private readonly int _port;
        private readonly TimeSpan _timeout;
        /// <summary>
        /// Ids begin at 1 and increase for the life of the instance, including across reconnects,
        /// so a reply can be matched to the request that caused it.
        /// </summary>
        private int _commandId = 1;

        private readonly JavaScriptSerializer _serializer = new JavaScriptSerializer();

        /// <summary>
        /// Initializes a new instance of the <see cref="WebInspector"/> class.
        /// </summary>
        /// <param name="address">The IP address or host name of the web kit host.</param>
        /// <param name="port">The port to make the socket connection to.</param>
        /// <param name="timeout">The timeout to connect to the remote inspector.</param>
        public WebInspector(string address, int port, TimeSpan timeout)
        {
            _address = address ?? throw new ArgumentNullException(nameof(address));
            _port = port;
            _timeout = timeout;
        }

        /// <summary>
        /// Connects to the first unused remote inspection endpoint.
        /// </summary>
        /// <exception cref="WebInspectorException">If no debugger endpoints are found or all are in use.</exception>
        public void Connect()
        {
            var pages = DiscoverInspectablePages().ToList();
            // The first page without a connected client is chosen; a page another debugger already
            // holds cannot take a second client.
            WebInspectorPage page = pages.FirstOrDefault(n => !n.ClientConnected);

            if (page != null)
            {
                Connect(page);
            }
            else
            {
                if (pages.Any())
                {
                    Logger.Warn($"All inspectable pages at {_address} are already in use. Pages found: {pages.Count}");
                    throw new WebInspectorException($"All inspectable pages at {_address} are already in use.");
                }
                else
                {
                    Logger.Warn($"No inspectable pages found at {_address}.");
                    throw new WebInspectorException($"No inspectable endpoint was found at {_address}.");
                }
            }
        }

        /// <summary>
        /// Connects to the specified remote inspection endpoint.
        /// </summary>
        /// <param name="page">The page reference to connect to.</param>
        /// <exception cref="ArgumentNullException">If page reference is null.</exception>
        /// <exception cref="WebInspectorException">If the debugger endpoint is not found.</exception>
        public void Connect(WebInspectorPage page)
        {
            if (page == null)
            {
                throw new ArgumentNullException(nameof(page));
            }

            Connect(page.Uri);
        }

        /// <summary>
        /// Connects to the specified remote inspection endpoint.
        /// </summary>
        /// <param name="debuggerUri">The Uri of the remote debugger to connect to.</param>
        /// <exception cref="ArgumentNullException">If debuggerUri reference is null.</exception>
        /// <exception cref="ArgumentException">If debuggerUri does not point to the correct host.</exception>
        /// <exception cref="WebInspectorException">If the debugger endpoint is not found.</exception>
        public void Connect(Uri debuggerUri)
        {
            if (debuggerUri == null)
            {
                throw new ArgumentNullException(nameof(debuggerUri));
            }

            // The host must match the address this inspector was built for, ignoring case, so a
            // host name cannot be swapped for its IP address.
            if (!debuggerUri.Host.Equals(_address, StringComparison.OrdinalIgnoreCase))
            {
                throw new ArgumentException($"Debugger URI host '{debuggerUri.Host}' does not match web inspector address '{_address}'.", nameof(debuggerUri));
            }

            Logger.Trace("Calling connect from:" + new System.Diagnostics.StackTrace().ToString());
            Logger.Trace($"Connecting web inspector at {_address}.");

            _webSocket = new WebSocket(debuggerUri.AbsoluteUri);
            string webSocketErrorMessage = null;
            // The handler only records the error text so that a failed connect reports the reason
            // in the exception message.
            void connectErrorHandler(object s, ErrorEventArgs e) { webSocketErrorMessage = e.Message; }
            _webSocket.OnError += connectErrorHandler;
            _webSocket.Connect();

            // Connect does not throw on failure, so the socket state has to be checked explicitly.
            if (_webSocket.ReadyState != WebSocketState.Open)
            {
                Logger.Warn($"Could not connect to remote debugging service at {debuggerUri}. Socket state is {_webSocket?.ReadyState.ToString() ?? "NULL"}.");
                throw new WebInspectorException($"Failed to connect to remote debugging service at {debuggerUri}. {webSocketErrorMessage}");
            }

            // The handler is detached only on success; on failure it stays attached to a socket
            // that is then abandoned.
            _webSocket.OnError -= connectErrorHandler;

            // NOTE: The remote debugging service sometimes reports itself connected when it is not yet ready.
            // This will cause a TimeoutException downstream. To verify that the remote debugging service is connected properly
            // we will send a disable page command and wait for the reply.
            Logger.Trace($"Sending test command to {debuggerUri}.");
            // A reply must arrive for each command; SendCommand throws on timeout, so a socket
            // that claims to be open before it is ready fails here instead of later.
            SendCommand("\"method\": \"Page.enable\"");
            SendCommand("\"method\": \"Page.disable\"");
        }

        /// <summary>
        /// Disconnects from the remote debugging endpoint.
        /// </summary>
        public void Disconnect()
        {
            Logger.Trace("Calling disconnect from:" + new System.Diagnostics.StackTrace().ToString());

            if (_webSocket != null)
            {
                Logger.Trace($"Disconnecting web inspector at {_address}.");

                try
                {
                    // Errors while closing are swallowed, so Disconnect can always be called, even
                    // on a socket that is already broken.
                    _webSocket.Close();
                }
                catch (WebSocketException) { }

                _webSocket = null;
            }
        }

        /// <summary>
        /// Forces the addin to disconnect from a remote debugging connection.
        /// </summary>
        /// <param name="page">Web inspector page data that has been previously retrieved.</param>
        /// <exception cref="ArgumentNullException">If the web inspector page provided is null.</exception>
        /// <exception cref="ArgumentException">If the web inspector page provided has a different debugging host.</exception>
        /// <exception cref="HttpException">If an HTTP error occurs when attempting to disconnect a debugging connection.</exception>
        public void ForceDisconnect(WebInspectorPage page)
        {
            if (page == null)
            {
                throw new ArgumentNullException(nameof(page));
            }

            // This check uses an exact, case-sensitive string comparison, unlike Connect(Uri).
            if (page.Uri.Host != _address)
            {
                throw new ArgumentException($"Debugger URI host '{page.Uri.Host}' does not match web inspector address '{_address}'.", nameof(page));
            }

            // PageId may be null, which gives an empty last segment in the path.
            var requestUrl = new UriBuilder(Uri.UriSchemeHttp, _address, _port, $"/inspector/disconnect/{page.PageId}").Uri;

            var request = (HttpWebRequest)WebRequest.Create(requestUrl);

            HttpMessenger.ExecuteRequest(request);
        }

        /// <summary>
        /// Runs javascript inside of the browser context using the remote debugging protocol.
        /// </summary>
        /// <param name="script">The script to inject, must not be null.</param>
        /// <returns>Response from the debugging protocol.</returns>
        /// <exception cref="RuntimeEvaluateException">If a system exception occured evaluating the script.</exception>
        public WebInspectorResponse RuntimeEvaluate(string script)
        {
            return RuntimeEvaluate(script, _timeout);
        }

        /// <summary>
        /// Runs javascript inside of the browser context using the remote debugging protocol.
        /// </summary>
        /// <param name="script">The script to inject, must not be null.</param>
        /// <param name="timeout">Amount of time to wait for a response to the command.</param>
        /// <returns>Response from the debugging protocol.</returns>
        /// <exception cref="RuntimeEvaluateException">If a system exception occured evaluating the script.</exception>
        public WebInspectorResponse RuntimeEvaluate(string script, TimeSpan timeout)
        {
            // The script is escaped into a JSON string literal; without this, quotes or newlines
            // in the script would corrupt the command JSON.
            var scriptlet = HttpUtility.JavaScriptStringEncode(script);
            var command = $"\"method\": \"Runtime.evaluate\", \"params\": {{\"expression\": \"{scriptlet}\", \"returnByValue\" : true }}";

            var response = SendCommand(command, timeout);

            //
            // Example response from Spark JS API request
            // {"result":{"result":{
            //    "type":"object",
            //    "className":"Error",
            //    "description":"ReferenceError: 'doesNotExist' is not defined\n    at (Inspector.xml:1:8)",
            //    "objectId":"{\"injectedScriptId\":1,\"id\":1}"},
            // "wasThrown":true}}
            //
            if (response["result"] is Dictionary<string, object> resultContent)
            {
                // wasThrown is looked for next to "result" in the command result, matching the
                // example above.
                var wasException = response.ContainsKey("wasThrown") && (bool)response["wasThrown"];
                if (wasException)
                {
                    // Falls back to className when there is no description, then to the thrown
                    // value; if none is present, the message is empty.
                    if (!resultContent.TryGetValue("description", out object description))
                    {
                        if (!resultContent.TryGetValue("className", out description))
                        {
                            resultContent.TryGetValue("value", out description);
                        }
                    }

                    var message = description?.ToString() ?? string.Empty;
                    if (message.StartsWith("Error: ", StringComparison.OrdinalIgnoreCase))
                    {
                        // Strips the seven-character "Error: " prefix, e.g. "Error: bad id"
                        // becomes "bad id".
                        message = message.Substring(7);
                    }

                    throw new RuntimeEvaluateException(message);
                }
                else if (resultContent.ContainsKey("type"))
                {
                    return new WebInspectorResponse(resultContent);
                }
            }
            // Reached when the inner result is not a dictionary or carries no "type" key.
            throw new WebInspectorException($"Response returned from {_address} was invalid.");
        }

        /// <summary>
        /// Clears the log messages captured by the debugger implementation.
        /// </summary>
        /// <exception cref="WebInspectorDisconnectedException">If the web socket is disconnected.</exception>
        /// <exception cref="WebInspectorException">If the log could not be cleared.</exception>
        public void ClearLogMessages()
        {
            SendCommand("\"method\": \"Console.clearMessages\"");
        }

        /// <summary>
        /// Sends a command to the remote debugging endpoint.
        /// </summary>
        /// <param name="command">JSON command string without an id.</param>
        /// <returns>The result dictionary for the command, or throws if an error occurred.</returns>
        /// <exception cref="WebInspectorDisconnectedException">If the web socket is disconnected.</exception>
        /// <exception cref="WebInspectorException">If the debugger returned an error or the response data could not be deserialized.</exception>
        /// <exception cref="TimeoutException">If the debugger does not return a response within the specified time.</exception>
        public Dictionary<string, object> SendCommand(string command)
        {
            return SendCommand(command, _timeout);
        }

        /// <summary>
        /// Sends a command to the remote debugging endpoint.
        /// </summary>
        /// <param name="command">JSON command string without an id.</param>
        /// <param name="timeout">Amount of time to wait for a response to the command.</param>
        /// <returns>The result dictionary for the command.</returns>
        /// <exception cref="WebInspectorDisconnectedException">If the web socket is disconnected.</exception>
        /// <exception cref="WebInspectorException">If the debugger returned an error or the response data could not be deserialized.</exception>
        /// <exception cref="TimeoutException">If the debugger does not return a response before the specified timeout occurs.</exception>
        public Dictionary<string, object> SendCommand(string command, TimeSpan timeout)
        {
            if (_webSocket == null || (_webSocket.ReadyState != WebSocketState.Open))
            {
                Logger.Warn($"Web inspector socket is not connected to a remote endpoint. Socket state is {_webSocket?.ReadyState.ToString() ?? "NULL"}.");
                throw new WebInspectorDisconnectedException("Web inspector is not connected to a remote endpoint.");
            }

            // NOTE: Both these variables must be declared outside of functions PER the requirements of closures.
            Dictionary<string, object> response = null;
            string errorMessage = null;

            using (var commandCompleteEvent = new AutoResetEvent(false))
            // ReSharper disable AccessToModifiedClosure
            // ReSharper disable AccessToDisposedClosure
            {
                void errorHandler(object sender, ErrorEventArgs e)
                {
                    errorMessage = e.Message;
                    commandCompleteEvent.Set();
                }

                // The id is taken without synchronization, so concurrent callers on one instance
                // could receive the same id.
                var id = _commandId++;
                // Handlers are attached before sending so a fast reply is not missed; they are
                // detached before checking the result so they cannot fire after the wait handle is
                // disposed.
                _webSocket.OnMessage += MessageHandler;
                _webSocket.OnError += errorHandler;

                var request = $"{{\"id\": {id}, {command}}}";

                // Send the request to the remote debugging endpoint.
                _webSocket.Send(request);

                // The wait ends on the first signal, whether a success, a protocol error or a
                // socket error.
                var completed = commandCompleteEvent.WaitOne(timeout, true);

                _webSocket.OnMessage -= MessageHandler;
                _webSocket.OnError -= errorHandler;

                if (!completed)
                {
                    // We didn't get a response within the timeout interval.
                    throw new TimeoutException("Timed out waiting for command to complete.");
                }

                // Check for error conditions. If not error, then return our response.
                if (response == null)
                {
                    Logger.Warn($"Web inspector command error: {errorMessage}");
                    throw new WebInspectorException($"Error occurred executing command: {errorMessage}");
                }

                return response;

                void MessageHandler(object sender, MessageEventArgs e)
                {
                    try
                    {
                        var jsonResponse = _serializer.DeserializeObject(e.Data) as Dictionary<string, object>;
                        // Any message carrying an error completes the wait, even one whose id
                        // belongs to another command.
                        if (jsonResponse.ContainsKey("error"))
                        {
                            var error = jsonResponse["error"] as Dictionary<string, object>;
                            errorMessage = (string)error["message"];
                            commandCompleteEvent.Set();
                        }
                        else if (jsonResponse.ContainsKey("id") && (int)jsonResponse["id"] == id)
                        {
                            // A reply without a result object leaves response null, which the
                            // caller reports as an error.
                            response = jsonResponse["result"] as Dictionary<string, object>;
                            commandCompleteEvent.Set();
                        }
                    }
                    catch (InvalidOperationException ex)
                    {
                        errorMessage = ex.Message;
                        commandCompleteEvent.Set();
                    }
                }
            }
            // ReSharper restore AccessToModifiedClosure
        }

        /// <summary>
        /// Gets all inspectable pages on the given instance representing a remote debugging endpoint.
        /// </summary>
        /// <returns>All inspectable pages on the remote inspector endpoint.</returns>
        /// <exception cref="HttpException">If an HTTP error occurs when attempting to retrieve the page list.</exception>
        /// <exception cref="WebInspectorException">If the returned data from the inspector is in an unexpected format.</exception>
        public IEnumerable<WebInspectorPage> DiscoverInspectablePages()
        {
            var requestUrl = new UriBuilder(Uri.UriSchemeHttp, _address, _port, "pagelist.json").Uri;

            string response;

            try
            {
                var request = (HttpWebRequest)WebRequest.Create(requestUrl);
                // The proxy is disabled so the request goes straight to the device address.
                request.Proxy = null;
                response = HttpMessenger.ExecuteRequest(request).Body;
            }
            catch (WebException e)
            {
                throw new WebInspectorException($"Could not contact remote inspector server at {requestUrl}.", e);
            }

            try
            {
                var returnedPages = new List<WebInspectorPage>();
                // A reply that is not a JSON array makes debugPages null, and the foreach then
                // throws NullReferenceException, which is not caught here.
                var debugPages = _serializer.DeserializeObject(response) as object[];
                foreach (Dictionary<string, object> page in debugPages)
                {
                    try
                    {
                        returnedPages.Add(new WebInspectorPage(_address, _port, page));
                    }
                    catch (ArgumentException) { }
                }

                return returnedPages;
            }
            catch (InvalidOperationException e)
            {
                throw new WebInspectorException($"Invalid response from server at {requestUrl}.", e);
            }
        }

        /// <summary>
        /// Disconnects from the remote inspection endpoint.
        /// </summary>
        public void Dispose()
        {
            Disconnect();
        }
    }
}
