namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// The status of a device, with the values of hrDeviceStatus (HOST-RESOURCES-MIB).
    /// A value the device does not define reads as <see cref="None"/>.
    /// </summary>
    public enum DeviceStatus
    {
        /// <summary>
        /// No status was read.
        /// </summary>
        None = 0,

        /// <summary>
        /// The status is unknown.
        /// </summary>
        Unknown = 1,

        /// <summary>
        /// The device is running.
        /// </summary>
        Running = 2,

        /// <summary>
        /// The device is running with a warning.
        /// </summary>
        Warning = 3,

        /// <summary>
        /// The device is testing.
        /// </summary>
        Testing = 4,

        /// <summary>
        /// The device is down.
        /// </summary>
        Down = 5
    }
}
