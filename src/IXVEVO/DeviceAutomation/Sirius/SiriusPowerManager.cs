using System;
using IXVEVO.DeviceAutomation.Sirius.Rest;

namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Represents the ability to manage the power for a Sirius device.
    /// </summary>
    public sealed partial class SiriusPowerManager
    {
        private readonly string _address;
        private readonly string _adminPassword;
        private readonly Snmp _snmp;
        private readonly Lazy<ProductActionsClient> _productActionsClient;

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusPowerManager"/> class.
        /// </summary>
        /// <param name="address">The address of the device.</param>
        /// <param name="adminPassword">The administrator password for the device.</param>
        /// <param name="snmp">The Snmp object used to support power operations.</param>
        internal SiriusPowerManager(DeviceNetworkAddress address, string adminPassword, Snmp snmp)
        {
            // Only the string form of the address is kept; a null address fails here, before the
            // client is set up.
            _address = address?.StringAddress ?? throw new ArgumentNullException(nameof(address));
            // The password may be null and is passed to the client unchanged.
            _adminPassword = adminPassword;
            _snmp = snmp ?? throw new ArgumentNullException(nameof(snmp));

            // The REST client is created on first use, so building a power manager sends no
            // request, and a Wake that uses only SNMP never creates one.
            _productActionsClient = new Lazy<ProductActionsClient>(CreateProductActionsClient);

            // This runs on every construction, before any REST call is made.
            NetworkConfiguration.ConfigureCertificateAcceptance();
        }

        /// <summary>
        /// Creates the product actions client used for rest requests.
        /// </summary>
        /// <returns>The product actions client.</returns>
        private ProductActionsClient CreateProductActionsClient()
        {
            var client = new ProductActionsClient(_address, _adminPassword);
            return client;
        }

        /// <summary>
        /// Wake the device from sleep.
        /// </summary>
        public void Wake()
        {
            Logger.Debug($"Waking device at {_snmp.Address}.");
            // Writing 1 to the sleep mode status over SNMP is what wakes the device; this path
            // never uses the REST client.
            DeviceSnmp.SetSleepModeStatus(_snmp, 1);
        }

        /// <summary>
        /// Reboot the device.
        /// </summary>
        public void Reboot()
        {
            Logger.Debug($"Rebooting device at {_snmp.Address}.");
            CallService(n => n.Reboot());
        }

        /// <summary>
        /// Performs a partial reset on the device.
        /// </summary>
        public void PartialReset()
        {
            Logger.Debug($"Performing Partial Reset on device at {_snmp.Address}.");
            // The reset only takes effect on the next boot, so the reboot must follow it, and the
            // reset request must come first.
            CallService(n => n.ResetOnNextBoot());
            Reboot();
        }

        /// <summary>
        /// Restore the device to factory settings.
        /// </summary>
        public void RestoreFactorySettings()
        {
            Logger.Debug($"Invoking Restore Factory Settings on device at {_snmp.Address}.");
            // Unlike PartialReset, this method does not request a reboot.
            CallService(n => n.FactoryDefaults());
        }

        /// <summary>
        /// Helper function to log exception on REST calls.
        /// </summary>
        /// <param name="ex">Exception to log.</param>
        private void LogException(Exception ex)
        {
            // The message names the address and the exception type so failures on different
            // devices can be told apart in the log.
            Logger.Error($"Call to Sirius Product Actions at {_address} threw {ex.GetType().Name}: {ex.Message}", ex);
        }
    }
}
