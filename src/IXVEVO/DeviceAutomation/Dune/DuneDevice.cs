/*
 * Connects to one Dune device by address and builds the helpers that talk to it. SNMP status and
 * identity queries go through a single Snmp object. One underware connection is shared by the
 * power, engine and UDW managers, and the power manager also gets the Snmp object. A QML test
 * server is asked for the UI type during construction, and that answer picks the control panel
 * implementation. DuneDeviceFactory builds devices from a parameter collection through the same
 * constructor.
 */
namespace IXVEVO.DeviceAutomation.Dune
{
    using System;
    using System.Diagnostics;
    using System.Diagnostics.CodeAnalysis;
    using System.Net;
    using Dune.UDW;
    using Dune.QmlTest;

    /// <summary>
    /// Implements a Jedi device automation device for a Dune MFP.
    /// </summary>
    [DebuggerDisplay("Address = {Address}")]
    public class DuneDevice : IDevice, IDisposable
    {
        /// <summary>
        /// One port serves the underware connection, the QML test server query and the chosen
        /// control panel.
        /// </summary>
        public const int DefaultQMLServerPort = 9103;

        public string Address { get; }

        public string AdminPassword { get; }

        public string FirmwareType => "Dune";

        public Snmp Snmp { get; }

        public DunePowerManager PowerManagement { get; }

        public DuneEngineManager EngineManagement { get; }

        public DuneUDWManager UDWManagement { get; }

        public IDuneControlPanel ControlPanel { get; }

        public DuneDevice(string address) : this(address, null)
        {
        }

        public DuneDevice(IPAddress address) : this(address, null)
        {
        }

        public DuneDevice(string address, string adminPassword) : this(new DeviceConstructionParameterCollection(address, adminPassword))
        {
        }

        public DuneDevice(IPAddress address, string adminPassword) : this(new DeviceConstructionParameterCollection(address, adminPassword))
        {
        }

        /// <summary>
        /// Every other constructor funnels here. It wraps a bare address and an optional admin
        /// password in a parameter collection.
        /// </summary>
        public DuneDevice(DeviceConstructionParameterCollection parameters)
        {
            if (parameters == null)
            {
                throw new ArgumentNullException(nameof(parameters));
            }

            var address = parameters.GetAddress();
            var adminPassword = parameters.GetAdminPassword();
            
            // Address keeps the string form of the parsed address, and every helper below connects
            // by that string except Snmp, which receives the parsed address object.
            this.Address = address.StringAddress;
            this.AdminPassword = adminPassword;
            
            this.Snmp = new Snmp(address);
            
            // This single underware instance is deliberately shared by three managers, so they all
            // use the same connection settings.
            var duneUDW = new DuneUnderware(this.Address, DefaultQMLServerPort, 60);
            this.PowerManagement = new DunePowerManager(this.Snmp, duneUDW);
            this.EngineManagement = new DuneEngineManager(duneUDW);
            this.UDWManagement = new DuneUDWManager(duneUDW);

            var qmlTestServer = new QmlTestServer(this.Address, DefaultQMLServerPort, 5);
            // The UI type is read only once, so ControlPanel stays fixed for the life of this
            // object even if the device UI changes later.
            var uiType = qmlTestServer.UIType();
            var uiTheme = qmlTestServer.UITheme();
            Logger.Debug("UI Type is " + uiType);

            // string.Equals is ordinal and case-sensitive, so "ProSelect" and "Workflow" must
            // match the device's reply exactly.
            if (uiType.Equals("ProSelect"))
            {
                this.ControlPanel = new ProSelectDialControlPanel(this.Address, DefaultQMLServerPort);
            }
            else if (uiType.Equals("Workflow"))
            {
                this.ControlPanel = new WorkflowControlPanel(this.Address, DefaultQMLServerPort);
            }
            else
            {
                // Any other UI type makes construction fail, and no DuneDevice exists for that
                // device.
                throw new NotImplementedException("Not supported UI Type : " + uiType);
            }
        }

        public DuneDeviceInfo GetDeviceInfo()
        {
            var deviceInfo = DuneDeviceInfo.Retrieve(this.Snmp, this.Address);
            return deviceInfo;
        }

        /// <summary>
        /// Explicit IDevice implementation that returns the same Dune-specific info typed as the
        /// interface.
        /// </summary>
        IDeviceInfo IDevice.GetDeviceInfo()
        {
            IDeviceInfo deviceInfo = this.GetDeviceInfo();
            return deviceInfo;
        }

        public DeviceStatus GetDeviceStatus()
        {
            var status = DeviceSnmp.GetDeviceStatus(this.Snmp);
            return status;
        }

        public PrinterStatus GetPrinterStatus()
        {
            var status = DeviceSnmp.GetPrinterStatus(this.Snmp);
            return status;
        }

        public void Dispose()
        {
            this.Dispose(true);
            // Suppressing finalization follows the standard dispose pattern, so a derived class
            // that adds a finalizer does not clean up twice.
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
            }
        }
    }

    /// <summary>
    /// The null check here raises the error from the factory itself before the device constructor
    /// is reached.
    /// </summary>
    sealed class DuneDeviceFactory : IDeviceFactory
    {
        public IDevice Create(DeviceConstructionParameterCollection parameters)
        {
            if (parameters == null)
            {
                throw new ArgumentNullException(nameof(parameters));
            }

            var device = new DuneDevice(parameters);
            return device;
        }
    }
}
