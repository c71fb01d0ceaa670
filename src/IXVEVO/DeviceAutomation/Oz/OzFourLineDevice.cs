namespace IXVEVO.DeviceAutomation.Oz
{
  using System;
  using System.Net;

  /// <summary>
  /// Represents an actual IXVEVO Oz 4-line device.
  /// </summary>
  [System.Diagnostics.DebuggerDisplay("Address = {Address}")]
  public class OzFourLineDevice : OzDevice
  {
    /// <summary>
    /// The device control panel.
    /// </summary>
    /// <remarks>
    /// <para>This object can only identify and interpret on-screen
    /// widgets in applications that use the IXVEVO Widget Kit and 
    /// that properly implement the IXVEVO Widget Jack 2 API.</para>
    /// </remarks>
    public OzFourLineControlPanel ControlPanel { get; }

    /// <summary>
    /// Creates a new instance of <see cref="OzFourLineDevice"/>.
    /// </summary>
    /// <param name="address">The IP address or hostname of the device.</param>
    public OzFourLineDevice(string address) : this(address, null)
    { }

    /// <summary>
    /// Creates a new instance of <see cref="OzFourLineDevice"/>.
    /// </summary>
    /// <param name="address">The IP address of the device.</param>
    public OzFourLineDevice(IPAddress address) : this(address, null)
    { }

    /// <summary>
    /// Creates a new instance of <see cref="OzFourLineDevice"/>.
    /// </summary>
    /// <param name="address">The IP address or hostname of the device.</param>
    /// <param name="adminPassword">The admin password of the device.</param>
    public OzFourLineDevice(string address, string adminPassword) : this(new DeviceConstructionParameterCollection(address, adminPassword))
    { }

    /// <summary>
    /// Creates a new instance of <see cref="OzFourLineDevice"/>.
    /// </summary>
    /// <param name="address">The IP address of the device.</param>
    /// <param name="adminPassword">The admin password of the device.</param>
    public OzFourLineDevice(IPAddress address, string adminPassword) : this(new DeviceConstructionParameterCollection(address, adminPassword))
    { }

    /// <summary>
    /// Creates a new instance of <see cref="OzFourLineDevice"/>.
    /// </summary>
    /// <param name="parameters">Additional parameters used to construct the device.</param>
    public OzFourLineDevice(DeviceConstructionParameterCollection parameters) : base(parameters)
    {
      if (parameters == null)
      {
        throw new ArgumentNullException(nameof(parameters));
      }
      
      // The address is read again because the base class keeps only its string form, and the panel
      // needs the DeviceNetworkAddress.
      DeviceNetworkAddress address = parameters.GetAddress();
      string adminPassword = parameters.GetAdminPassword();
      // Passes the base Snmp, so the panel and PowerManagement share one connection object.
      ControlPanel = new OzFourLineControlPanel(address, Snmp, adminPassword);
    }
  }
}
