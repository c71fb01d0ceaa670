using System;


namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// Hardware/firmware information for JEDI based devices.
    /// </summary>
    public sealed class JediDeviceInfo : IDeviceInfo
    {
        /// <summary>
        /// Gets the model name of the device (e.g. "IXVEVO Color LaserJet Managed MFP E87650ht").
        /// </summary>
        /// <value>
        /// The model name of the device.
        /// </value>
        public string ModelName { get; private set; }

        /// <summary>
        /// Gets the model number of the device (e.g. "7PT25A").
        /// </summary>
        /// <value>
        /// The model number of the device.
        /// </value>
        public string ModelNumber { get; private set; }

        /// <summary>
        /// Gets the device's serial number.
        /// </summary>
        /// <value>
        /// The serial number.
        /// </value>
        public string SerialNumber { get; private set; }

        /// <summary>
        /// Gets the device's firmware revision.
        /// </summary>
        /// <value>
        /// The firmware revision.
        /// </value>
        public string FirmwareRevision { get; private set; }

        /// <summary>
        /// Gets the device's firmware date.
        /// </summary>
        /// <value>
        /// The firmware date.
        /// </value>
        public string FirmwareDateCode { get; private set; }

        /// <summary>
        /// Gets the device's ID. This is the MIBII System Object ID (sysObjectId) in string format of "A.B.C.D"
        /// </summary>
        public string DeviceId { get; private set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="JediDeviceInfo"/> class.
        /// </summary>
        private JediDeviceInfo()
        { }

        /// <summary>
        /// Makes six separate SNMP reads in initializer order. If any read throws, no object is
        /// returned and the later reads are not made.
        /// </summary>
        internal static JediDeviceInfo Retrieve(Snmp snmp)
        {
            // The private constructor and private setters mean instances come only from here and
            // never change afterwards.
            JediDeviceInfo info = new JediDeviceInfo
            {
                ModelName = DeviceSnmp.GetModelName(snmp),
                ModelNumber = DeviceSnmp.GetModelNumber(snmp),
                SerialNumber = DeviceSnmp.GetSerialNumber(snmp),
                FirmwareRevision = DeviceSnmp.GetFirmwareRevision(snmp),
                FirmwareDateCode = DeviceSnmp.GetFirmwareDateCode(snmp),
                DeviceId = DeviceSnmp.GetDeviceId(snmp),
            };

            return info;
        }
    }
}
