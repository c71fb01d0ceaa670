/*
 * Routes Oz Browser web service calls through one wrapper, so callers get the library's device
 * exceptions instead of WCF ones. Each handler logs the original exception first, then throws an
 * exception that names the device address.
 */
namespace IXVEVO.DeviceAutomation.Oz
{
    using System;
    using System.ServiceModel;
    using System.ServiceModel.Security;

    internal sealed partial class OzBrowserService
    {
        /// <summary>Calls the web service and translates WCF failures into the library's exceptions.</summary>
        /// <param name="action">The call to make.</param>
        /// <returns>The result of the call.</returns>
        private T CallService<T>(Func<OzBrowserClient, T> action)
        {
            // FaultException, the security exceptions and EndpointNotFoundException derive from
            // CommunicationException, so they must stay above its handler.
            try
            {
                // Reading Value creates the client on first use, inside the try, so failures while
                // creating it are translated as well.
                return action(this._ozBrowser.Value);
            }
            catch (FaultException ex)
            {
                this.LogException(ex);
                // The fault's message is kept, but the fault itself is not passed on as the inner
                // exception.
                throw new DeviceInvalidOperationException(ex.Message);
            }
            catch (MessageSecurityException ex)
            {
                this.LogException(ex);
                throw new DeviceSecurityException("Admin password for device at " + this._address + " is not valid.", ex);
            }
            catch (SecurityNegotiationException ex)
            {
                this.LogException(ex);
                // The address is kept, but the negotiation exception is not passed on as the inner
                // exception.
                throw new NetworkConfigurationException("Device at " + this._address + " does not have a trusted certificate.");
            }
            catch (TimeoutException ex)
            {
                this.LogException(ex);
                throw new DeviceCommunicationException("Oz Browser service at " + this._address + " did not respond.", ex);
            }
            catch (EndpointNotFoundException ex)
            {
                this.LogException(ex);
                // A missing endpoint is reported at once; no retry is attempted.
                throw new DeviceCommunicationException("Oz Browser service could not be found at " + this._address + ".", ex);
            }
            catch (CommunicationException ex)
            {
                this.LogException(ex);
                // This is reached only by communication failures that the more specific handlers
                // above did not catch.
                throw new DeviceCommunicationException("Oz Browser service at " + this._address + " could not be contacted.", ex);
            }
        }
    }
}
