"""Stand-in support: the OID table of DeviceSnmp.cs (src/IXVEVO/DeviceAutomation) for the printer
stand-ins, and device_table(), which builds a device's SNMP table in the form snmp.py serves.

SLEEP_MODE and POWER_STATE have no standard MIB object; DeviceSnmp uses these fallbacks under the
enterprise number reserved for documentation (32473, RFC 5612), so only the stand-ins answer them:
SLEEP_MODE is an INTEGER, 1 = awake (the code only ever sets 1); POWER_STATE is an INTEGER with the
PowerState values 1 Awake, 2 PowerSave, 3 Sleep, 4 DeepSleep (anything else reads as None).
"""
from snmp import Oid

DEVICE_ID = "1.3.6.1.2.1.1.2.0"                  # sysObjectID, OBJECT IDENTIFIER
MODEL_NAME = "1.3.6.1.2.1.25.3.2.1.3.1"          # hrDeviceDescr
MODEL_NUMBER = "1.3.6.1.2.1.47.1.1.1.1.13.1"     # entPhysicalModelName
SERIAL_NUMBER = "1.3.6.1.2.1.43.5.1.1.17.1"      # prtGeneralSerialNumber
FIRMWARE_REVISION = "1.3.6.1.2.1.47.1.1.1.1.9.1"  # entPhysicalFirmwareRev
FIRMWARE_DATE_CODE = "1.3.6.1.2.1.47.1.1.1.1.10.1"  # entPhysicalSoftwareRev
DEVICE_STATUS = "1.3.6.1.2.1.25.3.2.1.5.1"       # hrDeviceStatus, INTEGER (2 running)
PRINTER_STATUS = "1.3.6.1.2.1.25.3.5.1.1.1"      # hrPrinterStatus, INTEGER (3 idle)
GENERAL_RESET = "1.3.6.1.2.1.43.5.1.1.3.1"       # prtGeneralReset, INTEGER (4 reboot, 5 NVRAM, 6 factory)
SLEEP_MODE = "1.3.6.1.4.1.32473.1.1.0"
POWER_STATE = "1.3.6.1.4.1.32473.1.2.0"

OIDS = {
    "DeviceId": DEVICE_ID,
    "ModelName": MODEL_NAME,
    "ModelNumber": MODEL_NUMBER,
    "SerialNumber": SERIAL_NUMBER,
    "FirmwareRevision": FIRMWARE_REVISION,
    "FirmwareDateCode": FIRMWARE_DATE_CODE,
    "DeviceStatus": DEVICE_STATUS,
    "PrinterStatus": PRINTER_STATUS,
    "GeneralReset": GENERAL_RESET,
    "SleepMode": SLEEP_MODE,
    "PowerState": POWER_STATE,
}


def device_table(device_id, model_name, model_number, serial, fw_rev, fw_date):
    """{oid: value} for snmp.start_snmp; device_id as GetDeviceId returns it (a leading dot may be
    given or not). The device is running, idle, awake and not resetting."""
    return {
        DEVICE_ID: Oid(device_id.lstrip(".")),
        MODEL_NAME: model_name,
        MODEL_NUMBER: model_number,
        SERIAL_NUMBER: serial,
        FIRMWARE_REVISION: fw_rev,
        FIRMWARE_DATE_CODE: fw_date,
        DEVICE_STATUS: 2,
        PRINTER_STATUS: 3,
        GENERAL_RESET: 3,
        SLEEP_MODE: 1,
        POWER_STATE: 1,
    }
