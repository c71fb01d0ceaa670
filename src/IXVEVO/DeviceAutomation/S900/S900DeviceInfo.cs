using System;
using System.Linq;

namespace IXVEVO.DeviceAutomation.S900
{
    /// <summary>
    /// Represents a snapshot of device information at the time of creation. E.g. the
    /// firmware revision returned will not be updated if a new device is downloaded.
    /// </summary>
    public sealed class S900DeviceInfo : IDeviceInfo
    {
        private const string _serialNumberOid = "1.3.6.1.2.1.43.5.1.1.17.1";
        private const string _firmwareRevisionOid = "1.3.6.1.2.1.43.15.1.1.6.1.1";

        public string ModelName { get; private set; }

        public string SerialNumber { get; private set; }

        public string FirmwareRevision { get; private set; }

        private S900DeviceInfo()
        { }

        internal static S900DeviceInfo Retrieve(Snmp snmp)
        {
            // The three values come from separate SNMP reads, so they may reflect slightly
            // different moments.
            var info = new S900DeviceInfo
            {
                ModelName = DeviceSnmp.GetModelName(snmp),
                SerialNumber = DeviceSnmp.GetInfo(snmp, _serialNumberOid),
                FirmwareRevision = DeviceSnmp.GetInfo(snmp, _firmwareRevisionOid)
            };

            return info;
        }

        #region IDeviceInfo

        /// <summary>
        /// The last space-separated word of the model name, so "Alpha Beta 500" gives "500". A null
        /// model name throws here.
        /// </summary>
        string IDeviceInfo.ModelNumber => ModelName.Split(' ').Last();

        /// <summary>
        /// Not provided; always null.
        /// </summary>
        string IDeviceInfo.FirmwareDateCode => null;

        #endregion IDeviceInfo
    }
}
