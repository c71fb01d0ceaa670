/*
 * Holds an identity snapshot of a Dune device. Model name, model number, serial number and device
 * ID come from SNMP, while firmware revision and date code come from CDM queries by address. The
 * private constructor means instances come only from Retrieve, and the values stay fixed once the
 * object is built.
 */
namespace IXVEVO.DeviceAutomation.Dune
{
    public sealed class DuneDeviceInfo : IDeviceInfo
    {
        public string ModelName { get; private set; }
        public string ModelNumber { get; private set; }
        public string SerialNumber { get; private set; }
        public string FirmwareRevision { get; private set; }
        public string FirmwareDateCode { get; private set; }
        public string DeviceId { get; private set; }

        private DuneDeviceInfo()
        {
        }

        /// <summary>
        /// Each property is fetched by its own call during initialization, so a single failing
        /// query prevents the whole object from being returned.
        /// </summary>
        internal static DuneDeviceInfo Retrieve(Snmp snmp, string address)
        {
            var info = new DuneDeviceInfo()
            {
                ModelName = DeviceSnmp.GetModelName(snmp),
                ModelNumber = DeviceSnmp.GetModelNumber(snmp),
                SerialNumber = DeviceSnmp.GetSerialNumber(snmp),
                FirmwareRevision = DeviceCdm.GetFirmwareRevision(address),
                FirmwareDateCode = DeviceCdm.GetFirmwareDateCode(address),
                DeviceId = DeviceSnmp.GetDeviceId(snmp)
            };

            return info;
        }
    }
}
