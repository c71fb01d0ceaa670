namespace IXVEVO.DeviceAutomation.Oz
{
  using System;
  using System.Net;

  /// <summary>
  /// Represents an actual IXVEVO Oz device.
  /// </summary>
  [System.Diagnostics.DebuggerDisplay("Address = {Address}")]
  public class OzDevice : IDevice, IDisposable
  {
    /// <summary>
    /// The IP address or hostname of the device.
    /// </summary>
    public string Address { get; }

    /// <summary>
    /// The admin password of the device.
    /// </summary>
    public string AdminPassword { get; }

    /// <summary>
    /// The firmware type of the device.
    /// </summary>
    public string FirmwareType
    {
      get
      {
        // A fixed value that both subclasses inherit.
        return "Oz";
      }
    }

    /// <summary>
    /// The SNMP connection used by the device, if it already exists.
    /// </summary>
    public Snmp Snmp { get; }

    /// <summary>
    /// Provides methods for putting the device into low-power state, changing the power policy.
    /// </summary>
    public OzPowerManager PowerManagement { get; }

    /// <summary>
    /// Creates a new instance of <see cref="OzDevice"/>.
    /// </summary>
    /// <param name="address">The IP address or hostname of the device.</param>
    public OzDevice(string address) : this(address, null)
    { }

    /// <summary>
    /// Creates a new instance of <see cref="OzDevice"/>.
    /// </summary>
    /// <param name="address">The IP address of the device.</param>
    public OzDevice(IPAddress address) : this(address, null)
    { }

    /// <summary>
    /// Creates a new instance of <see cref="OzDevice"/>.
    /// </summary>
    /// <param name="address">The IP address or hostname of the device.</param>
    /// <param name="adminPassword">The admin password of the device.</param>
    public OzDevice(string address, string adminPassword) : this(new DeviceConstructionParameterCollection(address, adminPassword))
    { }

    /// <summary>
    /// Creates a new instance of <see cref="OzDevice"/>.
    /// </summary>
    /// <param name="address">The IP address of the device.</param>
    /// <param name="adminPassword">The admin password of the device.</param>
    public OzDevice(IPAddress address, string adminPassword) : this(new DeviceConstructionParameterCollection(address, adminPassword))
    { }

    /// <summary>
    /// Creates a new instance of <see cref="OzDevice"/>.
    /// </summary>
    /// <param name="parameters">Additional parameters used to construct the device.</param>
    public OzDevice(DeviceConstructionParameterCollection parameters)
    {
      if (parameters == null)
      {
        throw new ArgumentNullException(nameof(parameters));
      }
      
      DeviceNetworkAddress address = parameters.GetAddress();
      string adminPassword = parameters.GetAdminPassword();

      // Keeps the string form, even when the device is built from an IPAddress.
      Address = address.StringAddress;
      AdminPassword = adminPassword;

      // One Snmp per device, shared with PowerManagement and, in OzFourLineDevice, with the
      // control panel. It is built here so the subclass constructor can already use the Snmp
      // property.
      Snmp = new Snmp(address);

      PowerManagement = new OzPowerManager(Snmp);
    }

    /// <summary>
    /// Gets information about the device.
    /// </summary>
    /// <returns>A <see cref="OzDeviceInfo"/> object containing information about the device.</returns>
    public OzDeviceInfo GetDeviceInfo()
    {
      OzDeviceInfo info = OzDeviceInfo.Retrieve(Snmp);
      return info;
    }

    /// <summary>
    /// An explicit implementation lets IDevice callers get IDeviceInfo, while OzDevice callers get
    /// the concrete OzDeviceInfo.
    /// </summary>
    IDeviceInfo IDevice.GetDeviceInfo()
    {
      IDeviceInfo info = GetDeviceInfo();
      return info;
    }

    /// <summary>
    /// Gets the device status.
    /// </summary>
    /// <returns>The device status.</returns>
    public DeviceStatus GetDeviceStatus()
    {
      DeviceStatus status = DeviceSnmp.GetDeviceStatus(Snmp);
      return status;
    }

    /// <summary>
    /// Gets the printer status.
    /// </summary>
    /// <returns>The printer status.</returns>
    public PrinterStatus GetPrinterStatus()
    {
      PrinterStatus status = DeviceSnmp.GetPrinterStatus(Snmp);
      return status;
    }

    /// <summary>
    /// Releases all resource used by this object.
    /// </summary>
    public void Dispose()
    {
      // Dispose(bool) is empty here, so cleanup belongs in overrides. No finalizer is declared in
      // this class.
      Dispose(true);
      GC.SuppressFinalize(this);
    }

    /// <summary>
    /// Releases all resources used by this object.
    /// </summary>
    /// <param name="disposing">Indicates whether the Dispose method was called.</param>
    protected virtual void Dispose(bool disposing)
    {
    }
  }
}
