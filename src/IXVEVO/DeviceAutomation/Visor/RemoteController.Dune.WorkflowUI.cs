/*
 * Adapts a Dune device with a workflow control panel to the RemoteController interface. Screen
 * presses, text entry and capture are forwarded to the panel, and wake and reboot go to the
 * device's power management. Swipes become one of four scroll calls, and special keys become QML
 * test server hard keys.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using IXVEVO.DeviceAutomation.Dune;
using IXVEVO.DeviceAutomation.Dune.QmlTest;

namespace IXVEVO.DeviceAutomation.Visor
{
    internal sealed class RemoteControllerDuneWorkflow : RemoteController
    {
        private readonly DuneDevice _device;
        private readonly WorkflowControlPanel _workflowUI;

        public RemoteControllerDuneWorkflow(DuneDevice device)
            : base(RemoteCapabilities.PressScreen | RemoteCapabilities.SwipeScreen | RemoteCapabilities.TypeOnKeyboard | RemoteCapabilities.Reboot)
        {
            _device = device;
            // The direct cast throws InvalidCastException for any other panel type; the factory
            // builds this class only after checking the panel type.
            _workflowUI = (WorkflowControlPanel) _device.ControlPanel;
        }

        public override Dictionary<string, string> GetDeviceProperties()
        {
            IDeviceInfo deviceInfo = _device.GetDeviceInfo();
            return GetProperties(deviceInfo);
        }

        public override Image GetScreenCapture()
        {
            return _workflowUI.ScreenCapture();
        }

        public override bool IsSupported(SpecialKey specialKey)
        {
            string[] keys = _workflowUI.GetSupportedKeys()
                .Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);

            // The HELP key is currently unsupported.
            if (specialKey == SpecialKey.Help)
                return false;

            // Names come from the panel's line-separated key list and are compared to the
            // SpecialKey name ignoring case.
            return keys.Contains(specialKey.ToString(), StringComparer.OrdinalIgnoreCase);
        }

        public override void Press(SpecialKey specialKey)
        {
            // Only Home, Back, Help and Cancel are sent; any other key is ignored.
            if (specialKey.Equals(SpecialKey.Home))
            {
                _workflowUI.SendHardKey(QmlTestServer.HARDKEY.HOME);
                return;
            }

            if (specialKey.Equals(SpecialKey.Back))
            {
                _workflowUI.SendHardKey(QmlTestServer.HARDKEY.BACK);
                return;
            }

            if (specialKey.Equals(SpecialKey.Help))
            {
                _workflowUI.SendHardKey(QmlTestServer.HARDKEY.HELP);
                return;
            }

            if (specialKey.Equals(SpecialKey.Cancel))
            {
                _workflowUI.SendHardKey(QmlTestServer.HARDKEY.CANCEL);
            }
        }

        public override void PressScreen(Coordinate coordinate)
        {
            _workflowUI.PressScreen(coordinate);
        }

        public override void RebootDevice()
        {
            _device.PowerManagement.Reboot();
        }

        public override void SwipeScreen(Coordinate start, Coordinate end)
        { 
            int deltaX = start.X - end.X;
            int deltaY = start.Y - end.Y;
            int delta = deltaY;
            // delta is start minus end on the dominant axis, with ties counting as vertical. Start
            // (200, 100) to end (50, 120) gives deltaX 150 and deltaY -20, so the swipe is
            // horizontal with delta 150 and calls ScrollRight. A vertical drag upward (positive
            // deltaY) calls ScrollUp, and zero movement calls ScrollDown.
            bool vertical = true;

            if (Math.Abs(deltaX) > Math.Abs(deltaY))
            {
                delta = deltaX;
                vertical = false;
            }

            if (delta > 0)
            {
                if (vertical)
                    _workflowUI.ScrollUp();
                else
                    _workflowUI.ScrollRight();
            }
            else
            {
                if (vertical)
                    _workflowUI.ScrollDown();
                else
                    _workflowUI.ScrollLeft();
            }
        }

        public override void Type(string text)
        {
            // The selector picks the SpiceTextField whose activeFocus is true, so the text goes to
            // whichever field currently has focus.
            _workflowUI.SetText("SpiceTextField[activeFocus=true]", text);
        }

        public override void WakeDevice()
        {
            _device.PowerManagement.Wake();
        }
    }
}
