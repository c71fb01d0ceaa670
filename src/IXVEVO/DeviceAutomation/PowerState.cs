namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// The power state of a device. Over SNMP the device reports the numbers below
    /// (see <see cref="DeviceSnmp.GetPowerState"/>); any other number reads as <see cref="None"/>.
    /// </summary>
    public enum PowerState
    {
        /// <summary>
        /// The state is unknown.
        /// </summary>
        None = 0,

        /// <summary>
        /// The device is awake.
        /// </summary>
        Awake = 1,

        /// <summary>
        /// The device is in power save mode.
        /// </summary>
        PowerSave = 2,

        /// <summary>
        /// The device is asleep.
        /// </summary>
        Sleep = 3,

        /// <summary>
        /// The device is in deep sleep.
        /// </summary>
        DeepSleep = 4
    }
}
