namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Firmware generation of the device.
    /// </summary>
    public enum SiriusVintage
    {
        /// <summary>
        /// Unknown is 0, so an unset value never reads as a named generation.
        /// </summary>
        Unknown = 0,
        Latte = 1,
        Chai = 2,
        Mocha = 3,
        /// <summary>
        /// The generation of a device that reports no known theme.
        /// </summary>
        Sirius = 4
    }
}
