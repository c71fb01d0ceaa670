namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// Creates the devices of one family.
    /// </summary>
    public interface IDeviceFactory
    {
        /// <summary>
        /// Creates the device described by the specified parameters.
        /// </summary>
        /// <param name="parameters">Parameters required to construct the device.</param>
        /// <returns>The device.</returns>
        IDevice Create(DeviceConstructionParameterCollection parameters);
    }
}
