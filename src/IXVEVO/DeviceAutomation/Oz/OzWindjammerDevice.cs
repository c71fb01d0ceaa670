/*
 * Builds a device whose ControlPanel is tied to the device's address, admin password and inherited
 * SNMP session. The four convenience constructors all funnel into the parameter-collection
 * constructor. The base constructor runs first, so Snmp is already available when the panel is
 * created.
 */
using System;
using System.Net;

namespace IXVEVO.DeviceAutomation.Oz
{
    public class OzWindjammerDevice : OzDevice
    {
        public OzWindjammerControlPanel ControlPanel { get; }

        /// <summary>
        /// No admin password is given, so null flows down to the control panel's browser service.
        /// </summary>
        public OzWindjammerDevice(string address) : this(address, null)
        {
        }

        public OzWindjammerDevice(IPAddress address) : this(address, null)
        {
        }

        public OzWindjammerDevice(string address, string adminPassword) : this(new DeviceConstructionParameterCollection(address, adminPassword))
        {
        }

        public OzWindjammerDevice(IPAddress address, string adminPassword) : this(new DeviceConstructionParameterCollection(address, adminPassword))
        {
        }

        public OzWindjammerDevice(DeviceConstructionParameterCollection parameters) : base(parameters)
        {
            if (parameters == null)
            {
                throw new ArgumentNullException("parameters");
            }
            DeviceNetworkAddress deviceAddress = parameters.GetAddress();
            string adminPassword = parameters.GetAdminPassword();
            ControlPanel = new OzWindjammerControlPanel(deviceAddress, Snmp, adminPassword);
        }
    }
}
