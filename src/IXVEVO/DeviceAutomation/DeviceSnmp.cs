namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// Reads and sets the device values every family shares over SNMP. The OIDs are the standard
    /// MIB objects, except sleep mode and power state, which no standard MIB has (see
    /// <see cref="SleepModeOid"/>). stubs/printers/oids.py holds the same table for the stand-ins.
    /// </summary>
    public static class DeviceSnmp
    {
        /// <summary>sysObjectID (SNMPv2-MIB); an OBJECT IDENTIFIER.</summary>
        private const string DeviceIdOid = "1.3.6.1.2.1.1.2.0";

        /// <summary>hrDeviceDescr (HOST-RESOURCES-MIB) of the printer device.</summary>
        private const string ModelNameOid = "1.3.6.1.2.1.25.3.2.1.3.1";

        /// <summary>entPhysicalModelName (ENTITY-MIB).</summary>
        private const string ModelNumberOid = "1.3.6.1.2.1.47.1.1.1.1.13.1";

        /// <summary>prtGeneralSerialNumber (Printer-MIB).</summary>
        private const string SerialNumberOid = "1.3.6.1.2.1.43.5.1.1.17.1";

        /// <summary>entPhysicalFirmwareRev (ENTITY-MIB).</summary>
        private const string FirmwareRevisionOid = "1.3.6.1.2.1.47.1.1.1.1.9.1";

        /// <summary>entPhysicalSoftwareRev (ENTITY-MIB).</summary>
        private const string FirmwareDateCodeOid = "1.3.6.1.2.1.47.1.1.1.1.10.1";

        /// <summary>hrDeviceStatus (HOST-RESOURCES-MIB); an INTEGER.</summary>
        private const string DeviceStatusOid = "1.3.6.1.2.1.25.3.2.1.5.1";

        /// <summary>hrPrinterStatus (HOST-RESOURCES-MIB); an INTEGER.</summary>
        private const string PrinterStatusOid = "1.3.6.1.2.1.25.3.5.1.1.1";

        /// <summary>prtGeneralReset (Printer-MIB); an INTEGER, set only.</summary>
        private const string GeneralResetOid = "1.3.6.1.2.1.43.5.1.1.3.1";

        /// <summary>
        /// Sleep mode status; an INTEGER, 1 = awake. No standard MIB object exists, so this is a
        /// fallback under the enterprise number reserved for documentation (32473, RFC 5612),
        /// answered by the stand-ins only.
        /// </summary>
        private const string SleepModeOid = "1.3.6.1.4.1.32473.1.1.0";

        /// <summary>
        /// Power state; an INTEGER with the <see cref="PowerState"/> values. A fallback like
        /// <see cref="SleepModeOid"/>.
        /// </summary>
        private const string PowerStateOid = "1.3.6.1.4.1.32473.1.2.0";

        /// <summary>
        /// Gets the device id: the sysObjectID as dotted text with a leading dot, for example
        /// ".1.3.6.1.4.1.11.2.3.9.1.2.84".
        /// </summary>
        public static string GetDeviceId(Snmp snmp)
        {
            return "." + snmp.Get(DeviceIdOid);
        }

        /// <summary>
        /// Gets the model name.
        /// </summary>
        public static string GetModelName(Snmp snmp)
        {
            return snmp.Get(ModelNameOid);
        }

        /// <summary>
        /// Gets the model number.
        /// </summary>
        public static string GetModelNumber(Snmp snmp)
        {
            return snmp.Get(ModelNumberOid);
        }

        /// <summary>
        /// Gets the serial number.
        /// </summary>
        public static string GetSerialNumber(Snmp snmp)
        {
            return snmp.Get(SerialNumberOid);
        }

        /// <summary>
        /// Gets the firmware revision.
        /// </summary>
        public static string GetFirmwareRevision(Snmp snmp)
        {
            return snmp.Get(FirmwareRevisionOid);
        }

        /// <summary>
        /// Gets the firmware date code.
        /// </summary>
        public static string GetFirmwareDateCode(Snmp snmp)
        {
            return snmp.Get(FirmwareDateCodeOid);
        }

        /// <summary>
        /// Gets the value at the specified OID as text.
        /// </summary>
        public static string GetInfo(Snmp snmp, string oid)
        {
            return snmp.Get(oid);
        }

        /// <summary>
        /// Gets the device status.
        /// </summary>
        public static DeviceStatus GetDeviceStatus(Snmp snmp)
        {
            return snmp.Get<DeviceStatus>(DeviceStatusOid);
        }

        /// <summary>
        /// Gets the printer status.
        /// </summary>
        public static PrinterStatus GetPrinterStatus(Snmp snmp)
        {
            return snmp.Get<PrinterStatus>(PrinterStatusOid);
        }

        /// <summary>
        /// Gets the power state.
        /// </summary>
        public static PowerState GetPowerState(Snmp snmp)
        {
            return snmp.Get<PowerState>(PowerStateOid);
        }

        /// <summary>
        /// Sets the sleep mode status; 1 wakes the device.
        /// </summary>
        public static void SetSleepModeStatus(Snmp snmp, int status)
        {
            snmp.Set(SleepModeOid, status);
        }

        /// <summary>
        /// Resets the device: 4 reboots it (powerCycleReset), 5 resets it to NVRAM values
        /// (resetToNVRAM), 6 to factory defaults (resetToFactoryDefaults).
        /// </summary>
        public static void GeneralReset(Snmp snmp, int resetType)
        {
            snmp.Set(GeneralResetOid, resetType);
        }
    }
}
