/*
 * Adapts a Jedi Omni device to the RemoteController interface, with touch press, swipe, typing and
 * reboot declared. Most calls forward to the control panel. Special keys are sent as typed
 * characters where the SpecialCharacters map has one, and Home is handled as its own press.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using IXVEVO.DeviceAutomation.Jedi;

namespace IXVEVO.DeviceAutomation.Visor
{
    internal sealed class RemoteControllerJediOmni : RemoteController
    {
        private readonly JediOmniDevice _device;

        public RemoteControllerJediOmni(JediOmniDevice device)
            : base(RemoteCapabilities.PressScreen | RemoteCapabilities.SwipeScreen | RemoteCapabilities.TypeOnKeyboard | RemoteCapabilities.Reboot)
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
            // Each swipe is sent with a fixed duration of 250 milliseconds.
            _device.ControlPanel.SwipeScreen(start, end, TimeSpan.FromMilliseconds(250));
        }

        public override void Type(string text)
        {
            _device.ControlPanel.Type(text);
        }

        public override void Press(SpecialKey specialKey)
        {
            // The character map is checked first, so a key mapped there is typed even if it is
            // Home. IsSupported accepts exactly the same two cases.
            SpecialCharacter? character = KeyMaps.SpecialCharacters[specialKey];

            if (character.HasValue)
            {
                _device.ControlPanel.Type(character.Value);
            }
            else if (specialKey == SpecialKey.Home)
            {
                _device.ControlPanel.PressHome();
            }
        }

        public override bool IsSupported(SpecialKey specialKey)
        {
            return KeyMaps.SpecialCharacters.IsMapped(specialKey) || specialKey == SpecialKey.Home;
        }

        public override void WakeDevice()
        {
            try
            {
                _device.ControlPanel.SignalUserActivity();
            }
            catch (DeviceInvalidOperationException)
            {
                // When the panel rejects SignalUserActivity with DeviceInvalidOperationException,
                // waking falls back to a screen press at (-1, -1). Any other exception propagates.
                _device.ControlPanel.PressScreen(-1, -1);
            }
        }

        public override void RebootDevice()
        {
            _device.PowerManagement.Reboot();
        }
    }
}
