/*
 * Base class for the per-device remote controllers. Each subclass implements capture, properties,
 * input and power actions for one device family, and passes the capability flags it supports to
 * the constructor. HasCapability reads those flags, and GetProperties builds the property
 * dictionary that subclasses return.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

namespace IXVEVO.DeviceAutomation.Visor
{
    internal abstract class RemoteController
    {
        private readonly RemoteCapabilities _capabilities;

        public abstract Image GetScreenCapture();

        public abstract Dictionary<string, string> GetDeviceProperties();

        public abstract void PressScreen(Coordinate coordinate);

        public abstract void SwipeScreen(Coordinate start, Coordinate end);

        public abstract void Type(string text);

        public abstract void Press(SpecialKey specialKey);

        public abstract bool IsSupported(SpecialKey specialKey);

        public abstract void WakeDevice();

        public abstract void RebootDevice();

        protected RemoteController(RemoteCapabilities capabilities)
        {
            _capabilities = capabilities;
        }

        public bool HasCapability(RemoteCapabilities capability)
        {
            // None is always reported as supported. Otherwise HasFlag requires every bit of the
            // argument, so a controller with PressScreen and Reboot reports false for PressScreen
            // combined with SwipeScreen.
            if (capability == RemoteCapabilities.None)
                return true;
            else
                return _capabilities.HasFlag(capability);
        }

        protected static Dictionary<string, string> GetProperties(IDeviceInfo deviceInfo)
        {
            // A new five-entry dictionary is built on each call, so subclasses may edit it. A null
            // deviceInfo throws NullReferenceException.
            return new Dictionary<string, string>
            {
                ["Model Name"] = deviceInfo.ModelName,
                ["Model Number"] = deviceInfo.ModelNumber,
                ["Serial Number"] = deviceInfo.SerialNumber,
                ["Firmware Revision"] = deviceInfo.FirmwareRevision,
                ["Firmware Datecode"] = deviceInfo.FirmwareDateCode
            };
        }
    }
}
