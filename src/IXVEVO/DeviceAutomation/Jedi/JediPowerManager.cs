using System;

namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// Device power control using Jedi web services and SNMP.
    /// </summary>
    public sealed class JediPowerManager
    {
        #region Fields

        private readonly JediWebServices _webServices;
        private readonly Snmp _snmp;

        #endregion

        #region Constructors

        /// <summary>
        /// Initialize an instance of the <see cref="JediPowerManager"/> class.
        /// </summary>
        /// <param name="webServices">
        /// A <see cref="JediWebServices"/> instance representing the device.
        /// </param>
        /// <param name="snmp">
        /// A <see cref="Snmp"/> instance representing the device.
        /// </param>
        internal JediPowerManager(JediWebServices webServices, Snmp snmp)
        {
            // Both dependencies are required; a null one fails here rather than at the first power
            // call.
            _webServices = webServices ?? throw new ArgumentNullException(nameof(webServices));
            _snmp = snmp ?? throw new ArgumentNullException(nameof(snmp));
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Wakes the device.
        /// </summary>
        public void Wake()
        {
            Logger.Debug($"Waking device at {_snmp.Address}.");
            // The value 1 is written to the device's sleep mode status over SNMP; no check is made
            // that the device actually woke.
            DeviceSnmp.SetSleepModeStatus(_snmp, 1);
        }

        /// <summary>
        /// Get the power state of the device.
        /// </summary>
        /// <returns>
        /// The <see cref="PowerState"/> of the device.
        /// </returns>
        public PowerState GetPowerState()
        {
            // The state is read over SNMP; the web services are not used here.
            var state = DeviceSnmp.GetPowerState(_snmp);

            return state;
        }

        /// <summary>
        /// Gets the time interval the device will be inactive before entering sleep/powersave mode.
        /// </summary>
        /// <returns>
        /// The time interval the device will be inactive before entering sleep/powersave mode.
        /// </returns>
        public TimeSpan GetInactivityTimeout()
        {
            const string serviceName = "uiconfiguration";
            const string serviceUrn = "urn:hp:imaging:con:service:uiconfiguration:UIConfigurationService:ServiceDefaults";
            var ticket = _webServices.GetDeviceTicket(serviceName, serviceUrn);
            // The explicit int conversion throws if the ticket element is missing or not an
            // integer, so a device without this setting fails rather than returning zero.
            var inactivitySeconds = (int)ticket.FindElement("InactivityTimeoutInSeconds");
            var timeout = TimeSpan.FromSeconds(inactivitySeconds);

            return timeout;
        }

        /// <summary>
        /// Reboots the device.
        /// </summary>
        public void Reboot()
        {
            Logger.Debug($"Rebooting device at {_snmp.Address}.");
            // Reboot, NVRAM reset and factory reset share one SNMP call and differ only in the
            // code passed: 4, 5 and 6.
            DeviceSnmp.GeneralReset(_snmp, 4);
        }

        /// <summary>
        /// Resets the device to NVRAM settings.
        /// </summary>
        public void ResetToNvram()
        {
            Logger.Debug($"Performing NVRAM on device at {_snmp.Address}.");
            DeviceSnmp.GeneralReset(_snmp, 5);
        }

        /// <summary>
        /// Resets the device to factory default settings.
        /// </summary>
        public void ResetToFactoryDefaults()
        {
            Logger.Debug($"Performing Reset to Factory Defaults on device at {_snmp.Address}.");
            // This code wipes device settings, so callers should expect admin password and
            // configuration to return to defaults.
            DeviceSnmp.GeneralReset(_snmp, 6);
        }

        #endregion
    }
}
