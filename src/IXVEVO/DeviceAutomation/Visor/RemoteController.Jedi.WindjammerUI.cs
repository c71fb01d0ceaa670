/*
 * Adapts a Jedi Windjammer device to the RemoteController interface with touch press, typing and
 * reboot declared but no swipe, so SwipeScreen does nothing. Special keys try the
 * SpecialCharacters map before the JediHardKeys map, and waking is a screen press at (0, 0).
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using IXVEVO.DeviceAutomation.Jedi;

namespace IXVEVO.DeviceAutomation.Visor
{
    internal sealed class RemoteControllerJediWindjammer : RemoteController
    {
        private readonly JediWindjammerDevice _device;

        public RemoteControllerJediWindjammer(JediWindjammerDevice device)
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
            _device.ControlPanel.Type(text);
        }

        public override void Press(SpecialKey specialKey)
        {
            // A key mapped in both tables is typed as a character, and the hard-key map is never
            // consulted for it. Keys in neither map are ignored.
            SpecialCharacter? character = KeyMaps.SpecialCharacters[specialKey];
            if (character.HasValue)
            {
                _device.ControlPanel.Type(character.Value);
                return;
            }

            JediHardKey? key = KeyMaps.JediHardKeys[specialKey];
            if (key.HasValue)
            {
                _device.ControlPanel.PressKey(key.Value);
            }
        }

        public override bool IsSupported(SpecialKey specialKey)
        {
            // Accepts any key that Press can send: the union of both maps.
            return KeyMaps.JediHardKeys.IsMapped(specialKey) || KeyMaps.SpecialCharacters.IsMapped(specialKey);
        }

        public override void WakeDevice()
        {
            // Waking is a screen press at (0, 0) rather than the power management call used by the
            // four-line controller.
            _device.ControlPanel.PressScreen(0, 0);
        }

        public override void RebootDevice()
        {
            _device.PowerManagement.Reboot();
        }
    }
}
