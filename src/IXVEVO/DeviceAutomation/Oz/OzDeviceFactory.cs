/*
 * Chooses the concrete device class by reading the device ID over SNMP and looking it up in two
 * fixed lists. An ID in the first list gives OzWindjammerDevice, an ID in the second gives
 * OzFourLineDevice, and any other ID gives a plain OzDevice. The probe uses its own Snmp instance,
 * which is not passed on; the chosen constructor receives only the parameters.
 */
namespace IXVEVO.DeviceAutomation.Oz
{
  using System;
  using System.Collections.Generic;

  /// <summary>
  /// Creates instances of <see cref="IDevice"/>.
  /// </summary>
  internal sealed class OzDeviceFactory : IDeviceFactory
  {
    /// <summary>
    /// Creates a device.
    /// </summary>
    /// <param name="parameters">Additional parameters required to construct the device.</param>
    /// <returns>A device.</returns>
    public IDevice Create(DeviceConstructionParameterCollection parameters)
    {
      if (parameters == null)
      {
        throw new ArgumentNullException(nameof(parameters));
      }
      
      DeviceNetworkAddress address = parameters.GetAddress();
      Snmp snmp = new Snmp(address, true);
      string deviceId = DeviceSnmp.GetDeviceId(snmp);

      // Contains compares strings exactly, including the leading dot.
      // ".1.3.6.1.4.1.11.2.3.9.1.2.84.2" is in the first list, but the same ID with ".3" at the
      // end is in neither list and falls through to OzDevice.
      if (_windjammerDevices.Contains(deviceId))
      {
        return new OzWindjammerDevice(parameters);
      }
      else if (_fourLineDevices.Contains(deviceId))
      {
        return new OzFourLineDevice(parameters);
      }
      else
      {
        return new OzDevice(parameters);
      }
    }

    private static readonly List<string> _windjammerDevices = new List<string>()
    {
      ".1.3.6.1.4.1.11.2.3.9.1.2.84",
      ".1.3.6.1.4.1.11.2.3.9.1.2.79.2",
      ".1.3.6.1.4.1.11.2.3.9.1.2.76.1",
      ".1.3.6.1.4.1.11.2.3.9.1.2.79",
      ".1.3.6.1.4.1.11.2.3.9.1.2.87",
      ".1.3.6.1.4.1.11.2.3.9.1.2.87.2",
      ".1.3.6.1.4.1.11.2.3.9.1.2.85",
      ".1.3.6.1.4.1.11.2.3.9.1.2.80",
      ".1.3.6.1.4.1.11.2.3.9.1.2.84.2",
      ".1.3.6.1.4.1.11.2.3.9.1.2.80.2",
      ".1.3.6.1.4.1.11.2.3.9.1.2.93",
      ".1.3.6.1.4.1.11.2.3.9.1.2.76.3"
    };

    /// <summary>
    /// No ID is in both lists, so the order of the checks doesn't change the result.
    /// </summary>
    private static readonly List<string> _fourLineDevices = new List<string>()
    {
      ".1.3.6.1.4.1.11.2.3.9.1.2.92",
      ".1.3.6.1.4.1.11.2.3.9.1.2.73",
      ".1.3.6.1.4.1.11.2.3.9.1.2.94",
      ".1.3.6.1.4.1.11.2.3.9.1.2.94.2",
      ".1.3.6.1.4.1.11.2.3.9.1.2.81.4",
      ".1.3.6.1.4.1.11.2.3.9.1.2.76.2",
      ".1.3.6.1.4.1.11.2.3.9.1.2.91",
      ".1.3.6.1.4.1.11.2.3.9.1.2.90",
      ".1.3.6.1.4.1.11.2.3.9.1.2.90.2"
    };
  }
}
