namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// A named value used to construct a device.
    /// </summary>
    public abstract class DeviceConstructionParameter
    {
        /// <summary>
        /// Gets the parameter name.
        /// </summary>
        public abstract string Name { get; }

        /// <summary>
        /// Gets the parameter value.
        /// </summary>
        public abstract object Value { get; }
    }
}
