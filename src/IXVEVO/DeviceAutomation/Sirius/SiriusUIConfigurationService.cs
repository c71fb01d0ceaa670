using IXVEVO.DeviceAutomation.Sirius.Rest;
using System;

namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Represents the service used to get information about Sirius UI Configuration.
    /// </summary>
    internal sealed partial class SiriusUIConfigurationService
    {
        private readonly string _address;
        private readonly string _adminPassword;
        private readonly Lazy<UIConfigurationClient> _uiConfigClient;

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusUIConfigurationService"/> class.
        /// </summary>
        /// <param name="address">The address of the device.</param>
        /// <param name="adminPassword">The administrator password for the device.</param>
        public SiriusUIConfigurationService(DeviceNetworkAddress address, string adminPassword)
        {
            // A null address is rejected at once, while a null password is kept and used as it is.
            _address = address?.StringAddress ?? throw new ArgumentNullException(nameof(address));
            _adminPassword = adminPassword;

            // The client is created lazily, so constructing this service sends no request.
            _uiConfigClient = new Lazy<UIConfigurationClient>(CreateUIConfigurationClient);

            // Certificate acceptance is configured before any REST request can be made.
            NetworkConfiguration.ConfigureCertificateAcceptance();
        }

        /// <summary>
        /// Creates the ui configuration client used for rest requests.
        /// </summary>
        /// <returns>The ui configuration client.</returns>
        private UIConfigurationClient CreateUIConfigurationClient()
        {
            var client = new UIConfigurationClient(_address, _adminPassword);
            return client;
        }

        /// <summary>
        /// Gets the device's UI vintage.
        /// </summary>
        /// <returns>The Device's UI Vintage.</returns>
        public SiriusVintage GetVintage()
        {
            // The device reports the vintage through its "themeId" UI attribute.
            var sVintage = GetUIAttribute("themeId");
            // The match ignores case, and a null attribute becomes an empty string, which never
            // parses.
            var vintageFlag = Enum.TryParse(sVintage ?? string.Empty, true, out SiriusVintage vintage);
            // An unknown or missing theme, including a device whose REST API cannot be reached,
            // falls back to SiriusVintage.Sirius.
            return vintageFlag ? vintage : SiriusVintage.Sirius;
        }

        /// <summary>
        /// Gets the device's workflow version.
        /// </summary>
        /// <returns>The device workflow version.</returns>
        public string GetUIVersion()
        {
            // This is null when the attribute is missing or the REST API cannot be reached.
            var version = GetUIAttribute("userInterfaceId");
            return version;
        }

        /// <summary>
        /// Gets the specified ui attribute from the device.
        /// </summary>
        /// <param name="attribute">The attribute value to retrieve.</param>
        /// <returns>The value of the attribute from the device.</returns>
        private string GetUIAttribute(string attribute)
        {
            string value = null;
            try
            {
                // All attributes are fetched on every call; nothing is cached between calls.
                var attributes = CallService(n => n.GetUIAttributes());
                // A missing key leaves value null and does not throw.
                attributes.TryGetValue(attribute, out value);
            }
            catch (DeviceCommunicationException)
            {
                // If we can't reach the rest API, that means it's an older vintage. We ignore this and just return the default value.
            }

            // Only DeviceCommunicationException becomes null here; any other exception still
            // propagates to the caller.
            return value;
        }

        /// <summary>
        /// Helper function to log exception on REST calls.
        /// </summary>
        /// <param name="ex">Exception to log.</param>
        private void LogException(Exception ex)
        {
            Logger.Error($"Call to Sirius UI Config at {_address} threw {ex.GetType().Name}: {ex.Message}", ex);
        }
    }
}
