/*
 * Adapts a Phoenix Nova device to the RemoteController interface with press, swipe and
 * virtual-keyboard typing declared but not reboot, so RebootDevice does nothing. Each swipe
 * becomes one scroll call along the dominant axis, sized by the drag distance. Device properties
 * leave out the firmware revision.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using IXVEVO.DeviceAutomation.Phoenix;

namespace IXVEVO.DeviceAutomation.Visor
{
    internal sealed class RemoteControllerPhoenixNova : RemoteController
    {
        private readonly PhoenixNovaDevice _device;

        public RemoteControllerPhoenixNova(PhoenixNovaDevice device)
            : base(RemoteCapabilities.PressScreen | RemoteCapabilities.SwipeScreen | RemoteCapabilities.TypeOnKeyboard)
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
            Dictionary<string, string> properties = GetProperties(deviceInfo);
            // The base dictionary is new for each call, so this removal does not affect other
            // callers.
            properties.Remove("Firmware Revision");
            return properties;
        }

        public override void PressScreen(Coordinate coordinate)
        {
            _device.ControlPanel.PressScreen(coordinate);
        }

        public override void SwipeScreen(Coordinate start, Coordinate end)
        {
            int deltaX = end.X - start.X;
            int deltaY = end.Y - start.Y;

            int absDeltaX = Math.Abs(deltaX);
            // deltaX and deltaY are end minus start, and the larger absolute value picks the axis,
            // with ties going to Y. Start (10, 300) to end (10, 100) gives deltaX 0 and deltaY
            // -200, so ScrollDown(200) is called. A rightward drag (positive deltaX) calls
            // ScrollLeft, and zero movement calls ScrollDown(0).
            int absDeltaY = Math.Abs(deltaY);

            if (absDeltaX > absDeltaY)
            {
                // Swipe along the X axis.
                if (deltaX > 0)
                    _device.ControlPanel.ScrollLeft(absDeltaX);
                else
                    _device.ControlPanel.ScrollRight(absDeltaX);
            }
            else
            {
                // Swipe along the Y axis.
                if (deltaY > 0)
                    _device.ControlPanel.ScrollUp(absDeltaY);
                else
                    _device.ControlPanel.ScrollDown(absDeltaY);
            }
        }

        public override void Type(string text)
        {
            _device.ControlPanel.TypeOnVirtualKeyboard(text);
        }

        public override void Press(SpecialKey specialKey)
        {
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
            // Waking is a screen press at (-1, -1); power management is not used by this
            // controller.
            _device.ControlPanel.PressScreen(-1, -1);
        }

        public override void RebootDevice()
        {
        }
    }
}
