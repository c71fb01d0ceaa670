/*
 * Adapts a Sirius UIv2 device to the RemoteController interface with touch press and reboot
 * declared, so swipe and type do nothing. Special keys go through the SiriusSoftKeys map. Capture,
 * properties and presses go to the control panel, and reboot goes to power management.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using IXVEVO.DeviceAutomation.Sirius;

namespace IXVEVO.DeviceAutomation.Visor
{
    internal sealed class RemoteControllerSiriusUIv2 : RemoteController
    {
        private readonly SiriusUIv2Device _device;

        public RemoteControllerSiriusUIv2(SiriusUIv2Device device)
            : base(RemoteCapabilities.PressScreen | RemoteCapabilities.Reboot)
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
        }

        public override void Press(SpecialKey specialKey)
        {
            // A key with no soft-key mapping yields no value and is skipped. IsSupported asks the
            // same map, so the two agree.
            SiriusSoftKey? key = KeyMaps.SiriusSoftKeys[specialKey];
            if (key.HasValue)
            {
                _device.ControlPanel.PressKey(key.Value);
            }
        }

        public override bool IsSupported(SpecialKey specialKey)
        {
            return KeyMaps.SiriusSoftKeys.IsMapped(specialKey);
        }

        public override void WakeDevice()
        {
            // Waking only requests the screen info, and the returned value is discarded.
            _device.ControlPanel.GetScreenInfo();
        }

        public override void RebootDevice()
        {
            _device.PowerManagement.Reboot();
        }
    }
}
