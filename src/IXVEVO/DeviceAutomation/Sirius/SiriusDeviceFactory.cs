/*
 * Chooses which device wrapper to build for an address. It first asks the UI configuration service
 * for a UI version string and maps "UIV3" and "UIV2" to their wrappers. For any other result it
 * reads the device id over SNMP and decides by its trailing dot-separated segments, falling back
 * to a plain SiriusDevice.
 */
using System;
using IXVEVO.DeviceAutomation.Dune;

namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Builds instances of a Sirius device.
    /// </summary>
    internal sealed class SiriusDeviceFactory : IDeviceFactory
    {
        /// <summary>
        /// Construct a device wrapper.
        /// </summary>
        /// <param name="parameters">Device construction parameters.</param>
        /// <returns>Device wrapper instance</returns>
        public IDevice Create(DeviceConstructionParameterCollection parameters)
        {
            if (parameters == null)
            {
                throw new ArgumentNullException(nameof(parameters));
            }

            var address = parameters.GetAddress();
            var adminPassword = parameters.GetAdminPassword();

            var siriusUIConfigurationService = new SiriusUIConfigurationService(address, adminPassword);
            var UIVersion = siriusUIConfigurationService.GetUIVersion();

            switch (UIVersion)
            {
                case "UIV3":
                    return new SiriusUIv3Device(parameters);
                case "UIV2":
                    return new SiriusUIv2Device(parameters);
                default:
                    Snmp snmpObj = new Snmp(address, true);
                    string deviceId = DeviceSnmp.GetDeviceId(snmpObj);
                    string[] DeviceArr = deviceId.Split('.');
                    int count = DeviceArr.Length - 1;
                    Logger.Debug("the value of devideId = " + DeviceArr[count]);
                    if (DeviceArr[count] == "124" || (count > 0 && DeviceArr[count - 1] == "124"))
                    {
                        return new SiriusUIv3Device(parameters);
                    }
                    else if (DeviceArr[count] == "46")
                    {
                        return new SiriusUIv2Device(parameters);
                    }
                    else if (DeviceArr[count] == "5")
                    {
                        Logger.Debug("Initializing the instance of Dune device based on the Id");
                        return new DuneDevice(parameters);
                    }
                    else
                    {
                        // Any id whose trailing segments match none of the checks above gets the
                        // base Sirius wrapper.
                        return new SiriusDevice(parameters);
                    }
            }
           
        }
    }
}
