namespace IXVEVO.DeviceAutomation.Dune
{
    /// <summary>
    /// Device Power Manager (CC only Power Management)
    /// </summary>
    public sealed class DunePowerManager
    {
        /// <summary>
        /// All power state reads and the wake request go through this SNMP session; its address is
        /// also what the log lines report.
        /// </summary>
        private readonly Snmp _snmp;
        /// <summary>
        /// Held as dynamic so the mainApp member chains below bind at run time; a misspelled member
        /// fails only when the call runs.
        /// </summary>
        private dynamic _udw;

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="snmp">The snmp.</param>
        /// <param name="udw">The udw.</param>
        internal DunePowerManager(Snmp snmp, UDW.DuneUnderware udw)
        {
            _snmp = snmp ?? throw new System.ArgumentNullException("snmp");
            _udw = udw ?? throw new System.ArgumentNullException("udw");
        }

        /// <summary>
        /// Wake the device up.
        /// </summary>
        public void Wake()
        {
            Logger.Debug(string.Format("Waking device at {0}.", _snmp.Address));
            DeviceSnmp.SetSleepModeStatus(_snmp, 1);
        }

        /// <summary>
        /// Gets the device's current power state.
        /// </summary>
        /// <returns></returns>
        public PowerState GetPowerState()
        {
            return DeviceSnmp.GetPowerState(_snmp);
        }

        /// <summary>
        /// Reboots the device.
        /// </summary>
        public void Reboot()
        {
            Logger.Debug(string.Format("Rebooting device at {0}.", _snmp.Address));
            try
            {
                // Any failure from the shutdown call is swallowed, so the caller cannot tell
                // whether the reboot request reached the device.
                _udw.mainApp.SystemScheduler.shutdown(1);
            }
            catch (System.Exception)
            {
            }
        }
        /// <summary>
        /// ResetType
        /// </summary>
        public enum ResetValue
        {
            /// <summary>
            /// The numeric values are passed unchanged to performReset, so reordering or
            /// renumbering these members changes which reset runs.
            /// </summary>
            UserSettingReset = 1,
            UserDataReset = 2,
            FactoryDataReset = 3,
            FullFactoryDataReset = 4
        }

        /// <summary>
        /// Resets the device.
        /// </summary>
        /// <param name="resetValue">EDeviceReset value used to preform the resetValue.</param>
        public void Reset(ResetValue resetValue)
        {
            Logger.Debug(string.Format("Performing {0} on device.", resetValue.GetDescription()));
            try
            {
                // Failures are swallowed here too, so a rejected or unknown reset type leaves no
                // trace beyond the debug line above.
                _udw.mainApp.ResetManager.performReset((int)resetValue);
            }
            catch (System.Exception)
            {
            }
        }
        /// <summary>
        /// Gets the Current activity State.
        /// </summary>
        /// <returns></returns>
        public PowerState GetCurrentactivityState()
        {
            try
            {
                string stringInfo = (string)_udw.mainApp.ActivityMonitor.getCurrentState();
                // Expects at least two space-separated tokens with an integer second token, e.g.
                // "state 2" gives 2; anything shorter or non-numeric throws and ends in
                // PowerState.None.
                int integerValue = int.Parse(stringInfo.Split(' ')[1]);

                switch (integerValue)
                {
                    case 0:
                        return PowerState.Awake;

                    case 1:
                        return PowerState.PowerSave;

                    case 2:
                        return PowerState.Sleep;

                    case 3:
                        return PowerState.DeepSleep;

                    // Codes outside 0 to 3 map to None, the same value returned on a parse or call
                    // failure, so None cannot separate an unknown state from an error.
                    default:
                        return PowerState.None;
                }
            }
            catch (System.Exception ex)
            {
                Logger.Debug("Error in GetCurrentactivityState:- " + ex.Message);
                return PowerState.None;
            }
        }
    }
}
