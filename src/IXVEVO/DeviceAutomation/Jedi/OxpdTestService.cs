/*
 * Drives a device's OXPd Test service: pressing screen coordinates and hard keys, typing special
 * characters, capturing the screen, running JavaScript in a UI context, and reading or replacing
 * the test configuration XML. Every public operation except Dispose passes a lambda over
 * OxpdTestClient to CallService. The client is held in a Lazy, so it is built from the stored
 * address and admin password only when first requested. Key presses go through two static maps to
 * KeyCode values. Dispose closes the client only if one was built.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Xml;
using IXVEVO.DeviceAutomation.Jedi.Oxpd.Test;

namespace IXVEVO.DeviceAutomation.Jedi
{
    internal sealed partial class OxpdTestService : IDisposable
    {
        public OxpdTestService(DeviceNetworkAddress address, string adminPassword)
        {
            var stringAddress = address?.StringAddress;
            // A null address and an address whose StringAddress is null both raise the same
            // ArgumentNullException.
            if (stringAddress == null) throw new ArgumentNullException("address");

            _address = stringAddress;
            _adminPassword = adminPassword;
            // Building the client is deferred; the constructor only stores the inputs.
            _oxpdTest = new Lazy<OxpdTestClient>(CreateOxpdTestClient);

            NetworkConfiguration.ConfigureCertificateAcceptance();
        }

        private OxpdTestClient CreateOxpdTestClient()
        {
            var client = new OxpdTestClient(_address) { AdminPassword = _adminPassword };
            return client;
        }

        public void PressScreen(Coordinate coordinate)
        {
            Logger.Debug(string.Format("Pressing coordinate {0}.", coordinate));
            // X and Y are narrowed to ushort before the call, so values outside 0..65535 do not
            // reach the service unchanged.
            var x = (ushort)coordinate.X;
            var y = (ushort)coordinate.Y;
            CallService(n => n.PressScreen(x, y));
        }

        public void PressKey(JediHardKey key)
        {
            Logger.Debug(string.Format("Pressing hard key {0}.", key));
            // The lookup runs inside the lambda, so a key missing from _hardKeyMap raises
            // KeyNotFoundException when CallService invokes it.
            CallService(n => n.PressKey(_hardKeyMap[key], false, false, false));
        }

        public void Type(SpecialCharacter specialCharacter)
        {
            Logger.Debug(string.Format("Typing special character {0}.", specialCharacter));
            CallService(n => n.PressKey(_specialCharacterMap[specialCharacter], false, false, false));
        }

        public Image ScreenCapture()
        {
            Logger.Debug("Acquiring screen capture.");
            var bytes = CallService(n => n.GetScreenCapture(), true);
            var image = ScreenCaptureImage.FromBytes(bytes);

            return image;
        }

        public string ExecuteJavaScript(string uiContextId, string script)
        {
            var output = CallService(n => n.ExecuteJavaScript(uiContextId, script), true);
            return output;
        }

        public string ExecuteJavaScript(string uiContextId, string script, TimeSpan browserIdleWaitTime)
        {
            // Each call of this delegate makes a fresh service call, so the state checked after
            // the wait is read again, not reused.
            Func<BrowserState> getBrowserState = () => CallService(n => n.GetBrowserState(), true);

            Logger.Trace("Waiting for OXPd Test service to report browser idle state.");

            var idle = Wait.ForEquals(
                getBrowserState,
                BrowserState.Idle,
                browserIdleWaitTime);

            // If the wait does not report Idle, the state is read once more, and only Loading
            // raises the exception. Any other non-idle state still lets the script run.
            var loaded = !idle && getBrowserState() == BrowserState.Loading;
            if (loaded)
            {
                throw new DeviceInvalidOperationException(
                    string.Format("Browser of device at {0} did not reach an idle state within {1}.", _address, browserIdleWaitTime));
            }

            // Delegates to the two-argument overload, which runs the script with no browser-state
            // check.
            var output = ExecuteJavaScript(uiContextId, script);
            return output;
        }

        public XmlElement GetTestConfiguration()
        {
            var container = CallService(n => n.GetTestConfiguration(), true);
            // Only the first element of the returned container is used. An empty container makes
            // this index throw.
            var element = container.Any[0];
            return element;
        }

        public void SetTestConfiguration(XmlElement configuration)
        {
            // Wraps the single element in a one-item container, the shape that
            // GetTestConfiguration reads back.
            var container = new XmlElementContainer { Any = new[] { configuration } };
            CallService(n => n.SetTestConfiguration(container));
        }

        private void CallService(Action<OxpdTestClient> action)
        {
            // Adapts the action to the function overload by returning a dummy true result and
            // passing true as the flag.
            CallService(client =>
            {
                action(client);
                return true;
            }, true);
        }

        private void LogException(Exception ex)
        {
            Logger.Error("Call to OXPd Test service at " + _address + " threw " + ex.GetType().Name + ": " + ex.Message, ex);
        }

        public void Dispose()
        {
            // Checking IsValueCreated keeps Dispose from building a client only to close it.
            if (_oxpdTest.IsValueCreated) _oxpdTest.Value.CloseOrAbort();
        }

        /// <summary>
        /// Only these nine hard keys are mapped. Up and Down use the same KeyCodes as the UpArrow
        /// and DownArrow special characters.
        /// </summary>
        private static readonly Dictionary<JediHardKey, KeyCode> _hardKeyMap = new Dictionary<JediHardKey, KeyCode>
        {
            { JediHardKey.Menu, KeyCode.MenuKey },
            { JediHardKey.Ok, KeyCode.OKKey },
            { JediHardKey.Up, KeyCode.UpArrowKey },
            { JediHardKey.Down, KeyCode.DownArrowKey },
            { JediHardKey.Back, KeyCode.BackKey },
            { JediHardKey.Stop, KeyCode.StopKey },
            { JediHardKey.Help, KeyCode.HelpKey },
            { JediHardKey.Reset, KeyCode.ResetKey },
            { JediHardKey.Start, KeyCode.StartKey }
        };

        private static readonly Dictionary<SpecialCharacter, KeyCode> _specialCharacterMap = new Dictionary<SpecialCharacter, KeyCode>
        {
            { SpecialCharacter.Escape, KeyCode.EscKey },
            { SpecialCharacter.Backspace, KeyCode.BackspaceKey },
            { SpecialCharacter.Tab, KeyCode.TabKey },
            { SpecialCharacter.Enter, KeyCode.EnterKey },
            { SpecialCharacter.UpArrow, KeyCode.UpArrowKey },
            { SpecialCharacter.DownArrow, KeyCode.DownArrowKey },
            { SpecialCharacter.LeftArrow, KeyCode.LeftArrowKey },
            { SpecialCharacter.RightArrow, KeyCode.RightArrowKey }
        };

        private readonly string _address;
        private readonly string _adminPassword;
        private readonly Lazy<OxpdTestClient> _oxpdTest;
    }
}
