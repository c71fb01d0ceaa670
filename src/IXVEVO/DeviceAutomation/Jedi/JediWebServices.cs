using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.ServiceModel;
using System.ServiceModel.Security;
using System.Xml.Linq;
using IXVEVO.DeviceAutomation.Jedi.WebServices;

namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// Provides a wrapper class for official Jedi web services.
    /// </summary>
    public sealed class JediWebServices
    {
        #region Constants

        /// <summary>
        /// Only endpoints on these two ports are reported as supported endpoints.
        /// </summary>
        private const int _httpsPort = 7627;
        private const int _httpPort = 57627;

        private const string _deviceTargetServiceUrn = "urn:hp:imaging:con:service:devicetarget:DeviceTargetService";
        private const string _metadataResourceUrn = "urn:hp:imaging:con:service:Metadata";

        #endregion

        #region Fields

        private readonly string _address;
        private readonly string _adminPassword;

        #endregion

        #region Constructors

        /// <summary>
        /// Initialize an instance of the <see cref="JediWebServices"/> class.
        /// </summary>
        /// <param name="address">The network address of the device.</param>
        /// <param name="adminPassword">The device's admin password, or null to use the default password.</param>
        internal JediWebServices(DeviceNetworkAddress address, string adminPassword)
        {
            _address = address?.StringAddress ?? throw new ArgumentNullException(nameof(address));
            _adminPassword = adminPassword;
            // Devices usually present certificates that are not chained to a trusted root; this
            // must run before any call over the HTTPS port.
            NetworkConfiguration.ConfigureCertificateAcceptance();
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the locale for which to invoke Jedi services.
        /// </summary>
        public string Locale { get; set; } = "en-US";

        #endregion

        #region Public Methods

        /// <summary>
        /// Gets a collection of web service endpoints that the device supports.
        /// </summary>
        /// <returns>A readonly collection of device supported web service endpoints.</returns>
        public IEnumerable<string> GetDeviceEndpoints()
        {
            XElement xHosted = WSTransferGet("devicetarget", _deviceTargetServiceUrn);

            // The device lists its hosted services under "localhost"; swapping in the real address
            // makes the endpoints reachable from this machine. Note this is a plain text replace
            // over the whole document.
            if (!_address.EndsWith("localhost", StringComparison.OrdinalIgnoreCase))
            {
                xHosted = XElement.Parse(xHosted.ToString().Replace("localhost", _address));
            }

            var namespaces = GetNamespaces(xHosted);
            IEnumerable<string> endpoints;

            try
            {
                // Only hosted entries whose Types mention "Resource" are kept. The namespace
                // lookups throw when the response lacks the expected prefix; that is caught below.
                endpoints = xHosted
                    .Descendants(namespaces["wsdp"] + "Hosted")
                    .Where(n => n.Elements().Any(m => m.Name.Equals(namespaces["wsdp"] + "Types")
                        && m.Value.Contains("Resource")))
                    .SelectMany(n => n.Descendants(namespaces["wsa"] + "Address"))
                    .Where(n => IsSupportedEndpoint(n.Value))
                    .Select(n => n.Value);
            }
            catch (KeyNotFoundException)
            {
                endpoints = Enumerable.Empty<string>();
            }

            // ToList forces the lazy query inside this method, so the returned collection is fixed
            // and a missing prefix surfaces here rather than on enumeration. Note: the catch above
            // only covers building the query, not this evaluation.
            IEnumerable<string> results = new ReadOnlyCollection<string>(endpoints.ToList());

            return results;
        }

        /// <summary>
        /// Gets a collection of web service resource URNs that the device supports for a specific endpoint.
        /// </summary>
        /// <param name="endpoint">The web service endpoint through which to get resource URNs.</param>
        /// <returns>A readonly collection of device supported web service resource URNs.</returns>
        public IEnumerable<string> GetEndpointUrns(string endpoint)
        {
            XElement xUrns = WSTransferGet(endpoint, _metadataResourceUrn);
            var namespaces = GetNamespaces(xUrns);
            IEnumerable<string> results;

            try
            {
                // The query needs the bsi, wsp and wsman prefixes declared in the response; a
                // missing one throws KeyNotFoundException when the dictionary is indexed.
                results = xUrns
                    .Descendants(namespaces["bsi"] + "Resource")
                    .Descendants(namespaces["wsp"] + "Policy")
                    .SelectMany(n => n.Descendants(namespaces["wsman"] + "ResourceURI"))
                    .Select(n => n.Value);
            }
            catch (KeyNotFoundException)
            {
                results = Enumerable.Empty<string>();
            }

            IEnumerable<string> urns = new ReadOnlyCollection<string>(results.ToList());

            return urns;
        }

        /// <summary>
        /// Gets a <see cref="WebServiceTicket"/> from the specified endpoint using a WS*-Transfer 'Get' operation.
        /// </summary>
        /// <param name="endpoint">The endpoint to contact.</param>
        /// <param name="urn">The unique resource name of the ticket.</param>
        /// <returns>A <see cref="WebServiceTicket"/> instance.</returns>
        public WebServiceTicket GetDeviceTicket(string endpoint, string urn)
        {
            var response = WSTransferGet(endpoint, urn);

            return response;
        }

        /// <summary>
        /// Gets a <see cref="WebServiceTicket"/> from the specified endpoint using a WS*-Transfer 'Get' operation.
        /// </summary>
        /// <param name="endpoint">The endpoint to contact.</param>
        /// <param name="urn">The unique resource name of the ticket.</param>
        /// <param name="selectorName">The ticket selector key.</param>
        /// <param name="selectorValue">The ticket selector value.</param>
        /// <returns>A <see cref="WebServiceTicket"/> instance.</returns>
        public WebServiceTicket GetDeviceTicket(string endpoint, string urn, string selectorName, string selectorValue)
        {
            var response = WSTransferGet(endpoint, urn, selectorName, selectorValue);

            return response;
        }

        /// <summary>
        /// Places the specified <see cref="WebServiceTicket"/> to the specified endpoint using a WS*-Transfer
        /// 'Put' operation.
        /// </summary>
        /// <param name="endpoint">The endpoint to contact.</param>
        /// <param name="urn">The unique resource name of the ticket.</param>
        /// <param name="body">The <see cref="WebServiceTicket"/> to PUT.</param>
        /// <returns>The modified <see cref="WebServiceTicket"/> that the device returns, or <c>null</c>.</returns>
        public WebServiceTicket PutDeviceTicket(string endpoint, string urn, WebServiceTicket body)
        {
            // This overload always performs the follow-up Get and returns the device's copy of the
            // ticket.
            var response = WSTransferPutThenGet(endpoint, urn, body);

            return response;
        }

        /// <summary>
        /// Places the specified <see cref="WebServiceTicket"/> to the specified endpoint using a WS*-Transfer
        /// 'Put' operation.
        /// </summary>
        /// <param name="endpoint">The endpoint to contact.</param>
        /// <param name="urn">The unique resource name of the ticket.</param>
        /// <param name="body">The <see cref="WebServiceTicket"/> to PUT.</param>
        /// <param name="selectorName">The ticket selector key.</param>
        /// <param name="selectorValue">The ticket selector value.</param>
        /// <returns>The modified <see cref="WebServiceTicket"/> that the device returns, or <c>null</c>.</returns>
        public WebServiceTicket PutDeviceTicket(
            string endpoint,
            string urn,
            WebServiceTicket body,
            string selectorName,
            string selectorValue)
        {
            var response = WSTransferPutThenGet(endpoint, urn, selectorName, selectorValue, body);

            return response;
        }

        /// <summary>
        /// Places the specified <see cref="WebServiceTicket"/> to the specified endpoint using a WS*-Transfer
        /// 'Put' operation.
        /// </summary>
        /// <param name="endpoint">The endpoint to contact.</param>
        /// <param name="urn">The unique resource name of the ticket.</param>
        /// <param name="body">The <see cref="WebServiceTicket"/> to PUT.</param>
        /// <param name="getResult">
        /// If <c>true</c>, a subsequent 'Get' operation will be performed and the result returned.
        /// </param>
        /// <returns>The modified <see cref="WebServiceTicket"/> that the device returns, or <c>null</c>.</returns>
        public WebServiceTicket PutDeviceTicket(string endpoint, string urn, WebServiceTicket body, bool getResult)
        {
            WebServiceTicket response;
            if (getResult)
            {
                response = WSTransferPutThenGet(endpoint, urn, body);
            }
            else
            {
                WSTransferPut(endpoint, urn, body);
                // Without the follow-up Get nothing is read back, so callers receive null.
                response = null;
            }

            return response;
        }

        /// <summary>
        /// Places the specified <see cref="WebServiceTicket"/> to the specified endpoint using a WS*-Transfer
        /// 'Put' operation.
        /// </summary>
        /// <param name="endpoint">The endpoint to contact.</param>
        /// <param name="urn">The unique resource name of the ticket.</param>
        /// <param name="body">The <see cref="WebServiceTicket"/> to PUT.</param>
        /// <param name="selectorName">The ticket selector key.</param>
        /// <param name="selectorValue">The ticket selector value.</param>
        /// <param name="getResult">
        /// If <c>true</c>, a subsequent 'Get' operation will be performed and the result returned.
        /// </param>
        /// <returns>The modified <see cref="WebServiceTicket"/> that the device returns, or <c>null</c>.</returns>
        public WebServiceTicket PutDeviceTicket(
            string endpoint,
            string urn,
            WebServiceTicket body,
            string selectorName,
            string selectorValue,
            bool getResult)
        {
            WebServiceTicket response;
            if (getResult)
            {
                response = WSTransferPutThenGet(endpoint, urn, selectorName, selectorValue, body);
            }
            else
            {
                WSTransferPut(endpoint, urn, selectorName, selectorValue, body);
                response = null;
            }

            return response;
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Maps each declared prefix to its namespace, with the default namespace under an empty
        /// key. Duplicate prefixes across the document keep the first declaration found.
        /// </summary>
        private static Dictionary<string, XNamespace> GetNamespaces(XElement xElement)
        {
            var namespaces = xElement
                .DescendantsAndSelf()
                .Attributes()
                .Where(n => n.IsNamespaceDeclaration)
                .GroupBy(n => n.Name.Namespace == XNamespace.None ? string.Empty : n.Name.LocalName, n => XNamespace.Get(n.Value))
                .ToDictionary(n => n.Key, n => n.First());
            return namespaces;
        }

        private static bool IsSupportedEndpoint(string endpoint)
        {
            var unsupportedEndpoints = new List<string>
            {
                "MEX",
                "OXPd",
                "addressbook/mtom",
                "fim/download",
            };

            // An endpoint is rejected if any listed fragment occurs anywhere in its text,
            // case-sensitive.
            var isSupported = unsupportedEndpoints.Any(n => endpoint.Contains(n)) == false;
            if (isSupported)
            {
                // A malformed endpoint makes the Uri constructor throw; it is not treated as
                // unsupported.
                var uri = new Uri(endpoint);
                isSupported = uri.Port == _httpPort || uri.Port == _httpsPort;
            }

            return isSupported;
        }

        private WebServiceTicket WSTransferGet(string serviceName, string urn)
        {
            var response = new WebServiceTicket(WSTransferExecute(serviceName, urn, client => client.Get(urn, Locale), false));

            return response;
        }

        private WebServiceTicket WSTransferGet(string serviceName, string urn, string selectorName, string selectorValue)
        {
            var response = new WebServiceTicket(
                WSTransferExecute(serviceName, urn, client => client.Get(urn, Locale, selectorName, selectorValue), true));

            return response;
        }

        private void WSTransferPut(string serviceName, string urn, WebServiceTicket body)
        {
            WSTransferExecute(serviceName, urn, client => client.Put(urn, Locale, body), false);
        }

        private void WSTransferPut(string serviceName, string urn, string selectorName, string selectorValue, WebServiceTicket body)
        {
            WSTransferExecute(serviceName, urn, client => client.Put(urn, Locale, selectorName, selectorValue, body), true);
        }

        private WebServiceTicket WSTransferPutThenGet(string serviceName, string urn, WebServiceTicket body)
        {
            var response = new WebServiceTicket(WSTransferExecute(
                serviceName,
                urn,
                client =>
                {
                    client.Put(urn, Locale, body);
                    var getResponse = client.Get(urn, Locale);

                    return getResponse;
                },
                false));

            return response;
        }

        private WebServiceTicket WSTransferPutThenGet(
            string serviceName,
            string urn,
            string selectorName,
            string selectorValue,
            WebServiceTicket body)
        {
            var response = new WebServiceTicket(WSTransferExecute(
                serviceName,
                urn,
                client =>
                {
                    client.Put(urn, Locale, selectorName, selectorValue, body);
                    var getResponse = client.Get(urn, Locale, selectorName, selectorValue);

                    return getResponse;
                },
                true));

            return response;
        }

        /// <summary>
        /// Opens a fresh client per call and maps WCF failures to device-level exceptions. The
        /// selector flag lets a fault that mentions selectors be reported as a missing selector
        /// only when none was sent.
        /// </summary>
        private XElement WSTransferExecute(
            string serviceName,
            string urn,
            Func<WSTransferClient, XElement> action,
            bool selectorSupplied)
        {
            using (var client = new WSTransferClient(_address, serviceName))
            {
                // Every call authenticates as the admin user; a null password is passed through
                // unchanged.
                client.UserName = "admin";
                client.Password = _adminPassword;

                try
                {
                    return action(client);
                }
                catch (FaultException ex)
                {
                    LogException(ex);
                    // The match is on the fault's message text; a device that words it differently
                    // yields the general invalid operation exception.
                    var selectorProblem = ex.Message.Contains("selectors") && !selectorSupplied;
                    if (selectorProblem)
                    {
                        throw new WebServicesSelectorRequiredException(
                            $"Endpoint '{serviceName}' and URN '{urn}' requires selector key and value.",
                            ex);
                    }

                    // The original fault is not attached as the inner exception; only its message
                    // carries over.
                    throw new WebServicesInvalidOperationException(ex.Message);
                }
                catch (MessageSecurityException ex)
                {
                    LogException(ex);
                    throw new DeviceSecurityException(
                        $"Admin password for device at {_address} is not valid.",
                        ex);
                }
                catch (SecurityNegotiationException ex)
                {
                    LogException(ex);
                    // This exception carries no inner exception; the original detail is only in
                    // the log.
                    throw new NetworkConfigurationException(
                        $"Device at {_address} does not have a trusted certificate.");
                }
                catch (TimeoutException ex)
                {
                    LogException(ex);
                    throw new DeviceCommunicationException(
                        $"Jedi WS* Transfer service at {_address} did not respond.",
                        ex);
                }
                catch (EndpointNotFoundException ex)
                {
                    LogException(ex);
                    throw new DeviceCommunicationException(
                        $"Jedi WS* Transfer service could not be found at {_address}.",
                        ex);
                }
                catch (CommunicationException ex)
                {
                    LogException(ex);
                    throw new DeviceCommunicationException(
                        $"Jedi WS* Transfer service at {_address} could not be contacted.",
                        ex);
                }
            }
        }

        private void LogException(Exception ex)
        {
            Logger.Error($"Call to Jedi WS* at {_address} threw {ex.GetType().Name}: {ex.Message}", ex);
        }

        #endregion
    }
}
