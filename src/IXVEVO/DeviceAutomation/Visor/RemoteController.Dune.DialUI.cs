/*
 * Adapts a Dune device whose control panel is a ProSelectDialControlPanel to the RemoteController
 * interface. Screen presses ignore the coordinate and become a dial click, and swipes become a
 * left or right dial turn. Keypad keys are sent only on the ProSelect hybrid theme. Capture,
 * properties, wake and reboot go straight to the device.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using IXVEVO.DeviceAutomation.Dune;

namespace IXVEVO.DeviceAutomation.Visor
{
    internal sealed class RemoteControllerDuneDial : RemoteController
    {
        private readonly DuneDevice _device;
        private readonly ProSelectDialControlPanel _dialUI;

        public RemoteControllerDuneDial(DuneDevice device)
            : base(RemoteCapabilities.PressScreen | RemoteCapabilities.SwipeScreen | RemoteCapabilities.Reboot)
        {
            _device = device;
            // The direct cast throws InvalidCastException for any other panel type;
            // RemoteControllerFactory builds this class only after checking the panel type.
            _dialUI = (ProSelectDialControlPanel) _device.ControlPanel;
        }

        public override Dictionary<string, string> GetDeviceProperties()
        {
            IDeviceInfo deviceInfo = _device.GetDeviceInfo();
            return GetProperties(deviceInfo);
        }

        public override Image GetScreenCapture()
        {
            return _dialUI.ScreenCapture();
        }

        public override bool IsSupported(SpecialKey specialKey)
        {
            // The device reports its keys as one string with one name per line. Blank lines are
            // dropped, and names are matched to the SpecialKey name ignoring case.
            string[] keys = _dialUI.GetSupportedKeys()
                .Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
            return keys.Contains(specialKey.ToString(), StringComparer.OrdinalIgnoreCase);
        }

        public override void Press(SpecialKey specialKey)
        {
            // Both checks are case-insensitive through ToUpperInvariant. On any other UI type or
            // theme, and for keys not listed below, the press does nothing.
            if (_dialUI.UIType().ToUpperInvariant() == "PROSELECT" && _dialUI.UITheme().ToUpperInvariant() == "HYBRIDTHEME")
            {
                if (specialKey.Equals(SpecialKey.Home))
                    _dialUI.keypadHome();
                else if (specialKey.Equals(SpecialKey.Back))
                    _dialUI.keypadBack();
                else if (specialKey.Equals(SpecialKey.Left))
                    _dialUI.keypadLeft();
                else if (specialKey.Equals(SpecialKey.Right))
                    _dialUI.keypadRight();
                else if (specialKey.Equals(SpecialKey.Up))
                    _dialUI.keypadUp();
                else if (specialKey.Equals(SpecialKey.Down))
                    _dialUI.keypadDown();
                else if (specialKey.Equals(SpecialKey.Cancel))
                    _dialUI.keypadCancel();
                else if (specialKey.Equals(SpecialKey.Enter))
                    _dialUI.keypadEnter();
            }
        }

        public override void PressScreen(Coordinate coordinate)
        {
            _dialUI.DialClick();
        }

        public override void RebootDevice()
        {
            _device.PowerManagement.Reboot();
        }

        public override void SwipeScreen(Coordinate start, Coordinate end)
        {
            int deltaX = start.X - end.X;
            int deltaY = start.Y - end.Y;
            // The dominant axis wins, and ties go to Y. Start (100, 50) to end (40, 60) gives
            // deltaX 60 and deltaY -10, so delta is 60 and the dial turns right. A delta of zero
            // turns it left.
            int delta = deltaY;

            if (Math.Abs(deltaX) > Math.Abs(deltaY))
            {
                delta = deltaX;
            }

            if (delta > 0)
            {
                _dialUI.DialRight();
            }
            else
            {
                _dialUI.DialLeft();
            }
        }

        public override void Type(string text)
        {
        }

        public override void WakeDevice()
        {
            _device.PowerManagement.Wake();
        }
    }
}
