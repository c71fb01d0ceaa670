namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// A device of any family.
    /// </summary>
    public interface IDevice
    {
        /// <summary>
        /// Gets the address of the device.
        /// </summary>
        string Address { get; }

        /// <summary>
        /// Gets the name of the device's firmware family.
        /// </summary>
        string FirmwareType { get; }

        /// <summary>
        /// Gets device hardware/firmware information.
        /// </summary>
        /// <returns>The device information.</returns>
        IDeviceInfo GetDeviceInfo();
    }
}
