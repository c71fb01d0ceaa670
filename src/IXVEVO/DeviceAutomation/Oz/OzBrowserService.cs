namespace IXVEVO.DeviceAutomation.Oz
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.ServiceModel;

    /// <summary>Implements the Oz Browser web service.</summary>
    [SuppressMessage("Microsoft.Naming", "CA1711:IdentifiersShouldNotHaveIncorrectSuffix", Justification = "Service does end in Service.")]
    internal sealed partial class OzBrowserService
    {
        private readonly string _address;
        private readonly string _adminPassword;
        private readonly Lazy<OzBrowserClient> _ozBrowser;

        /// <summary>Initializes a new instance of the <see cref="OzBrowserService" /> class.</summary>
        /// <param name="address">The IP address of the device.</param>
        /// <param name="adminPassword">The administrator password of the device.</param>
        public OzBrowserService(DeviceNetworkAddress address, string adminPassword)
        {
            // A null address and an address whose StringAddress is null both raise
            // ArgumentNullException for address.
            string fullAddress = address?.StringAddress;
            if (fullAddress == null)
            {
                throw new ArgumentNullException(nameof(address));
            }

            this._address = fullAddress;
            // Not checked here; it is handed to the client when the client is first created.
            this._adminPassword = adminPassword;
            // The client is built on first use, so constructing the service makes no network call.
            // Lazy's default mode lets only one thread build it.
            this._ozBrowser = new Lazy<OzBrowserClient>(this.CreateOzBrowserClient);
            // Runs before any client exists, because the client is only created on the first call.
            NetworkConfiguration.ConfigureCertificateAcceptance();
        }

        /// <summary>
        ///     Accepts JavaScript source as a string to be executed by the Oz Browser in the context of the
        ///     specified UIContext.
        /// </summary>
        /// <param name="uiContextId">
        ///     The UI context ID to which the script is sent. The
        ///     script needs to be executed on the Shell UIContext ID.
        /// </param>
        /// <param name="script">The script to be executed on the Shell.</param>
        /// <returns>The result of executing the JavaScript.</returns>
        public string ExecuteJavaScript(string uiContextId, string script)
        {
            string returnValue = this.CallService(n => n.ExecuteJavaScript(uiContextId, script));
            return returnValue;
        }

        /// <summary>
        ///     Accepts JavaScript source as a string to be executed by the Oz Browser in the context of the specified
        ///     UIContext with a wait for an idle state.
        /// </summary>
        /// <param name="uiContextId">
        ///     The UI context ID to which the script is sent. The
        ///     script needs to be executed on the Shell UIContext ID.
        /// </param>
        /// <param name="script">The script to be executed on the Shell.</param>
        /// <param name="browserIdleWaitTime">The time to wait for the browser to reach an idle state.</param>
        /// <returns>The result of executing the JavaScript.</returns>
        public string ExecuteJavaScript(string uiContextId, string script, TimeSpan browserIdleWaitTime)
        {
            // Each call of this local function is a separate service request.
            string getBrowserState()
            {
                return this.CallService(n => n.GetBrowserState());
            }

            Logger.Trace("Waiting for OXPd Test service to report browser idle state.");
            // A false result means "Idle" was not seen within browserIdleWaitTime.
            bool hasBrowserIdled = Wait.ForEquals(getBrowserState, "Idle", browserIdleWaitTime);

            if (hasBrowserIdled == false)
            {
                // After a timeout, only a "Loading" state throws. Any other state falls through,
                // and the script runs anyway. This check is one more request after the wait.
                if (getBrowserState() == "Loading")
                {
                    throw new DeviceInvalidOperationException(string.Format(
                            "Browser of device at {0} did not reach an idle state within {1}.",
                            this._address,
                            browserIdleWaitTime));
                }
            }

            // Goes through the overload without a wait, so the script runs exactly once.
            string returnValue = this.ExecuteJavaScript(uiContextId, script);
            return returnValue;
        }

        #region Common methods
        /// <summary>
        /// Called at most once, by the Lazy. If it throws, Lazy caches the exception and every
        /// later use rethrows it.
        /// </summary>
        private OzBrowserClient CreateOzBrowserClient()
        {
            OzBrowserClient returnValue = new OzBrowserClient(this._address, this._adminPassword);
            return returnValue;
        }

        /// <summary>Logs an exception thrown calling the web service.</summary>
        /// <param name="ex">The exception that was thrown.</param>
        private void LogException(Exception ex)
        {
            // The text holds the type name and message; the exception itself is passed along for
            // the full details.
            Logger.Error(
                    string.Concat("Call to Oz Browser service at ", this._address, " threw ", ex.GetType().Name, ": ", ex.Message),
                    ex);
        }
        #endregion
    }
}
