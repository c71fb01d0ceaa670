/*
 * Adapts an Oz four-line device to the RemoteController interface. It declares only the Reboot
 * capability, so press, swipe and type do nothing. Special keys go through the OzHardKeys map, and
 * capture, properties, wake and reboot pass through to the device and its power management.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using IXVEVO.DeviceAutomation.Oz;

namespace IXVEVO.DeviceAutomation.Visor
{
    internal sealed class RemoteControllerOzFourLine : RemoteController
    {
        private readonly OzFourLineDevice _device;

        public RemoteControllerOzFourLine(OzFourLineDevice device)
            : base(RemoteCapabilities.Reboot)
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
        }

        public override void SwipeScreen(Coordinate start, Coordinate end)
        {
        }

        public override void Type(string text)
        {
        }

        public override void Press(SpecialKey specialKey)
        {
            // A key with no entry in the map produces no value and no press. IsSupported checks
            // the same map, so the two agree on which keys work.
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
            _device.PowerManagement.Wake();
        }

        public override void RebootDevice()
        {
            _device.PowerManagement.Reboot();
        }
    }
}
