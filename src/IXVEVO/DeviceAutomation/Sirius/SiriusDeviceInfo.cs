namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Defines device information for Sirius devices.
    /// </summary>
    public sealed class SiriusDeviceInfo : IDeviceInfo
    {
        /// <summary>
        /// Gets the device's model name.
        /// </summary>
        public string ModelName { get; private set; }

        /// <summary>
        /// Gets the device's model number.
        /// </summary>
        public string ModelNumber { get; private set; }

        /// <summary>
        /// Gets the device's serial number.
        /// </summary>
        public string SerialNumber { get; private set; }

        /// <summary>
        /// Gets the device's firmware revision.
        /// </summary>
        public string FirmwareRevision { get; private set; }

        /// <summary>
        /// Gets the device's firmware date code.
        /// </summary>
        public string FirmwareDateCode { get; private set; }

        /// <summary>
        /// Gets the device's device id.
        /// </summary>
        public string DeviceId { get; private set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusDeviceInfo"/> class.
        /// </summary>
        private SiriusDeviceInfo()
        {
        }

        /// <summary>
        /// Retrieves the DeviceInfo for the Device.
        /// </summary>
        /// <param name="snmp">The SNMP object to use for retrieval.</param>
        /// <returns>The DeviceInfo for the device.</returns>
        internal static SiriusDeviceInfo Retrieve(Snmp snmp)
        {
            // Each property is read by its own SNMP request, in the order listed, so a failure
            // partway through throws before any instance is returned and no partially filled info
            // escapes.
            var deviceInfo = new SiriusDeviceInfo
            {
                ModelName = DeviceSnmp.GetModelName(snmp),
                ModelNumber = DeviceSnmp.GetModelNumber(snmp),
                SerialNumber = DeviceSnmp.GetSerialNumber(snmp),
                FirmwareRevision = DeviceSnmp.GetFirmwareRevision(snmp),
                FirmwareDateCode = DeviceSnmp.GetFirmwareDateCode(snmp),
                DeviceId = DeviceSnmp.GetDeviceId(snmp)
            };
            // The private constructor and private setters mean this method is the only way to
            // obtain an instance, and its values never change after retrieval.
            return deviceInfo;
        }
    }
}
