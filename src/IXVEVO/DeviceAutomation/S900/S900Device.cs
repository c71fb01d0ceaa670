/*
 * Represents an S900 device reached over SNMP. Every public constructor funnels into the
 * parameter-collection constructor, which resolves the address and admin password. That
 * constructor also creates one Snmp session shared by info, status and module queries. Connected
 * modules are not read until ConnectedModules is first used, and RefreshConnectedModules updates
 * that same collection in place.
 */
using System;
using System.Net;
using System.Diagnostics;

namespace IXVEVO.DeviceAutomation.S900
{
    [DebuggerDisplay("Address = {Address}")]
    public class S900Device : IDevice, IDisposable
    {
        private readonly ConnectedModuleManager _connectedModuleManager;

        public string Address { get; }

        public string AdminPassword { get; }

        public string FirmwareType => "S900";

        public Snmp Snmp { get; }

        public ConnectedModuleCollection ConnectedModules => _connectedModuleManager.ConnectedModules;

        /// <summary>
        /// The admin password stays null when these shorter overloads are used.
        /// </summary>
        public S900Device(string address) : this(address, null)
        { }

        public S900Device(IPAddress address) : this(address, null)
        { }

        public S900Device(string address, string adminPassword) : this(new DeviceConstructionParameterCollection(address, adminPassword))
        { }

        public S900Device(IPAddress address, string adminPassword) : this(new DeviceConstructionParameterCollection(address, adminPassword))
        { }

        public S900Device(DeviceConstructionParameterCollection parameters)
        {
            if (parameters == null)
            {
                throw new ArgumentNullException(nameof(parameters));
            }

            var deviceNetworkAddress = parameters.GetAddress();
            var adminPassword = parameters.GetAdminPassword();

            // Address keeps the string form of the resolved address, whichever overload supplied
            // it.
            Address = deviceNetworkAddress.StringAddress;
            AdminPassword = adminPassword;

            Snmp = new Snmp(deviceNetworkAddress);

            // The manager shares this Snmp instance, so module queries go to the same device.
            _connectedModuleManager = new ConnectedModuleManager(Snmp);
        }

        public S900DeviceInfo GetDeviceInfo()
        {
            var result = S900DeviceInfo.Retrieve(Snmp);
            return result;
        }

        /// <summary>
        /// The explicit interface member returns the typed S900DeviceInfo through the IDeviceInfo
        /// view.
        /// </summary>
        IDeviceInfo IDevice.GetDeviceInfo()
        {
            IDeviceInfo result = GetDeviceInfo();
            return result;
        }

        public DeviceStatus GetDeviceStatus()
        {
            var result = DeviceSnmp.GetDeviceStatus(Snmp);
            return result;
        }

        public PrinterStatus GetPrinterStatus()
        {
            var result = DeviceSnmp.GetPrinterStatus(Snmp);
            return result;
        }

        public void RefreshConnectedModules()
        {
            _connectedModuleManager.RefreshModules();
        }

        #region IDispoable

        /// <inheritdoc />
        public void Dispose()
        {
            // Derived classes release resources by overriding Dispose(bool), which does nothing
            // here. SuppressFinalize then skips any finalizer a subclass declares.
            Dispose(disposing: true);
            GC.SuppressFinalize(this);
        }

        /// <inheritdoc />
        protected virtual void Dispose(bool disposing)
        { }

        #endregion IDispoable
    }
}
