using System.Net;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// This class provides methods for configuring services for networking with devices.
    /// </summary>
    public static class NetworkConfiguration
    {
        /// <summary>
        /// Gets or sets a value indicating whether to globally allow all certificates for device comunication.
        /// </summary>
        public static bool AcceptAllCertificates { get; set; } = true;

        /// <summary>
        /// Gets or sets a value indicating whether to overload the default security protocol.
        /// </summary>
        public static bool AllowSecurityProtocolOverride { get; set; } = true;

        /// <summary>
        /// Gets or sets the service point manager protocol options to use when overriding the defaults.
        /// </summary>
        public static SecurityProtocolType SecurityProtocolOverrideValue { get; set; } =
            SecurityProtocolType.Ssl3 |
            SecurityProtocolType.Tls |
            SecurityProtocolType.Tls11 |
            SecurityProtocolType.Tls12;

        /// <summary>
        /// Configures the <see cref="ServicePointManager"/> to accept all certificates.
        /// </summary>
        public static void ConfigureCertificateAcceptance()
        {
            if (AcceptAllCertificates)
            {
                Logger.Trace("Configured service point manager to accept all certificates.");
                ServicePointManager.ServerCertificateValidationCallback = (sender, certificate, chain, sslPolicyErrors) => true;
            }
        }

        /// <summary>
        /// Overrides the default service point manager security protocol.
        /// </summary>
        public static void OverrideSecurityProtocol()
        {
            if (AllowSecurityProtocolOverride)
            {
                Logger.Trace($"Configured service point manager to allow security protocols {SecurityProtocolOverrideValue}.");
                ServicePointManager.SecurityProtocol = SecurityProtocolOverrideValue;
            }
        }
    }
}
