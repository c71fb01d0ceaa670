/*
 * Chooses which Jedi device object to build for an address by asking the device's OXPd UI
 * Configuration service for its UI profile. Create makes one proxy call through CallProxy, which
 * logs WCF and HTTP failures and rethrows them as the library's device exceptions. It then matches
 * the profile's look-and-feel string against two fixed lists. The proxy client lives only for that
 * single call.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Net;
using System.Net.Http;
using System.ServiceModel;
using System.ServiceModel.Security;

using IXVEVO.DeviceAutomation.Jedi.Oxpd.UIConfiguration;


namespace IXVEVO.DeviceAutomation.Jedi
{
    internal sealed class JediDeviceFactory : IDeviceFactory
    {
        /// <summary>
        /// List.Contains compares strings ordinally and case-sensitively, so "wj2.6" would not
        /// match here and would fall through to Omni.
        /// </summary>
        private static readonly List<string> _windjammerLookAndFeel = new List<string> { "WJ1.5", "WJ2.1", "WJ2.6", "WJ2.7" };
        /// <summary>
        /// Only "WJ4.0" selects JediFourLineDevice.
        /// </summary>
        private static readonly List<string> _fourLineLookAndFeel = new List<string> { "WJ4.0" };


        /// <summary>
        /// Asks the OXPd UI Configuration service for the look-and-feel and builds the matching
        /// device: a Windjammer or four-line look-and-feel gives that device, anything else Omni.
        /// A service that does not answer throws DeviceCommunicationException, so a caller can try
        /// another family.
        /// </summary>
        public IDevice Create(DeviceConstructionParameterCollection parameters)
        {
            if (parameters == null) { throw new ArgumentNullException(nameof(parameters)); }

            string address = parameters.GetAddress().StringAddress;

            // No device exists yet to configure certificate acceptance, so it is done here before
            // the first HTTPS call.
            NetworkConfiguration.ConfigureCertificateAcceptance();

            // An authentication failure on this call (MessageSecurityException or an HTTP 401)
            // reaches the caller as DeviceSecurityException through CallProxy.
            var client = new OxpdUIConfigurationClient(address) { AdminPassword = parameters.GetAdminPassword() };
            UIProfile profile;
            try
            {
                profile = CallProxy(address, client.GetUIProfile);
            }
            finally
            {
                // Abort runs whether GetUIProfile returned or threw. The profile is only read
                // after this block, and only when the call succeeded.
                client.Abort();
            }

            // Checks run Windjammer first, then four-line, then fall back to Omni for any other
            // string, including null. For example, "WJ2.7" gives JediWindjammerDevice, "WJ4.0"
            // gives JediFourLineDevice and "WJ3.0" gives JediOmniDevice.
            if (_windjammerLookAndFeel.Contains(profile.LookAndFeel))
            {
                return new JediWindjammerDevice(parameters);
            }

            if (_fourLineLookAndFeel.Contains(profile.LookAndFeel))
            {
                return new JediFourLineDevice(parameters);
            }

            return new JediOmniDevice(parameters);
        }

        private static T CallProxy<T>(string address, Func<T> action)
        {
            // FaultException, MessageSecurityException, SecurityNegotiationException and
            // EndpointNotFoundException all derive from CommunicationException. The general
            // CommunicationException handler must stay last so these specific handlers get their
            // turn.
            try
            {
                return action.Invoke();
            }
            catch (FaultException ex)
            {
                LogException(address, ex);
                throw new DeviceInvalidOperationException(ex.Message);
            }
            catch (Exception ex) when (ex is MessageSecurityException || (ex as WebException)?.Response is HttpWebResponse response && response.StatusCode == HttpStatusCode.Unauthorized)
            {
                // The filter accepts a MessageSecurityException, or a WebException whose response
                // is an HTTP 401. Other WebExceptions match none of these handlers and propagate
                // unchanged.
                LogException(address, ex);
                throw new DeviceSecurityException("Admin password for device at " + address + " is not valid.", ex);
            }
            catch (SecurityNegotiationException ex)
            {
                LogException(address, ex);
                throw new NetworkConfigurationException("Device at " + address + " does not have a trusted certificate.");
            }
            catch (TimeoutException ex)
            {
                LogException(address, ex);
                // TimeoutException is not a CommunicationException, so it needs its own handler.
                throw new DeviceCommunicationException(
                    "OXPd UI Configuration service at " + address + " did not respond.", ex);
            }
            catch (EndpointNotFoundException ex)
            {
                LogException(address, ex);
                throw new DeviceCommunicationException(
                    "OXPd UI Configuration service could not be found at " + address + ".", ex);
            }
            catch (CommunicationException ex)
            {
                LogException(address, ex);
                throw new DeviceCommunicationException(
                    "OXPd UI Configuration service at " + address + " could not be contacted.", ex);
            }
        }

        private static void LogException(string address, Exception ex)
        {
            // Records the exception type name and message, with the exception itself, before the
            // caller throws the translated exception.
            Logger.Error("Call to OXPd UI Configuration service at " + address + " threw " + ex.GetType().Name
                + ": " + ex.Message, ex);
        }
    }
}
