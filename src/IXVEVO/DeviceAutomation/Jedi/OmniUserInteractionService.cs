using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Net;
using System.ServiceModel;
using System.ServiceModel.Security;
using System.Threading;
using IXVEVO.DeviceAutomation.Jedi.OmniUserInteraction;

namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// Defines an object that communicates with the Omni user interafce related services.
    /// </summary>
    internal sealed class OmniUserInteractionService : IDisposable
    {
        /// <summary>
        /// Set only when the control panel client is first created, by CreateControlPanelClient:
        /// the plain address in system test mode, otherwise the debug address. Control panel error
        /// messages read it, and until that client exists it is null.
        /// </summary>
        private string _cpqAddress;
        private readonly string _address;
        private readonly string _debugAddress;
        private readonly string _adminPassword;

        /// <summary>
        /// The three clients are created lazily, on first use, so building this service makes no
        /// network calls. Each factory may turn on system test mode on the device.
        /// </summary>
        private readonly Lazy<OmniTesterClient> _omniTester;
        private readonly Lazy<OmniTouchClient> _omniTouch;
        private readonly Lazy<ControlPanelClient> _controlPanel;

        /// <summary>
        /// This is the polling interval for every WaitForState and WaitForValue overload. A 10
        /// second wait therefore checks the device about 20 times.
        /// </summary>
        private readonly TimeSpan _waitInterval = TimeSpan.FromMilliseconds(500);
        /// <summary>
        /// Press, TypeOnVirtualKeyboard and TypeOnNumericKeypad allow this long for their target to
        /// become useable before they act.
        /// </summary>
        private readonly TimeSpan _transitionWait = TimeSpan.FromSeconds(3);

        /// <summary>
        /// Initializes a new instance of the OmniUserInteractionService class using the specified address and admin password. This overload should
        /// only be used if the debug address cannot be determined.
        /// </summary>
        /// <param name="address">The network address of the device.</param>
        /// <param name="adminPassword">The password for admin.</param>
        public OmniUserInteractionService(DeviceNetworkAddress address, string adminPassword)
            : this(address, address, adminPassword)
        {
        }

        /// <summary>
        /// Initializes a new instance of the OmniUserInteractionService class using the specified control panel and debug addresses.
        /// </summary>
        /// <param name="address">The network address of the device.</param>
        /// <param name="debugAddress">The network address of the device's debug port.</param>
        /// <param name="adminPassword">The password for admin.</param>
        public OmniUserInteractionService(DeviceNetworkAddress address, DeviceNetworkAddress debugAddress, string adminPassword)
        {
            // StringAddress is checked as well as the address object, so a null address and an
            // address with no string both fail here. The debug address gets the same check below.
            if (address?.StringAddress == null)
                throw new ArgumentNullException("address");
            _address = address.StringAddress;

            if (debugAddress?.StringAddress == null)
                throw new ArgumentNullException("debugAddress");
            _debugAddress = debugAddress.StringAddress;

            _adminPassword = adminPassword;

            // The false argument selects LazyThreadSafetyMode.None. If the value is touched from
            // more than one thread, the factory can run twice and the result is undefined, so one
            // instance should be used from one thread at a time.
            _omniTester = new Lazy<OmniTesterClient>(CreateOmniTesterClient, false);
            _omniTouch = new Lazy<OmniTouchClient>(CreateOmniTouchClient, false);
            _controlPanel = new Lazy<ControlPanelClient>(CreateControlPanelClient, false);
        }

        /// <summary>
        /// Turns on system test mode before connecting. The result of Enable is ignored here, so
        /// the connect is tried even when enabling fails. The 300 second value is passed to the
        /// client as its timeout.
        /// </summary>
        private OmniTesterClient CreateOmniTesterClient()
        {
            using (var systemTest = new JediSystemTest(_address, _adminPassword))
            {
                systemTest.Enable();
            }

            var omniTester = new OmniTesterClient(_address, TimeSpan.FromSeconds(300));
            try
            {
                // Connect failures become DeviceCommunicationException. Because this runs inside
                // the Lazy factory, a Lazy with no thread safety does not cache the exception, and
                // the next call tries to create the client again.
                omniTester.Connect();
            }
            catch (TimeoutException ex)
            {
                LogException(ex);
                throw new DeviceCommunicationException(
                    "Omni User Interaction service at " + _address + " did not respond.", ex);
            }
            catch (WebInspectorException ex)
            {
                LogException(ex);
                throw new DeviceCommunicationException(
                    "Omni User Interaction service at " + _address + " encountered an error: " + ex.Message, ex);
            }

            return omniTester;
        }

        private OmniTouchClient CreateOmniTouchClient()
        {
            var client = new OmniTouchClient(_address);

            return client;
        }

        /// <summary>
        /// The client mode and its address are chosen together. A device that accepts system test
        /// mode is reached at its plain address; otherwise the client falls back to development
        /// mode on the debug port. _cpqAddress is recorded so that later error messages name the
        /// address actually in use.
        /// </summary>
        private ControlPanelClient CreateControlPanelClient()
        {
            bool systemTest;
            ControlPanelClientMode mode;

            // try to enable system test mode
            using (var jedi = new JediSystemTest(_address, _adminPassword))
            {
                systemTest = jedi.Enable();
                if (systemTest)
                {
                    mode = ControlPanelClientMode.SystemTest;
                    _cpqAddress = _address;
                }
                else
                {
                    mode = ControlPanelClientMode.Development;
                    _cpqAddress = _debugAddress;
                }
            }

            var client = new ControlPanelClient(_cpqAddress, mode) { AdminPassword = _adminPassword };

            return client;
        }

        /// <summary>
        /// Gets the current number of matching elements in the device's content frame.
        /// </summary>
        /// <param name="elementSelector">A css selector that specifies an element or set of elements.</param>
        /// <returns>The number of matching elements.</returns>
        public int GetCount(string elementSelector)
        {
            if (elementSelector == null)
                throw new ArgumentNullException("elementSelector");

            return CallOmniTester(client => client.GetCount(elementSelector));
        }

        /// <summary>
        /// Gets a string from the device's current language string table.
        /// </summary>
        /// <param name="id">The id of the string.</param>
        /// <returns>The string.</returns>
        public string GetString(string id)
        {
            if (id == null)
                throw new ArgumentNullException("id");

            return CallOmniTester(client => client.GetStringFromStringId(id));
        }

        /// <summary>
        /// Checks whether an element has the specified state.
        /// </summary>
        /// <param name="elementSelector">A css selector that specifies an element or set of elements.</param>
        /// <param name="state">An element state.</param>
        /// <returns>True if the the element has the specified state, false otherwise.</returns>
        public bool CheckState(string elementSelector, OmniElementState state)
        {
            if (elementSelector == null)
                throw new ArgumentNullException("elementSelector");

            // Several states are built from others. ActiveElement needs Useable, which in turn
            // needs the element to be visible, not marked hp-hidden and not moving. The
            // class-based states work by appending a class to the selector, so the selector must
            // end in a compound part that a class suffix can extend.
            switch (state)
            {
                case OmniElementState.ActiveElement:
                    return CheckState(elementSelector, OmniElementState.Useable)
                        && IsActive(elementSelector);
                case OmniElementState.Constrained:
                    // This relies on CSS compound syntax: "#a" plus ".hp-constrained" gives
                    // "#a.hp-constrained". That only matches when the same element carries the
                    // class. A selector that ends in a combinator or pseudo-element would produce
                    // a different or invalid query.
                    return Exists(elementSelector + ".hp-constrained");
                case OmniElementState.Disabled:
                    return Exists(elementSelector)
                        && IsDisabled(elementSelector);
                case OmniElementState.Enabled:
                    return Exists(elementSelector)
                        && !IsDisabled(elementSelector);
                case OmniElementState.Exists:
                    return Exists(elementSelector);
                case OmniElementState.Hidden:
                    // Hidden is simply the inverse of IsVisible. It does not check that the
                    // element exists, so whether a missing element counts as hidden depends on
                    // what the tester returns or throws for it.
                    return !IsVisible(elementSelector);
                case OmniElementState.Locked:
                    // Any one of these three class markers is enough for the element to count as
                    // locked.
                    return Exists(elementSelector + ".hp-permission-denied")
                        || Exists(elementSelector + ".hp-locked")
                        || Exists(elementSelector + ".locked");
                case OmniElementState.Selected:
                    // These three class markers are the same ones GetIds collects for
                    // OmniIdCollectionType.Selected. Keep the two lists in step.
                    return Exists(elementSelector + ".selected")
                        || Exists(elementSelector + ".hp-selected")
                        || Exists(elementSelector + ".hp-preview-selected");
                case OmniElementState.Useable:
                    return IsVisible(elementSelector)
                        && !Exists(elementSelector + ".hp-hidden")
                        && !IsMoving(elementSelector);
                case OmniElementState.VisibleCompletely:
                    return IsCompletelyVisible(elementSelector)
                        && !Exists(elementSelector + ".hp-hidden");
                case OmniElementState.VisiblePartially:
                    return IsVisible(elementSelector)
                        && !Exists(elementSelector + ".hp-hidden");
                // Any enum value not handled above is rejected rather than treated as false.
                default:
                    throw new ArgumentException(string.Format("Element state {0} is not supported.", state), "state");
            }

            bool Exists(string selector)
            {
                return CallOmniTester(client => client.Exists(selector));
            }

            bool IsVisible(string selector)
            {
                return CallOmniTester(client => client.IsVisible(selector));
            }

            bool IsCompletelyVisible(string selector)
            {
                return CallOmniTester(client => client.IsCompletelyVisible(selector));
            }

            bool IsActive(string selector)
            {
                return CallOmniTester(client => client.IsActive(selector));
            }

            bool IsDisabled(string selector)
            {
                return CallOmniTester(client => client.IsDisabled(selector));
            }

            // The element is sampled checkpoints times, sleeping frequency milliseconds between
            // samples. With the defaults that means two location reads about 20 ms apart. A change
            // between any two samples means the element is moving; if it disappears mid-check, it
            // is reported as not moving.
            bool IsMoving(string selector, int checkpoints = 2, int frequency = 20)
            {
                try
                {
                    var jsLocation = CallOmniTester(client => client.GetLocation(selector));
                    for (var i = 1; i < checkpoints; ++i)
                    {
                        // This compares against the first sample each time, not the previous one.
                        // It uses != on whatever type GetLocation returns, so the result depends
                        // on that type's equality operator.
                        if (jsLocation != CallOmniTester(client => client.GetLocation(selector)))
                            return true;
                        // Sleeps only after an unchanged sample, so a detected move returns at
                        // once.
                        Thread.Sleep(frequency);
                    }
                    return false;
                }
                catch (ElementNotFoundException)
                {
                    return false;
                }
            }
        }

        /// <summary>
        /// Gets an IEnumerable of element IDs under a node in the SPA content frame.
        /// </summary>
        /// <param name="elementSelector">Specifies a node.</param>
        /// <param name="collectionType">Specifies a subset of IDs that belong to an element or one of its children.</param>
        /// <returns>An IEnumerable representing a collection of element IDs.</returns>
        public IEnumerable<string> GetIds(string elementSelector, OmniIdCollectionType collectionType)
        {
            // Returns an empty collection, not null, when nothing matches. Duplicates are removed
            // before returning, which matters for Selected: one element can carry more than one
            // selected class and would otherwise be listed twice.
            var ids = new List<string>();

            switch (collectionType)
            {
                case OmniIdCollectionType.Self:
                    // There is no null check on elementSelector here, unlike the other public
                    // members; the tester receives whatever is passed.
                    ids.AddRange(CallOmniTester(client => client.GetIds(elementSelector)));
                    break;
                case OmniIdCollectionType.Children:
                    ids.AddRange(CallOmniTester(client => client.GetChildrenIds(elementSelector)));
                    break;
                case OmniIdCollectionType.Descendants:
                    ids.AddRange(CallOmniTester(client => client.GetDescendantIds(elementSelector)));
                    break;
                case OmniIdCollectionType.Selected:
                    // Three separate tester queries are made, one per selected-class marker, and
                    // their results are merged.
                    ids.AddRange(CallOmniTester(client => client.GetIds(elementSelector + ".selected")));
                    ids.AddRange(CallOmniTester(client => client.GetIds(elementSelector + ".hp-selected")));
                    ids.AddRange(CallOmniTester(client => client.GetIds(elementSelector + ".hp-preview-selected")));
                    break;
                default:
                    throw new ArgumentException(string.Format("ID collection type {0} is not supported.", collectionType), "collectionType");
            }

            return new ReadOnlyCollection<string>(ids.Distinct().ToList());
        }

        /// <summary>
        /// Gets the bounding box of an element in the SPA content frame.
        /// </summary>
        /// <param name="elementSelector">The ID of an element.</param>
        /// <returns>The bounding box of the element.</returns>
        public BoundingBox GetBoundingBox(string elementSelector)
        {
            if (elementSelector == null)
                throw new ArgumentNullException("elementSelector");

            var jsRect = CallOmniTester(client => client.GetLocation(elementSelector));
            // Converts the location's left/top and width/height into a BoundingBox.
            return new BoundingBox(new Coordinate(jsRect.Left, jsRect.Top), new Size(jsRect.Width, jsRect.Height));
        }

        /// <summary>
        /// Gets a string value from an element.
        /// </summary>
        /// <param name="elementSelector">A css selector that specifies an element or set of elements.</param>
        /// <param name="propertyName">The name of a property accessible from the specified element.</param>
        /// <param name="propertyType">The type of a property to access.</param>
        /// <returns>A string value.</returns>
        /// <exception cref="IXVEVO.DeviceAutomation.Jedi.OmniUserInteraction.OmniInvalidOperationException">Thrown when the element at the specified selector does not have a property at the passed in name.</exception>
        public string GetValue(string elementSelector, string propertyName, OmniPropertyType propertyType)
        {
            if (elementSelector == null)
                throw new ArgumentNullException("elementSelector");
            if (propertyName == null)
                throw new ArgumentNullException("propertyName");

            // A missing property comes back from the tester as KeyNotFoundException. It is
            // rethrown as OmniInvalidOperationException that names both the selector and the
            // property.
            try
            {
                switch (propertyType)
                {
                    case OmniPropertyType.Attribute:
                        return CallOmniTester(client => client.GetAttributeFromElement(elementSelector, propertyName));
                    case OmniPropertyType.Css:
                        return CallOmniTester(client => client.GetCssFromElement(elementSelector, propertyName));
                    case OmniPropertyType.Property:
                        {
                            return CallOmniTester(client => client.GetPropertyFromElement(elementSelector, propertyName));
                        }
                    default:

                        throw new ArgumentException(string.Format("Property type {0} is not supported.", propertyType), "propertyType");
                }
            }
            catch (KeyNotFoundException)
            {
                throw new OmniInvalidOperationException("The element specified by selector " + elementSelector + " does not have a property '" + propertyName + "'.");
            }
        }

        /// <summary>
        /// Gets a value from an element.
        /// </summary>
        /// <typeparam name="T">A value type.</typeparam>
        /// <param name="elementSelector">A css selector that specifies an element or set of elements.</param>
        /// <param name="propertyName">The name of a property accessible from the specified element.</param>
        /// <param name="propertyType">The type of a property to access.</param>
        /// <returns>A value of the specified value type.</returns>
        /// <exception cref="IXVEVO.DeviceAutomation.Jedi.OmniUserInteraction.OmniInvalidOperationException">Thrown when the element at the specified selector does not have a property at the passed in name.</exception>
        public T GetValue<T>(string elementSelector, string propertyName, OmniPropertyType propertyType)
            where T : struct
        {
            if (elementSelector == null)
                throw new ArgumentNullException("elementSelector");
            if (propertyName == null)
                throw new ArgumentNullException("propertyName");

            // Same mapping as the string overload, but the tester converts the value to T.
            try
            {
                switch (propertyType)
                {
                    case OmniPropertyType.Attribute:
                        return CallOmniTester(client => client.GetAttributeFromElement<T>(elementSelector, propertyName));
                    case OmniPropertyType.Css:
                        return CallOmniTester(client => client.GetCssFromElement<T>(elementSelector, propertyName));
                    case OmniPropertyType.Property:
                        return CallOmniTester(client => client.GetPropertyFromElement<T>(elementSelector, propertyName));
                    default:
                        throw new ArgumentException(string.Format("Property type {0} is not supported.", propertyType), "propertyType");
                }
            }
            catch (KeyNotFoundException)
            {
                throw new OmniInvalidOperationException("The element specified by selector " + elementSelector + " does not have a property '" + propertyName + "'.");
            }
        }

        /// <summary>
        /// Clicks on an element in the SPA content frame.
        /// </summary>
        /// <param name="elementSelector">A css selector that specifies an element or set of elements.</param>
        public void Press(string elementSelector)
        {
            if (elementSelector == null)
                throw new ArgumentNullException("elementSelector");

            // Waits up to _transitionWait (3 seconds) for the element to become useable. This
            // covers elements that are still animating or appearing.
            if (WaitForState(elementSelector, OmniElementState.Useable, _transitionWait))
            {
                Coordinate touchCoordinate;

                var location = CallOmniTester(client => client.GetLocation(elementSelector));
                // The tap goes to the element's centre when that is visible. Otherwise it goes to
                // the first visible corner, moved one pixel inward so that the tap lands inside
                // the element and not on its border. For example, with Left 10 and Top 20, a
                // visible top-left corner is tapped at (11, 21).
                if (location.CenterVisible)
                {
                    touchCoordinate = new Coordinate(location.CenterX, location.CenterY);
                }
                else if (location.TopLeftVisible)
                {
                    touchCoordinate = new Coordinate(location.Left + 1, location.Top + 1);
                }
                else if (location.TopRightVisible)
                {
                    touchCoordinate = new Coordinate(location.Right - 1, location.Top + 1);
                }
                else if (location.BottomLeftVisible)
                {
                    touchCoordinate = new Coordinate(location.Left + 1, location.Bottom - 1);
                }
                else if (location.BottomRightVisible)
                {
                    touchCoordinate = new Coordinate(location.Right - 1, location.Bottom - 1);
                }
                else
                {
                    throw new OmniInvalidOperationException("The element specified by selector " + elementSelector + " is not visible.");
                }

                Logger.Debug("Pressing " + elementSelector + ".");
                // Passes the screen coordinates plus the arguments 1 and 100 to Tap. PressScreen
                // passes the same two values.
                CallOmniTouch(client => client.Tap(touchCoordinate.X, touchCoordinate.Y, 1, 100));
            }
            else
            {
                // This check only decides which exception the caller gets: an element that exists
                // but is not useable gives OmniInvalidOperationException, and a missing one gives
                // ElementNotFoundException.
                if (CheckState(elementSelector, OmniElementState.Exists))
                {
                    throw new OmniInvalidOperationException("The element specified by selector " + elementSelector + " is not useable.");
                }
                else
                {
                    throw new ElementNotFoundException("The element specified by selector " + elementSelector + " does not exist.");
                }
            }
        }

        /// <summary>
        /// Clicks on an element in the SPA content frame and waits to a specified interval to see if a new element become active.
        /// </summary>
        /// <param name="elementSelector">A css selector that specifies an element or set of elements.</param>
        /// <param name="newElementSelector">A css selector that specifies a new element or set of elements.</param>
        /// <param name="state">An element state.</param>
        /// <param name="waitTime">A timespan to wait.</param>
        /// <returns>True if the the new element escapes the specified state before the wait interval, false otherwise.</returns>
        public bool PressWait(string elementSelector, string newElementSelector, OmniElementState state, TimeSpan waitTime)
        {
            Press(elementSelector);
            // The result of the wait is returned as-is. Press itself throws if the first element
            // cannot be pressed.
            return WaitForState(newElementSelector, state, waitTime);
        }

        /// <summary>
        /// Types text on the device's virtual keyboard using html elements.
        /// </summary>
        /// <param name="text">Any string of characters.</param>
        public void TypeOnVirtualKeyboard(string text)
        {
            if (text == null)
                throw new ArgumentNullException("text");

            // The result of this wait is ignored. If the keyboard never becomes useable, typing is
            // still attempted, and errors then surface through IsDoneTyping.
            WaitForState("#hpid-keyboard", OmniElementState.Useable, _transitionWait);
            Logger.Debug("Typing '" + text + "' on virtual keyboard.");
            CallOmniTester(client => client.TypeOnVirtualKeyboard(text, false));
            // Typing is started, then polled every 100 ms for up to 60 seconds until the device
            // reports that it has finished.
            var doneTyping = Wait.ForTrue(() => IsDoneTyping(), TimeSpan.FromSeconds(60), TimeSpan.FromMilliseconds(100));
            if (!doneTyping)
            {
                throw new OmniInvalidOperationException("Typing did not complete successfully.");
            }
        }

        /// <summary>
        /// Reads the status code from IsTyping. The code maps -1 to finished, -2 to a character
        /// missing from the keyboard, -3 to the keyboard element not being found, and any other
        /// value below -1 to an unknown error. Values above -1 are taken to mean that typing is
        /// still going on.
        /// </summary>
        private bool IsDoneTyping()
        {
            var result = CallOmniTester(n => n.IsTyping());
            if (result < -1)
            {
                switch (result)
                {
                    case -3:
                        throw new OmniInvalidOperationException("Keyboard element not found.");
                    case -2:
                        throw new OmniInvalidOperationException("Character not found on keyboard.");
                    default:
                        throw new OmniInvalidOperationException("Unknown error while typing.");
                }
            }
            return result == -1;
        }

        /// <summary>
        /// Types text on the device's numeric keypad using html elements.
        /// </summary>
        /// <param name="text">Any string of characters.</param>
        public void TypeOnNumericKeypad(string text)
        {
            if (text == null)
                throw new ArgumentNullException("text");

            Logger.Debug("Typing '" + text + "' on numeric keypad.");
            // As with the virtual keyboard, the result of this wait is ignored. Unlike it,
            // completion is not polled afterwards.
            WaitForState(".hp-keypad", OmniElementState.Useable, _transitionWait);
            CallOmniTester(client => client.TypeOnNumericKeypad(text));
        }

        /// <summary>
        /// Scrolls an element into the visible frame of the SPA content frame.
        /// </summary>
        /// <param name="elementSelector">A css selector that specifies an element or set of elements.</param>
        public void ScrollToItem(string elementSelector)
        {
            if (elementSelector == null)
                throw new ArgumentNullException("elementSelector");

            // An element that is already useable is left alone, so no scrolling happens.
            if (!CheckState(elementSelector, OmniElementState.Useable))
            {
                Logger.Debug("Scrolling to " + elementSelector + ".");

                // Try to scroll only to the item's position on the page, scrolling through pages if necessary.
                if (CheckState(elementSelector + ".hp-homescreen-button", OmniElementState.Exists))
                {
                    var itemIds = GetIds(elementSelector, OmniIdCollectionType.Self);
                    // When the selector matches zero or several buttons, nothing is done here, and
                    // the check after the branch reports the failure.
                    if (itemIds.Count() == 1)
                    {
                        var id = itemIds.First();

                        var pageCount = GetCount(".hp-homescreen-folder-view:last .hp-smart-grid-page");
                        // Pages are indexed from 0 to match jQuery-style :eq(). The loop does not
                        // stop at the first matching page, so if more than one page holds the id,
                        // the last of them ends up shown.
                        for (var i = 0; i < pageCount; ++i)
                        {
                            var pageItemIds = GetIds(string.Format(".hp-homescreen-folder-view:last .hp-smart-grid-page:eq({0})", i), OmniIdCollectionType.Children);
                            // The result of this wait is ignored. If the indicator is never
                            // useable, the following Press throws.
                            WaitForState(string.Format(".hp-homescreen-folder-view:last .hp-smart-grid-page-indicator:eq({0})", i), OmniElementState.Useable, TimeSpan.FromSeconds(10));
                            if (pageItemIds.Contains(id))
                            {
                                Press(string.Format(".hp-homescreen-folder-view:last .hp-smart-grid-page-indicator:eq({0})", i));
                                WaitForState(string.Format(".hp-homescreen-folder-view:last .hp-smart-grid-page-indicator:eq({0})", i), OmniElementState.Selected, TimeSpan.FromSeconds(10));
                                WaitForState(string.Format(".hp-homescreen-folder-view:last .hp-smart-grid-page:eq({0})", i), OmniElementState.VisibleCompletely, TimeSpan.FromSeconds(10));
                            }
                        }
                    }
                }
                else
                {
                    CallOmniTester(client => client.ScrollTo(elementSelector));
                }

                // Checks again after scrolling, and when the element is still not useable,
                // separates "exists but unreachable" from "missing".
                if (!CheckState(elementSelector, OmniElementState.Useable))
                {
                    if (CheckState(elementSelector, OmniElementState.Exists))
                    {
                        throw new OmniInvalidOperationException("Unable to scroll to " + elementSelector + ".");
                    }
                    else
                    {
                        throw new ElementNotFoundException("The element specified by selector " + elementSelector + " does not exist.");
                    }
                }
            }
        }

        /// <summary>
        /// Scrolls an element into the visible frame of the SPA content frame and clicks on it.
        /// </summary>
        /// <param name="elementSelector">A css selector that specifies an element or set of elements.</param>
        public void ScrollPress(string elementSelector)
        {
            ScrollToItem(elementSelector);
            Press(elementSelector);
        }

        /// <summary>
        /// Clicks on an element in the SPA content frame and waits to a specified interval to see if a new element become active.
        /// </summary>
        /// <param name="elementSelector">A css selector that specifies an element or set of elements.</param>
        /// <param name="newElementSelector">A css selector that specifies a new element or set of elements.</param>
        /// <param name="state">A element state.</param>
        /// <param name="waitTime">A timespan to wait.</param>
        /// <returns>True if the the new element escapes the specified state before the wait interval, false otherwise.</returns>
        public bool ScrollPressWait(string elementSelector, string newElementSelector, OmniElementState state, TimeSpan waitTime)
        {
            // ScrollToItem throws if the element cannot be made useable, so PressWait only runs on
            // a reachable element.
            ScrollToItem(elementSelector);
            return PressWait(elementSelector, newElementSelector, state, waitTime);
        }

        /// <summary>
        /// Sets the value of a range input element.
        /// </summary>
        /// <param name="elementSelector">A css selector that specifies an element or set of elements.</param>
        /// <param name="value">A slider value.</param>
        public void SetSliderValue(string elementSelector, int value)
        {
            if (elementSelector == null)
                throw new ArgumentNullException("elementSelector");

            Logger.Debug(string.Format("Setting value of {0} to {1}.", elementSelector, value));
            CallOmniTester(client => client.SetSliderValue(elementSelector, value));
        }

        /// <summary>
        /// Waits for an element to have a particular state.
        /// </summary>
        /// <param name="elementSelector">A css selector that specifies an element or set of elements.</param>
        /// <param name="state">A specific state the elements must have.</param>
        /// <param name="waitTime">The amount of time to wait for the condition to be met.</param>
        /// <returns>True if the condition is met within the wait time, otherwise false.</returns>
        public bool WaitForState(string elementSelector, OmniElementState state, TimeSpan waitTime)
        {
            Logger.Debug(string.Format("Waiting for {0} to have state {1}.", elementSelector, state));
            // Polls CheckState every _waitInterval until it returns true or waitTime runs out.
            // Exceptions from CheckState, such as communication errors, are not caught here.
            return Wait.ForTrue(() => CheckState(elementSelector, state), waitTime, _waitInterval);
        }

        /// <summary>
        /// Waits for an element to have a particular state.
        /// </summary>
        /// <param name="elementSelector">A css selector that specifies an element or set of elements.</param>
        /// <param name="state">A specific state the elements must have.</param>
        /// <param name="stateIs">A whether the element is in or out of the specified state.</param>
        /// <param name="waitTime">The amount of time to wait for the condition to be met.</param>
        /// <returns>True if the condition is met within the wait time, otherwise false.</returns>
        public bool WaitForState(string elementSelector, OmniElementState state, bool stateIs, TimeSpan waitTime)
        {
            var outOf = stateIs ? "have" : "not have";
            Logger.Debug(string.Format("Waiting for {0} to {1} state {2}.", elementSelector, outOf, state));
            // Compares each poll with stateIs, so passing false waits for the element to leave the
            // state.
            return Wait.ForEquals(() => CheckState(elementSelector, state), stateIs, waitTime, _waitInterval);
        }

        /// <summary>
        /// Waits for an element's property to be a specified value
        /// </summary>
        /// <param name="elementSelector">A css selector that specifies an element or set of elements.</param>
        /// <param name="propertyName">The name of the property to check.</param>
        /// <param name="propertyType">The type of property to check.</param>
        /// <param name="propertyValue">The expected result of calling GetValue(elementSelector, propertyName, propertyType).</param>
        /// <param name="waitTime">>The maximum time to wait before comparing the expected and actual results.</param>
        /// <returns>
        /// If propertyValue equals GetValue(elementSelector, propertyName, propertyType) within waitTime, 
        /// then the method returns true as soon as the values are equal; otherwise, false.
        /// </returns>
        public bool WaitForValue(string elementSelector, string propertyName, OmniPropertyType propertyType, string propertyValue, TimeSpan waitTime)
        {
            Logger.Debug("Waiting for " + elementSelector + " to have " + propertyName + " = '" + propertyValue + "'.");
            // Each poll calls GetValue, which throws OmniInvalidOperationException when the
            // property is missing; this method does not catch it.
            return Wait.ForEquals(() => GetValue(elementSelector, propertyName, propertyType), propertyValue, waitTime, _waitInterval);
        }

        /// <summary>
        /// Waits for an element's property to be a specified value
        /// </summary>
        /// <param name="elementSelector">A css selector that specifies an element or set of elements.</param>
        /// <param name="propertyName">The name of the property to check.</param>
        /// <param name="propertyType">The type of property to check.</param>
        /// <param name="propertyValue">The expected result of calling GetValue(elementSelector, propertyName, propertyType).</param>
        /// <param name="match">The comparison method to use for comparing strings.</param>
        /// <param name="waitTime">>The maximum time to wait before comparing the expected and actual results.</param>
        /// <returns>
        /// If propertyValue equals GetValue(elementSelector, propertyName, propertyType) within waitTime, 
        /// then the method returns true as soon as the values are equal; otherwise, false.
        /// </returns>
        public bool WaitForValue(string elementSelector, string propertyName, OmniPropertyType propertyType, string propertyValue, StringMatch match, TimeSpan waitTime)
        {
            Logger.Debug("Waiting for " + elementSelector + " to have " + propertyName + " like '" + propertyValue + "'.");
            return Wait.ForEquals(() => GetValue(elementSelector, propertyName, propertyType), propertyValue, match, waitTime, _waitInterval);
        }

        /// <summary>
        /// Waits for an element's property to be a specified value
        /// </summary>
        /// <typeparam name="T">The type of the actualValue value</typeparam>
        /// <param name="elementSelector">A css selector that specifies an element or set of elements.</param>
        /// <param name="propertyName">The name of the property to check.</param>
        /// <param name="propertyType">The type of property to check.</param>
        /// <param name="propertyValue">The expected result of calling GetValue(elementSelector, propertyName, propertyType).</param>
        /// <param name="waitTime">>The maximum time to wait before comparing the expected and actual results.</param>
        /// <returns>
        /// If propertyValue equals GetValue(elementSelector, propertyName, propertyType) within waitTime, 
        /// then the method returns true as soon as the values are equal; otherwise, false.
        /// </returns>
        public bool WaitForValue<T>(string elementSelector, string propertyName, OmniPropertyType propertyType, T propertyValue, TimeSpan waitTime)
            where T : struct
        {
            Logger.Debug(string.Format("Waiting for {0} to have {1} = '{2}'.", elementSelector, propertyName, propertyValue));
            return Wait.ForEquals(() => GetValue<T>(elementSelector, propertyName, propertyType), propertyValue, waitTime, _waitInterval);
        }

        /// <summary>
        /// Clicks on the device's touch screen.
        /// </summary>
        /// <param name="coordinate">A screen coordinate.</param>
        public void PressScreen(Coordinate coordinate)
        {
            Logger.Debug(string.Format("Pressing coordinate {0}.", coordinate));
            CallOmniTouch(client => client.Tap(coordinate.X, coordinate.Y, 1, 100));
        }

        /// <summary>
        /// Swipes on the device's touch screen.
        /// </summary>
        /// <param name="start">A start screen coordinate.</param>
        /// <param name="end">A end screen coordinate.</param>
        /// <param name="duration">The duration of the swipe.</param>
        public void SwipeScreen(Coordinate start, Coordinate end, TimeSpan duration)
        {
            Logger.Debug(string.Format("Swiping from {0} to {1}.", start, end));
            // Truncates the duration to whole milliseconds, so anything below 1 ms becomes 0.
            CallOmniTouch(client => client.Gesture(start.X, start.Y, end.X, end.Y, (int)duration.TotalMilliseconds));
        }

        /// <summary>
        /// Clicks on the device's home button.
        /// </summary>
        public void PressHome()
        {
            Logger.Debug("Pressing the home button.");
            CallControlPanel(n => n.PressHardKey(PanelButton.Home));
        }

        /// <summary>
        /// Taps keys on the physical keyboard.
        /// </summary>
        /// <param name="text">Any string of characters.</param>
        public void Type(string text)
        {
            if (text == null)
                throw new ArgumentNullException("text");

            Logger.Debug("Typing '" + text + "' on physical keyboard.");
            CallControlPanel(client => client.TypeOnPhysicalKeyboard(text, true));
        }

        /// <summary>
        /// Signal that the user is active on the device's touch screen.
        /// </summary>
        public void SignalUserActivity()
        {
            CallControlPanel(n => n.SignalUserActivity());
        }

        private void CallOmniTester(Action<OmniTesterClient> action)
        {
            // The adapter returns a dummy value so that void calls share the same error mapping
            // and retry path as calls that return a value.
            CallOmniTester<bool>(client =>
            {
                action.Invoke(client);
                return true;
            });
        }

        private T CallOmniTester<T>(Func<OmniTesterClient, T> action, bool allowRetry = true)
        {
            try
            {
                return action.Invoke(_omniTester.Value);
            }
            catch (RuntimeEvaluateException ex)
            {
                LogException(ex);
                // The "does not exist" message is matched in the case-insensitive containment
                // mode, and such errors become ElementNotFoundException. Every other script error
                // becomes OmniInvalidOperationException, and the original exception is not kept as
                // the inner exception.
                if (StringMatcher.IsMatch("does not exist", ex.Message, StringMatch.Contains, true))
                {
                    throw new ElementNotFoundException(ex.Message);
                }
                else
                {
                    throw new OmniInvalidOperationException(
                        "Omni User Interaction service at " + _address + " encountered an error: " + ex.Message);
                }
            }
            catch (TimeoutException ex)
            {
                LogException(ex);
                throw new DeviceCommunicationException(
                    "Omni User Interaction service at " + _address + " did not respond.", ex);
            }
            catch (WebInspectorDisconnectedException)
            {
                Logger.Warn("Web inspector was disconnected.  Reconnecting...");
                // Reconnects the existing client, then calls again with retry allowed. No limit is
                // applied, so a device that keeps disconnecting keeps this path repeating.
                _omniTester.Value.Disconnect();
                _omniTester.Value.Connect();
                return CallOmniTester(action);
            }
            catch (WebInspectorException ex)
            {
                LogException(ex);

                // One retry after enabling system test mode is allowed. The nested call passes
                // false, so a second WebInspectorException propagates instead of looping.
                if (allowRetry)
                {
                    // Enable system test mode to workaround case where sytem test mode is disabled while control panel is running debug mode
                    var systemTest = new JediSystemTest(_address, _adminPassword);
                    if (systemTest.Enable())
                    {
                        return CallOmniTester(action, false);
                    }
                }

                throw new DeviceCommunicationException(
                    "Omni User Interaction service at " + _address + " encountered an error: " + ex.Message, ex);
            }
            catch (WebException ex)
            {
                LogException(ex);
                throw new DeviceCommunicationException(
                    "Omni User Interaction service at " + _address + " encountered an error: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Only WebException gets the system-test retry. Any other exception from the touch client
        /// passes through unchanged.
        /// </summary>
        private void CallOmniTouch(Action<OmniTouchClient> action, bool allowRetry = true)
        {
            try
            {
                action.Invoke(_omniTouch.Value);
            }
            catch (WebException ex)
            {
                LogException(ex);

                if (allowRetry)
                {
                    // Enable system test mode to workaround case where sytem test mode is disabled while control panel is running debug mode
                    using (var systemTest = new JediSystemTest(_address, _adminPassword))
                    {
                        if (systemTest.Enable())
                        {
                            CallOmniTouch(action, false);
                            return;
                        }
                    }
                }

                throw new DeviceCommunicationException(
                    "Omni User Interaction service at " + _address + " encountered an error: " + ex.Message, ex);
            }
        }

        private void CallControlPanel(Action<ControlPanelClient> action, bool allowRetry = true)
        {
            try
            {
                action.Invoke(_controlPanel.Value);
            }
            catch (FaultException ex)
            {
                LogControlPanelException(ex);
                throw new DeviceInvalidOperationException(ex.Message);
            }
            catch (MessageSecurityException ex)
            {
                LogControlPanelException(ex);
                throw new DeviceSecurityException("Admin password for device at " + _address + " is not valid.", ex);
            }
            catch (SecurityNegotiationException ex)
            {
                LogControlPanelException(ex);
                throw new NetworkConfigurationException("Device at " + _address + " does not have a trusted certificate.");
            }
            catch (TimeoutException ex)
            {
                LogControlPanelException(ex);
                throw new DeviceCommunicationException("Control Panel service at " + _cpqAddress + " did not respond.", ex);
            }
            catch (EndpointNotFoundException ex)
            {
                LogControlPanelException(ex);

                // The retry only applies when the client is pointed at the system test port, since
                // that is the mode that stops answering once system test mode is turned off. A
                // client in development mode on the debug address does not retry. Reading Value
                // here is safe because the client was already created by the failed call.
                if (allowRetry && _controlPanel.Value.Endpoint.Address.Uri.Port == ControlPanelClientMode.SystemTest.Port)
                {
                    // Enable system test mode to workaround case where sytem test mode is disabled while control panel is running debug mode
                    var systemTest = new JediSystemTest(_address, _adminPassword);
                    if (systemTest.Enable())
                    {
                        // The nested call passes allowRetry false, so a second failure throws
                        // without retrying again.
                        CallControlPanel(action, false);
                        return;
                    }
                }

                throw new DeviceCommunicationException("Control Panel service could not be found at " + _cpqAddress + ".", ex);
            }
            catch (CommunicationException ex)
            {
                LogControlPanelException(ex);
                throw new DeviceCommunicationException("Control Panel service at " + _cpqAddress + " could not be contacted.", ex);
            }
        }

        private void LogException(Exception ex)
        {
            Logger.Error("Call to Omni User Interaction service at " + _address + " threw " + ex.GetType().Name + ": " + ex.Message, ex);
        }

        private void LogControlPanelException(Exception ex)
        {
            Logger.Error("Call to Control Panel service at " + _cpqAddress + " threw " + ex.GetType().Name + ": " + ex.Message, ex);
        }

        /// <summary>
        /// Releases Web Inspector and control panel resources.
        /// </summary>
        public void Dispose()
        {
            // Only clients that were actually created are released; disposing must not force a
            // connection. The touch client has no dispose step here.
            if (_omniTester.IsValueCreated)
            {
                _omniTester.Value.Dispose();
            }

            if (_controlPanel.IsValueCreated)
            {
                _controlPanel.Value.CloseOrAbort();
            }
        }
    }
}
