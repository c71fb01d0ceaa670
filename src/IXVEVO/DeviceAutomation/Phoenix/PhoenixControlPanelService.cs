/*
 * Wraps a remote control panel service client for one device address, offering reads of screen
 * state (display readiness, LEDs, buttons, displayed strings, screen image) and input actions
 * (button presses, touches, list selection, scrolling, keyboard typing). Every remote call goes
 * through CallService, which creates the client on first use and turns service faults and
 * communication errors into this library's exceptions after logging them. Most press and select
 * methods check the service's reply and throw when it signals failure. Typing goes character by
 * character, switching keyboard panels until a press succeeds. Dispose closes the client only if
 * it was ever created.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.ServiceModel;
using System.Threading;
using System.Xml.Linq;
using IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel;

namespace IXVEVO.DeviceAutomation.Phoenix
{
    internal sealed class PhoenixControlPanelService : IDisposable
    {
        /// <summary>
        /// String form of the device address, used both to build the client and in every error and
        /// log message.
        /// </summary>
        private readonly string _address;
        /// <summary>
        /// Lazy so no client is built until the first service call; Dispose relies on
        /// IsValueCreated to avoid building one just to close it.
        /// </summary>
        private readonly Lazy<RemoteControlPanelClient> _remoteControlPanel;

        public PhoenixControlPanelService(DeviceNetworkAddress address)
        {
            // A null address and an address whose StringAddress is null both end in the same
            // ArgumentNullException.
            var stringAddress = address?.StringAddress;
            if( stringAddress == null ) throw new ArgumentNullException("address");

            _address = stringAddress;
            // The Lazy(Func) constructor is thread-safe by default, so concurrent first calls
            // still create only one client.
            _remoteControlPanel = new Lazy<RemoteControlPanelClient>(CreateRemoteControlPanelClient);
        }

        private RemoteControlPanelClient CreateRemoteControlPanelClient()
        {
            var service = new RemoteControlPanelClient(_address);

            return service;
        }

        public Boolean IsDisplayReady()
        {
            var screenStatus = this.CallService(n => n.GetScreenStatus());
            // Only a value of exactly 1 counts as ready; 0 or any other number yields false.
            var result = screenStatus.DisplayReady == 1;
            return result;
        }

        public LedStateDictionary GetLedStates()
        {
            var result = new LedStateDictionary(this.CallService(n => n.GetLedStatus()));

            return result;
        }

        public IEnumerable<String> GetPhysicalButtons()
        {
            // The reply is XML text, and XElement.Parse throws on malformed text. Only direct
            // "button" children of the root are read, each as its string value, so
            // "<root><button>A</button></root>" yields "A".
            var buttonsXml = XElement.Parse(this.CallService(n => n.GetAvailablePhysicalButtons()));

            var values = buttonsXml
                .Elements("button")
                .Select(n => (String)n);

            // Materialized into a list so callers enumerating the result do not re-run the query.
            var result = new ReadOnlyCollection<String>(values.ToList());

            return result;
        }

        public VirtualButtonCollection GetVirtualButtons()
        {
            var result = new VirtualButtonCollection(this.CallService(n => n.GetAvailableVirtualButtons()));

            return result;
        }

        public IEnumerable<String> GetDisplayedStrings()
        {
            var stringsXml = XElement.Parse(this.CallService(n => n.GetLocalizedStrings()));

            var values = stringsXml
                .Elements("string")
                .Select(n => (String) n);

            var result = new ReadOnlyCollection<String>(values.ToList());

            return result;
        }

        public String GetSelectedListItem()
        {
            // Uses the same reply as GetDisplayedStrings and returns the first "string" element
            // whose inFocus attribute is true, or null when none is. The Boolean cast of
            // XAttribute throws if any checked element lacks inFocus.
            var stringsXml = XElement.Parse(this.CallService(n => n.GetLocalizedStrings()));

            var result = stringsXml
                .Elements("string")
                .Where(n => (Boolean)n.Attribute("inFocus"))
                .Select(n => (String)n)
                .FirstOrDefault();

            return result;
        }

        public void Press(String buttonName)
        {
            Logger.Debug("Pressing " + buttonName + ".");

            var result = this.CallService(n => n.PressVirtualButton(buttonName));

            // Success means the service returned exactly the requested name; null or any other
            // text counts as failure.
            var pressFailed = (result != buttonName);
            if( pressFailed )
            {
                throw new PhoenixInvalidOperationException("Failed to press virtual button " + buttonName + ".");
            }
        }

        public void PressKey(PhoenixHardKey key)
        {
            Logger.Debug(String.Format("Pressing hard key {0}.", key));

            // The service-side name comes from the enum value's ButtonNameAttribute, and the same
            // echo check as Press is applied.
            var buttonName = ButtonNameAttribute.GetButtonName(key);

            var result = this.CallService(n => n.PressButton(buttonName, 0));

            var pressFailed = (result != buttonName);
            if( pressFailed )
            {
                throw new PhoenixInvalidOperationException(String.Format("Failed to press hard key {0}.", key));
            }
        }

        public void PressKey(PhoenixSoftKey key)
        {
            Logger.Debug(String.Format("Pressing soft key {0}.", key));

            var buttonName = ButtonNameAttribute.GetButtonName(key);

            var result = this.CallService(n => n.PressButton(buttonName, 0));

            var pressFailed = (result != buttonName);
            if( pressFailed )
            {
                throw new PhoenixInvalidOperationException(String.Format("Failed to press soft key {0}.", key));
            }
        }

        public void PressScreen(Coordinate coordinate)
        {
            Logger.Debug(String.Format("Pressing coordinate {0}.", coordinate));

            // The return value of TouchScreen is discarded, so no success check is made here.
            this.CallService(n => n.TouchScreen(coordinate.X, coordinate.Y));
        }

        public void SelectListItem(String itemName)
        {
            Logger.Debug("Selecting list item " + itemName + ".");

            // SelectListItem takes either a name or a text, with the other left null; a result of
            // 0 means failure and any other value success.
            var result = this.CallService(n => n.SelectListItem(itemName, null));

            var pressFailed = (result == 0);
            if( pressFailed )
            {
                throw new PhoenixInvalidOperationException("Failed to select list item " + itemName + ".");
            }
        }

        public void SelectListItemByText(String itemText)
        {
            Logger.Debug("Selecting list item with text '" + itemText + "'.");

            var result = this.CallService(n => n.SelectListItem(null, itemText));

            var pressFailed = (result == 0);
            if( pressFailed )
            {
                throw new PhoenixInvalidOperationException("Failed to select list item with text '" + itemText + "'.");
            }
        }

        public void SelectItem(String itemName)
        {
            Logger.Debug("Selecting item " + itemName + ".");

            // Sends the same call as SelectListItem; only the log and exception messages differ.
            var result = this.CallService(n => n.SelectListItem(itemName, null));

            var pressFailed = (result == 0);
            if( pressFailed )
            {
                throw new PhoenixInvalidOperationException("Failed to select item " + itemName + ".");
            }
        }

        public void SelectItemByText(String itemText)
        {
            Logger.Debug("Selecting item with text '" + itemText + "'.");

            var result = this.CallService(n => n.SelectListItem(null, itemText));

            var pressFailed = (result == 0);
            if( pressFailed )
            {
                throw new PhoenixInvalidOperationException("Failed to select item with text '" + itemText + "'.");
            }
        }

        public void ScrollLeft(Int32 pixels)
        {
            Logger.Debug(String.Format("Scrolling left {0} pixels.", pixels));

            // MoveScreen takes x and y deltas, so left and up are negated: ScrollUp(50) sends (0,
            // -50).
            this.CallService(n => n.MoveScreen(-pixels, 0));
        }

        public void ScrollRight(Int32 pixels)
        {
            Logger.Debug(String.Format("Scrolling right {0} pixels.", pixels));

            this.CallService(n => n.MoveScreen(pixels, 0));
        }

        public void ScrollUp(Int32 pixels)
        {
            Logger.Debug(String.Format("Scrolling up {0} pixels.", pixels));

            this.CallService(n => n.MoveScreen(0, -pixels));
        }

        public void ScrollDown(Int32 pixels)
        {
            Logger.Debug(String.Format("Scrolling down {0} pixels.", pixels));

            this.CallService(n => n.MoveScreen(0, pixels));
        }

        public void TypeOnVirtualKeyboard(String text)
        {
            var keyboardButtons = this.GetVirtualButtons();

            // The presence of any virtual button whose name contains "footer" selects the
            // two-panel routine; otherwise the three-panel one is used.
            var displayIsTwoLine = keyboardButtons.Any(n => n.Name.Contains("footer"));

            if( displayIsTwoLine ) this.TypeOnTwoPanelKeyboard(text);
            else this.TypeOnThreePanelKeyboard(text);
        }

        public void TypeOnTwoPanelKeyboard(String text)
        {
            if( text == null ) throw new ArgumentNullException("text");

            Logger.Debug("Typing '" + text + "' on virtual keyboard.");

            // Per character: plain press, then Shift if offered, then the footer button to switch
            // keyboards, which resets the Shift flag so Shift is tried once more there; if all
            // fail, ArgumentException. Keyboard state is not restored afterwards, so the next
            // character starts from whatever panel is showing.
            foreach( var c in text )
            {
                var success = this.TryKeyboardPress(c);
                // Flags are reset for each character, so each character may climb the same
                // escalation again.
                var isShifted = false;
                var isAlternateKeyboard = false;

                while( !success )
                {
                    if( !isShifted )
                    {
                        var shiftIsAvailable = this.GetVirtualButtons().Any(n => n.Name == "Shift");
                        if( shiftIsAvailable )
                        {
                            this.Press("Shift");

                            success = this.TryKeyboardPress(c);
                        }

                        // Set even when Shift is not offered, so the next loop pass moves on to
                        // the alternate keyboard instead of spinning.
                        isShifted = true;
                    }
                    else if( !isAlternateKeyboard )
                    {
                        var alternateKeyboardButton = this.GetVirtualButtons().FirstOrDefault(n => n.Name.Contains("footer"));
                        if( alternateKeyboardButton != null )
                        {
                            this.Press(alternateKeyboardButton.Name);

                            success = this.TryKeyboardPress(c);
                        }

                        isAlternateKeyboard = true;
                        isShifted = false;
                    }
                    else
                    {
                        throw new ArgumentException(String.Format("Could not enter character '{0}'.", c), "text");
                    }
                }
            }
        }

        public void TypeOnThreePanelKeyboard(String text)
        {
            if( text == null ) throw new ArgumentNullException("text");

            Logger.Debug("Typing '" + text + "' on virtual keyboard.");

            // Per character: plain press, "alpha1" pressed up to twice, then "123", then "@#$"
            // only if that button is offered. Press throws when the service does not echo a name,
            // which would end typing with PhoenixInvalidOperationException rather than
            // ArgumentException.
            foreach( var c in text )
            {
                var success = this.TryKeyboardPress(c);
                if( !success )
                {
                    this.Press("alpha1");

                    success = this.TryKeyboardPress(c);
                }

                if( !success )
                {
                    this.Press("alpha1");

                    success = this.TryKeyboardPress(c);
                }

                if( !success )
                {
                    this.Press("123");

                    success = this.TryKeyboardPress(c);
                }

                // Checked first so that without an "@#$" button the character falls through to the
                // ArgumentException below.
                if( !success && this.GetVirtualButtons().Any(n => n.Name == "@#$") )
                {
                    this.Press("@#$");

                    success = this.TryKeyboardPress(c);
                }

                if( !success )
                {
                    throw new ArgumentException(String.Format("Could not enter character '{0}'.", c), "text");
                }
            }
        }

        private Boolean TryKeyboardPress(Char c)
        {
            // Up to 3 attempts, sleeping 100 ms after each miss (about 300 ms worst case). Any
            // non-empty reply counts as success; exceptions from CallService are not retried.
            for( var pressAttempts = 0; pressAttempts < 3; pressAttempts += 1 )
            {
                if( !String.IsNullOrEmpty(this.CallService(n => n.PressVirtualButton(c.ToString()))) ) return true;

                Thread.Sleep(100);
            }

            return false;
        }

        public Boolean WaitForVirtualButton(String buttonName, TimeSpan waitTime)
        {
            Logger.Debug("Waiting for virtual button " + buttonName + ".");

            // The predicate fetches the button list again each time it is evaluated, and matching
            // is case-sensitive.
            var result = Wait.ForTrue(() =>
                StringMatcher.HasMatch(buttonName, this.GetVirtualButtons().Select(m => m.Name), StringMatch.Exact, ignoreCase: false),
                waitTime);

            return result;
        }

        public Boolean WaitForVirtualButton(String buttonName, StringMatch match, TimeSpan waitTime)
        {
            Logger.Debug("Waiting for virtual button like '" + buttonName + "'.");

            var result = Wait.ForTrue(() =>
                StringMatcher.HasMatch(buttonName, this.GetVirtualButtons().Select(m => m.Name), match, ignoreCase: false),
                waitTime);

            return result;
        }

        public Boolean WaitForDisplayedText(String text, TimeSpan waitTime)
        {
            Logger.Debug("Waiting for text '" + text + "'.");

            // Each evaluation re-reads the displayed strings from the service; matching is exact
            // and case-sensitive.
            var result = Wait.ForTrue(() =>
                StringMatcher.HasMatch(text, this.GetDisplayedStrings(), StringMatch.Exact, ignoreCase: false),
                waitTime);

            return result;
        }

        public Boolean WaitForDisplayedText(String text, StringMatch match, TimeSpan waitTime)
        {
            Logger.Debug("Waiting for text like '" + text + "'.");

            var result = Wait.ForTrue(() =>
                StringMatcher.HasMatch(text, this.GetDisplayedStrings(), match, ignoreCase: false),
                waitTime);

            return result;
        }

        public Image ScreenCapture()
        {
            Logger.Debug("Acquiring screen capture.");

            // Two service calls: the raw image bytes, then the display resolution needed to decode
            // them.
            var bytes = this.CallService(n => n.RetrieveImage());
            var displayInfo = this.GetDisplayInfo();
            var image = ScreenCaptureImage.FromPhoenixBytes(bytes, displayInfo.HorizontalResolution, displayInfo.VerticalResolution);

            return image;
        }

        public DisplayInfoResponse GetDisplayInfo()
        {
            var result = this.CallService(n => n.GetDisplayInfo());

            return result;
        }

        /// <summary>
        /// Catch order matters: FaultException and EndpointNotFoundException both derive from
        /// CommunicationException and must come before it, and TimeoutException is not a
        /// CommunicationException. Any other exception type passes through unchanged, and a fault
        /// keeps only its message, not the original exception.
        /// </summary>
        private T CallService<T>(Func<RemoteControlPanelClient, T> action)
        {
            try
            {
                // The first call here triggers client creation, so errors thrown while building
                // the client pass through the same catches.
                return action(_remoteControlPanel.Value);
            }
            catch( FaultException ex )
            {
                this.LogException(ex);

                throw new PhoenixInvalidOperationException(ex.Message);
            }
            catch( TimeoutException ex )
            {
                this.LogException(ex);

                throw new DeviceCommunicationException("Remote Control Panel service at " + _address + " did not respond.", ex);
            }
            catch( EndpointNotFoundException ex )
            {
                this.LogException(ex);

                throw new DeviceCommunicationException("Remote Control Panel service could not be found at " + _address + ".", ex);
            }
            catch( CommunicationException ex )
            {
                this.LogException(ex);

                throw new DeviceCommunicationException("Remote Control Panel service at " + _address + " could not be contacted.", ex);
            }
        }

        private void LogException(Exception ex)
        {
            Logger.Error("Call to Remote Control Panel service at " + _address + " threw " + ex.GetType().Name + ": " + ex.Message, ex);
        }

        public void Dispose()
        {
            if( _remoteControlPanel.IsValueCreated )
            {
                _remoteControlPanel.Value.CloseOrAbort();
            }
        }
    }
}
