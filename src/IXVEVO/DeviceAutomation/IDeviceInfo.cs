namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// Hardware and firmware information of a device.
    /// </summary>
    public interface IDeviceInfo
    {
        /// <summary>
        /// Gets the device model name.
        /// </summary>
        string ModelName { get; }

        /// <summary>
        /// Gets the device model number.
        /// </summary>
        string ModelNumber { get; }

        /// <summary>
        /// Gets the device serial number.
        /// </summary>
        string SerialNumber { get; }

        /// <summary>
        /// Gets the firmware revision.
        /// </summary>
        string FirmwareRevision { get; }

        /// <summary>
        /// Gets the firmware date code.
        /// </summary>
        string FirmwareDateCode { get; }
    }
}
