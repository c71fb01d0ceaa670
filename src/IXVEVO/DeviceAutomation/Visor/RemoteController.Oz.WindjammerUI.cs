/*
 * Adapts an Oz Windjammer device to the RemoteController interface with touch press, typing and
 * reboot declared but no swipe, so SwipeScreen does nothing. Text goes through the panel's virtual
 * keyboard, special keys through the OzHardKeys map, and waking is a screen press at (0, 0).
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using IXVEVO.DeviceAutomation.Oz;

namespace IXVEVO.DeviceAutomation.Visor
{
    internal sealed class RemoteControllerOzWindjammer : RemoteController
    {
        private readonly OzWindjammerDevice _device;

        public RemoteControllerOzWindjammer(OzWindjammerDevice device)
            : base(RemoteCapabilities.PressScreen | RemoteCapabilities.TypeOnKeyboard | RemoteCapabilities.Reboot)
        {
            _device = device;
        }

        public override Image GetScreenCapture()
        {
            return _device.ControlPanel.ScreenCapture();
        }

        public override Dictionary<string, string> GetDeviceProperties()
        {
            IDeviceInfo deviceInfo = _device.GetDeviceInfo();
            return GetProperties(deviceInfo);
        }

        public override void PressScreen(Coordinate coordinate)
        {
            _device.ControlPanel.PressScreen(coordinate);
        }

        public override void SwipeScreen(Coordinate start, Coordinate end)
        {
        }

        public override void Type(string text)
        {
            _device.ControlPanel.TypeOnVirtualKeyboard(text);
        }

        public override void Press(SpecialKey specialKey)
        {
            // Unmapped keys yield no value and are ignored; IsSupported asks the same map.
            OzHardKey? key = KeyMaps.OzHardKeys[specialKey];
            if (key.HasValue)
            {
                _device.ControlPanel.PressKey(key.Value);
            }
        }

        public override bool IsSupported(SpecialKey specialKey)
        {
            return KeyMaps.OzHardKeys.IsMapped(specialKey);
        }

        public override void WakeDevice()
        {
            // The press at (0, 0) is the only wake action here; power management is used only for
            // reboot.
            _device.ControlPanel.PressScreen(0, 0);
        }

        public override void RebootDevice()
        {
            _device.PowerManagement.Reboot();
        }
    }
}
