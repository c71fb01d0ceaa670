/*
 * Represents a device reached by address with an optional admin password, reading its info and
 * status over SNMP. Every convenience constructor funnels into the parameter-collection
 * constructor, which resolves the address and password and creates one Snmp instance. The info and
 * status methods all query through that shared instance.
 */
using System;
using System.Diagnostics;
using System.Net;

namespace IXVEVO.DeviceAutomation.Phoenix
{
    [ DebuggerDisplay("Address = {Address}") ]
    public partial class PhoenixDevice : IDevice
    {
        public String Address { get; private set; }
        public String AdminPassword { get; private set; }
        public String FirmwareType { get { return "Phoenix"; } }
        public Snmp Snmp { get; private set; }

        public PhoenixDevice(String address) : this(address, null) { }
        public PhoenixDevice(IPAddress address) : this(address, null) { }
        /// <summary>
        /// The single-argument constructors pass a null admin password.
        /// </summary>
        public PhoenixDevice(String address, String adminPassword) : this(new DeviceConstructionParameterCollection(address, adminPassword)) { }
        public PhoenixDevice(IPAddress address, String adminPassword) : this(new DeviceConstructionParameterCollection(address, adminPassword)) { }

        public PhoenixDevice(DeviceConstructionParameterCollection parameters)
        {
            if( parameters == null ) throw new ArgumentNullException("parameters");

            var address = parameters.GetAddress();
            var adminPassword = parameters.GetAdminPassword();

            // Only the string form of the address is kept; the full address object goes to Snmp
            // below.
            this.Address = address.StringAddress;
            this.AdminPassword = adminPassword;

            this.Snmp = new Snmp(address, true);
        }

        public PhoenixDeviceInfo GetDeviceInfo()
        {
            var result = PhoenixDeviceInfo.Retrieve(this.Snmp);
            return result;
        }

        /// <summary>
        /// Explicit interface implementation delegates to the typed method, so IDevice callers
        /// still get a PhoenixDeviceInfo.
        /// </summary>
        IDeviceInfo IDevice.GetDeviceInfo()
        {
            var result = this.GetDeviceInfo();
            return result;
        }

        public DeviceStatus GetDeviceStatus()
        {
            var result = DeviceSnmp.GetDeviceStatus(this.Snmp);
            return result;
        }

        public PrinterStatus GetPrinterStatus()
        {
            var result = DeviceSnmp.GetPrinterStatus(this.Snmp);
            return result;
        }
    }
}
