/*
 * Drives power actions on a device over SNMP: wake, reboot, two kinds of reset, and reading or
 * writing an inactivity timeout held on the device in milliseconds. Every action goes through the
 * one Snmp session given at construction, either directly or through DeviceSnmp helpers.
 */
using System;

namespace IXVEVO.DeviceAutomation.Oz
{
    public sealed class OzPowerManager
    {
        private const string _inactivityTimeoutOid = "1.3.6.1.4.1.11.2.3.9.4.2.1.5.1.31.0";

        private readonly Snmp _snmp;

        internal OzPowerManager(Snmp snmp) 
        {
            _snmp = snmp ?? throw new ArgumentNullException("snmp");
        }

        public void Wake() 
        {
            Logger.Debug("Waking device at " + _snmp.Address + ".");
            DeviceSnmp.SetSleepModeStatus(_snmp, 1);
        }

        public TimeSpan GetInactivityTimeout() 
        {
            // The device reports whole milliseconds, so a value of 90000 comes back as a TimeSpan
            // of 1.5 minutes.
            int timeoutMs = _snmp.Get<int>(_inactivityTimeoutOid);
            TimeSpan timeout = TimeSpan.FromMilliseconds(timeoutMs);
            return timeout;
        }

        public void SetInactivityTimeout(TimeSpan timeout) 
        {
            // The cast drops fractional milliseconds, so 2500.7 ms is sent as 2500.
            int timeoutMs = (int)timeout.TotalMilliseconds;
            try
            {
                _snmp.Set(_inactivityTimeoutOid, timeoutMs);
            }
            catch (SnmpException)
            {
                // When the device rejects the value, callers see an argument error on timeout.
                throw new ArgumentOutOfRangeException("timeout", timeout, "Timeout is not within the allowable range for the device.");
            }
        }

        public void Reboot() 
        {
            Logger.Debug("Rebooting device at " + _snmp.Address + ".");
            DeviceSnmp.GeneralReset(_snmp, 4);
        }

        public void ResetToNvram() 
        {
            Logger.Debug("Performing NVRAM on device at " + _snmp.Address + ".");
            DeviceSnmp.GeneralReset(_snmp, 5);
        }

        public void ResetToFactoryDefaults() 
        {
            Logger.Debug("Performing Reset to Factory Defaults on device at " + _snmp.Address + ".");
            DeviceSnmp.GeneralReset(_snmp, 6);
        }
    }
}
