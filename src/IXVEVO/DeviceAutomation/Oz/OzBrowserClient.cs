namespace IXVEVO.DeviceAutomation.Oz
{
    using System;
    using System.ServiceModel;
    
    /// <summary>Implements the client for the Oz Browser web service on the device.</summary>
    internal sealed class OzBrowserClient : ClientBase<IOzBrowser>
    {
    
        /// <summary>Initializes a new instance of the <see cref="OzBrowserClient" /> class.</summary>
        /// <param name="address">The IP address of the device.</param>
        /// <param name="adminPassword">The administrator password of the device.</param>
        public OzBrowserClient(string address, string adminPassword) :
            base(new BsiHttpBinding(SecurityMode.Transport), BuildEndpointAddress(address))
        {
            // Used only in log lines.
            this.Address = address;
            // The user name is fixed; only the password varies per device.
            this.ClientCredentials.UserName.UserName = "admin";
            // Sent with a binding built in transport security mode, so the credentials travel over
            // HTTPS.
            this.ClientCredentials.UserName.Password = adminPassword;
        }
        #region Properties
        /// <summary>Gets the hostname or IP address of the device.</summary>
        public string Address { get; }
        #endregion

        /// <summary>Builds the endpoint address of the service on the device.</summary>
        /// <param name="address">The IP address of the device.</param>
        /// <returns>The endpoint address.</returns>
        private static EndpointAddress BuildEndpointAddress(string address)
        {
            if (address == null)
            {
                throw new ArgumentNullException(nameof(address));
            }

            // Only the host comes from address; the https scheme, port 7627 and the service path
            // are fixed.
            UriBuilder uriBuilder = new UriBuilder(Uri.UriSchemeHttps, address, 7627, "hp/device/webservices/OXPd/TestService");
            EndpointAddress returnValue = new EndpointAddress(uriBuilder.Uri);
            return returnValue;
        }

        #region Service methods
        /// <summary>
        ///     This method accepts JavaScript source as a string to be executed by the Oz Browser in the context of the
        ///     specified UIContext.
        /// </summary>
        /// <param name="uiContextId">
        ///     The UI context ID to which the script is sent. If the script needs to be executed on the Gallery
        ///     application, the UI context ID is "Shell". If the script is to be executed on the web page hosted by the browser,
        ///     the UIContext ID is "Browser".
        /// </param>
        /// <param name="script">JavaScript code to be executed in the Browser application on the device.</param>
        /// <returns>The result of running the JavaScript.</returns>
        public string ExecuteJavaScript(string uiContextId, string script)
        {
            // The full script text goes into the trace log, so long scripts make long log lines.
            this.LogMethodCall(new object[] { uiContextId, script });

            // The result comes back as a plain string; nothing here inspects it or maps script
            // errors to exceptions.
            string returnValue = this.Channel.ExecuteJavaScript(uiContextId, script);
            return returnValue;
        }

        /// <summary>Returns the state of the Oz Browser.</summary>
        /// <returns>The state of the Oz Browser.</returns>
        public string GetBrowserState()
        {
            this.LogMethodCall();

            string returnValue = this.Channel.GetBrowserState();
            return returnValue;
        }
        #endregion
        
        private void LogMethodCall(object[] parameters = null, [System.Runtime.CompilerServices.CallerMemberName] string methodName = null)
        {
            Logger.Trace("Oz Browser call to " + this.Address + ": " + Logger.BuildMethodCall(methodName, parameters));
        }
    }
}
