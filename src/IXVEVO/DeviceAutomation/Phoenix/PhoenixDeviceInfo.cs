namespace IXVEVO.DeviceAutomation.Phoenix
{
    /// <summary>
    /// Stores device information retrieved from Phoenix SNMP interface.
    /// </summary>
    public sealed class PhoenixDeviceInfo : IDeviceInfo
    {
        /// <summary>
        /// Gets the device model name.
        /// </summary>
        public string ModelName { get; private set; }

        /// <summary>
        /// Gets the device model number.
        /// </summary>
        public string ModelNumber { get; private set; }

        /// <summary>
        /// Gets the device serial number.
        /// </summary>
        public string SerialNumber { get; private set; }

        /// <summary>
        /// Gets the device firmware date code.
        /// </summary>
        public string FirmwareDateCode { get; private set; }

        /// <summary>
        /// Gets the device ID.
        /// </summary>
        public string DeviceId { get; private set; }

        /// <summary>
        /// The constructor is private so that instances come only from Retrieve, which fills every
        /// property at once.
        /// </summary>
        private PhoenixDeviceInfo()
        {
        }

        /// <summary>
        /// Makes one SNMP query for each property, in the order listed. An exception from any of
        /// these queries propagates, and no partial object is returned.
        /// </summary>
        internal static PhoenixDeviceInfo Retrieve(Snmp snmp)
        {
            var deviceInfo = new PhoenixDeviceInfo
            {
                ModelName = DeviceSnmp.GetModelName(snmp),
                ModelNumber = DeviceSnmp.GetModelNumber(snmp),
                SerialNumber = DeviceSnmp.GetSerialNumber(snmp),
                FirmwareDateCode = DeviceSnmp.GetFirmwareDateCode(snmp),
                DeviceId = DeviceSnmp.GetDeviceId(snmp),
            };

            return deviceInfo;
        }

        /// <summary>
        /// The explicit interface implementation exposes the firmware date code as the revision, so
        /// IDeviceInfo callers see the same string as FirmwareDateCode.
        /// </summary>
        string IDeviceInfo.FirmwareRevision => FirmwareDateCode;
    }
}
