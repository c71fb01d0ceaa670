/*
 * Adapts a Phoenix MagicFrame device to the RemoteController interface with touch press and
 * virtual-keyboard typing declared. Swipe and reboot are not declared, and their methods do
 * nothing. Special keys go through the PhoenixSoftKeys map, and waking is a screen press at (-1,
 * -1).
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using IXVEVO.DeviceAutomation.Phoenix;

namespace IXVEVO.DeviceAutomation.Visor
{
    internal sealed class RemoteControllerPhoenixMagicFrame : RemoteController
    {
        private readonly PhoenixMagicFrameDevice _device;

        public RemoteControllerPhoenixMagicFrame(PhoenixMagicFrameDevice device)
            : base(RemoteCapabilities.PressScreen | RemoteCapabilities.TypeOnKeyboard)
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
            // GetProperties returns a new dictionary on each call, so removing the Firmware
            // Revision entry affects only this result. The remaining four entries are returned.
            Dictionary<string, string> properties = GetProperties(deviceInfo);
            properties.Remove("Firmware Revision");
            return properties;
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
            // Keys with no soft-key mapping yield no value and are ignored; IsSupported asks the
            // same map.
            PhoenixSoftKey? key = KeyMaps.PhoenixSoftKeys[specialKey];
            if (key.HasValue)
            {
                _device.ControlPanel.PressKey(key.Value);
            }
        }

        public override bool IsSupported(SpecialKey specialKey)
        {
            return KeyMaps.PhoenixSoftKeys.IsMapped(specialKey);
        }

        public override void WakeDevice()
        {
            _device.ControlPanel.PressScreen(-1, -1);
        }

        public override void RebootDevice()
        {
        }
    }
}
