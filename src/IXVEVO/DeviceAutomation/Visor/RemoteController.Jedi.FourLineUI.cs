/*
 * Adapts a Jedi four-line device to the RemoteController interface. It declares only the Reboot
 * capability, and its press, swipe and type methods do nothing. Special keys go through the shared
 * JediHardKeys map, while capture, properties, wake and reboot pass through to the device.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using IXVEVO.DeviceAutomation.Jedi;

namespace IXVEVO.DeviceAutomation.Visor
{
    internal sealed class RemoteControllerJediFourLine : RemoteController
    {
        private readonly JediFourLineDevice _device;

        public RemoteControllerJediFourLine(JediFourLineDevice device)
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
            // The map yields a nullable key. When it has no value for this SpecialKey the press is
            // skipped, which agrees with IsSupported because it asks the same map.
            JediHardKey? key = KeyMaps.JediHardKeys[specialKey];
            if (key.HasValue)
            {
                _device.ControlPanel.PressKey(key.Value);
            }
        }

        public override bool IsSupported(SpecialKey specialKey)
        {
            return KeyMaps.JediHardKeys.IsMapped(specialKey);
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
