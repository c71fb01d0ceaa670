namespace IXVEVO.DeviceAutomation.Oz
{
  /// <summary>
  /// Describes information about an Oz device.
  /// </summary>
  public sealed class OzDeviceInfo : IDeviceInfo
  {
    /// <summary>
    /// Gets the model name of the device.
    /// </summary>
    public string ModelName { get; private set; }

    /// <summary>
    /// Gets the model number of the device.
    /// </summary>
    public string ModelNumber { get; private set; }

    /// <summary>
    /// Gets the serial number of the device.
    /// </summary>
    public string SerialNumber { get; private set; }

    /// <summary>
    /// Gets the installed firmware revision of the device.
    /// </summary>
    public string FirmwareRevision { get; private set; }

    /// <summary>
    /// Gets the installed firmware date code of the device.
    /// </summary>
    public string FirmwareDateCode { get; private set; }

    /// <summary>
    /// Gets the device ID of the device.
    /// </summary>
    public string DeviceId { get; private set; }

    /// <summary>
    /// Private, so instances come only from Retrieve.
    /// </summary>
    private OzDeviceInfo()
    { }

    internal static OzDeviceInfo Retrieve(Snmp snmp)
    {
      // Six separate SNMP reads, so the values can come from slightly different moments. If any
      // read throws, no object is returned.
      OzDeviceInfo info = new OzDeviceInfo()
      {
        ModelName = DeviceSnmp.GetModelName(snmp),
        ModelNumber = DeviceSnmp.GetModelNumber(snmp),
        SerialNumber = DeviceSnmp.GetSerialNumber(snmp),
        FirmwareRevision = DeviceSnmp.GetFirmwareRevision(snmp),
        FirmwareDateCode = DeviceSnmp.GetFirmwareDateCode(snmp),
        DeviceId = DeviceSnmp.GetDeviceId(snmp)
      };

      return info;
    }
  }
}
