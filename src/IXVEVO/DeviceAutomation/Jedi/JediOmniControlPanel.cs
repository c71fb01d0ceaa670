using System;
using System.Collections.Generic;
using System.Drawing;


namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// Provides APIs for automating the control panel of a device which uses the Omni (seven-inch touch display) UI.
    /// </summary>
    public sealed class JediOmniControlPanel : IJavaScriptExecutor, IDisposable
    {
        /// <summary>
        /// Handles element queries, presses, scrolling, text typing, sliders and waits. It receives
        /// the debug address when one is given.
        /// </summary>
        private readonly OmniUserInteractionService _ouiService;
        /// <summary>
        /// Covers special-character typing, screen capture and JavaScript execution, always against
        /// the main address.
        /// </summary>
        private readonly OxpdTestService _testService;

        /// <summary>
        /// Gets or sets the default amount of time that the control panel waits for an action to finish.
        /// </summary>
        /// <value>
        /// The default wait time.  The default is 30 seconds.
        /// </value>
        /// <exception cref="ArgumentOutOfRangeException">
        ///     <para>Value is <see cref="TimeSpan.Zero"/> or a negative time.</para>
        /// </exception>
        public TimeSpan DefaultWaitTime
        {
            get { return _defaultWaitTime; }
            // This setter is the only wait-time check in the class. Overloads taking an explicit
            // waitTime pass it on without it.
            set
            {
                // Zero and negative spans are rejected, so the stored default is always positive.
                if (value <= TimeSpan.Zero) { throw new ArgumentOutOfRangeException(nameof(value), value, "Wait time must be greater than zero."); }

                _defaultWaitTime = value;
            }
        }
        /// <summary>
        /// 30 seconds until changed. Overloads without a waitTime read this at call time.
        /// </summary>
        private TimeSpan _defaultWaitTime = TimeSpan.FromSeconds(30);
        

        /// <summary>
        /// Without a debug address, both services use the same device address.
        /// </summary>
        internal JediOmniControlPanel(DeviceNetworkAddress address, string adminPassword)
        {
            // Null is rejected before either service is created. adminPassword may be null and is
            // passed through.
            if (address == null) { throw new ArgumentNullException(nameof(address)); }

            _ouiService = new OmniUserInteractionService(address, adminPassword);
            _testService = new OxpdTestService(address, adminPassword);
        }

        /// <summary>
        /// With a debug address, only the OUI service receives it; the test service is built as in
        /// the other constructor.
        /// </summary>
        internal JediOmniControlPanel(DeviceNetworkAddress address, DeviceNetworkAddress debugAddress, string adminPassword)
        {
            if (address == null) { throw new ArgumentNullException(nameof(address)); }
            // Both addresses are required here. Callers with no debug address use the other
            // constructor.
            if (debugAddress == null) { throw new ArgumentNullException(nameof(debugAddress)); }

            _ouiService = new OmniUserInteractionService(address, debugAddress, adminPassword);
            _testService = new OxpdTestService(address, adminPassword);
        }


        /// <summary>
        /// Gets the number of elements that match the specified element selector.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <returns>
        ///     Number of elements that match the specified element selector.
        ///     <para>If no elements match <paramref name="elementSelector"/>, this
        ///     method will return 0.</para>
        /// </returns>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public int GetCount(string elementSelector) => _ouiService.GetCount(elementSelector);

        /// <summary>
        /// Gets the string specified by <paramref name="id"/>.
        /// </summary>
        /// <param name="id">String ID.</param>
        /// <returns>
        /// String.
        /// </returns>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public string GetString(string id) => _ouiService.GetString(id);

        /// <summary>
        /// Checks the state of the elements who match the specified element selector.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="state">State.</param>
        /// <returns>
        ///     <see langword="true"/> if any elements matching <paramref name="elementSelector"/> have a
        ///     state of <paramref name="state"/>; <see langword="false"/> otherwise.
        /// </returns>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public bool CheckState(string elementSelector, OmniElementState state) => _ouiService.CheckState(elementSelector, state);

        /// <summary>
        /// Gets a list of IDs for the elements who match the specified element selector.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="collectionType">Collection type.</param>
        /// <returns>
        /// List of IDs.
        /// </returns>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No elements matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public IEnumerable<string> GetIds(string elementSelector, OmniIdCollectionType collectionType) =>
            _ouiService.GetIds(elementSelector, collectionType);

        /// <summary>
        /// Gets the bounding box for the element that matches the specified element selector.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <returns>
        /// Bounding box.
        /// </returns>
        /// <exception cref="ArgumentException">
        ///     <para><paramref name="elementSelector"/> matches more than one element.</para>
        /// </exception>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public BoundingBox GetBoundingBox(string elementSelector) => _ouiService.GetBoundingBox(elementSelector);

        /// <summary>
        /// Gets the value of a value property for the element that matches the specified element selector.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="propertyName">Property name.</param>
        /// <param name="propertyType">String representation of the property.</param>
        /// <returns>
        /// Property value.
        /// </returns>
        /// <exception cref="ArgumentException">
        ///     <para><paramref name="elementSelector"/> matches more than one element.</para>
        /// </exception>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public string GetValue(string elementSelector, string propertyName, OmniPropertyType propertyType) =>
            _ouiService.GetValue(elementSelector, propertyName, propertyType);

        /// <summary>
        /// Gets the value of a value property for the element that matches the specified element selector as the specified type.
        /// </summary>
        /// <typeparam name="T">Property type.</typeparam>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="propertyName">Property name.</param>
        /// <param name="propertyType">String representation of the property.</param>
        /// <returns>
        /// Property value.
        /// </returns>
        /// <exception cref="ArgumentException">
        ///     <para><paramref name="elementSelector"/> matches more than one element.</para>
        /// </exception>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public T GetValue<T>(string elementSelector, string propertyName, OmniPropertyType propertyType) where T : struct =>
            _ouiService.GetValue<T>(elementSelector, propertyName, propertyType);


        /// <summary>
        /// Presses the element that matches the specified element selector without waiting.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <exception cref="ArgumentException">
        ///     <para><paramref name="elementSelector"/> matches more than one element.</para>
        /// </exception>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public void Press(string elementSelector) => _ouiService.Press(elementSelector);

        /// <summary>
        /// Presses the element that matches the specified element selector and waits for
        /// the specified element selector to match at least one element.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="newElementSelector">New element selector.</param>
        /// <returns>
        ///     <see langword="true"/> if the element matching <paramref name="newElementSelector"/>
        ///     appeared successfully; otherwise, <see langword="false"/> if the <see cref="DefaultWaitTime"/>
        ///     was exceeded.
        /// </returns>
        /// <exception cref="ArgumentException">
        ///     <para><paramref name="elementSelector"/> matches more than one element.</para>
        ///     <para>-OR-</para>
        ///     <para><paramref name="newElementSelector"/> matches more than one element.</para>
        /// </exception>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public bool PressWait(string elementSelector, string newElementSelector)
        {
            // The new selector must reach the Useable state, not merely exist; that state is fixed
            // and cannot be chosen here. A false result means the default wait ran out.
            bool success = _ouiService.PressWait(elementSelector, newElementSelector, OmniElementState.Useable, DefaultWaitTime);
            return success;
        }

        /// <summary>
        /// Presses the element that matches the specified element selector and waits for
        /// the specified element selector to match at least one element.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="newElementSelector">New element selector.</param>
        /// <param name="waitTime">The wait time.</param>
        /// <returns>
        ///     <see langword="true"/> if the element matching <paramref name="newElementSelector"/>
        ///     appeared successfully; otherwise, <see langword="false"/> if <paramref name="waitTime"/>
        ///     was exceeded.
        /// </returns>
        /// <exception cref="ArgumentException">
        ///     <para><paramref name="elementSelector"/> matches more than one element.</para>
        ///     <para>-OR-</para>
        ///     <para><paramref name="newElementSelector"/> matches more than one element.</para>
        /// </exception>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public bool PressWait(string elementSelector, string newElementSelector, TimeSpan waitTime)
        {
            // Same fixed Useable state, with the caller's wait time passed on unchecked.
            bool success = _ouiService.PressWait(elementSelector, newElementSelector, OmniElementState.Useable, waitTime);
            return success;
        }

        /// <summary>
        /// Press the home key.
        /// </summary>
        public void PressHome() => _ouiService.PressHome();


        /// <summary>
        /// Performs a screen press on the device at the specified location.
        /// </summary>
        /// <param name="x">X coordinate.</param>
        /// <param name="y">Y coordinate.</param>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public void PressScreen(int x, int y)
        {
            // Wraps the raw values in a Coordinate; the Coordinate overload behaves the same.
            _ouiService.PressScreen(new Coordinate(x, y));
        }

        /// <summary>
        /// Performs a screen press on the device at the specified location.
        /// </summary>
        /// <param name="coordinate">A <see cref="Coordinate" /> object specifying the (x, y) screen coordinates
        ///     of the press location.</param>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public void PressScreen(Coordinate coordinate) => _ouiService.PressScreen(coordinate);

        /// <summary>
        /// Performs a swipe action on the device across the screen area from the specified start point to the specified end point within the
        /// specified number of milliseconds.
        /// </summary>
        /// <param name="start">A <see cref="Coordinate" /> object specifying the (x, y) screen coordinates of the
        /// starting point of the swipe action.</param>
        /// <param name="end">A <see cref="Coordinate" /> object specifying the (x, y) screen coordinates of the destination point of the
        /// swipe action.</param>
        /// <param name="duration">The number of milliseconds during which this swipe action takes place.</param>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public void SwipeScreen(Coordinate start, Coordinate end, TimeSpan duration) => _ouiService.SwipeScreen(start, end, duration);


        /// <summary>
        /// Types the text specified by <paramref name="text"/> into the current text field.
        /// </summary>
        /// <param name="text">Text to type.</param>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element of type <see cref="OmniElementType.EditBox"/> are in focus.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public void Type(string text) => _ouiService.Type(text);

        /// <summary>
        /// Types the specified character into the current text field.
        /// </summary>
        /// <param name="specialCharacter">Special character.</param>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element of type <see cref="OmniElementType.EditBox"/> are in focus.</para>
        /// </exception>
        /// <exception cref="NotSupportedException">
        ///     <para><paramref name="specialCharacter"/> is not implemented on Jedi.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public void Type(SpecialCharacter specialCharacter) => _testService.Type(specialCharacter);

        /// <summary>
        /// Types the text specified by <paramref name="text"/> into the virtual keyboard.
        /// </summary>
        /// <param name="text">Text to type.</param>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public void TypeOnVirtualKeyboard(string text) => _ouiService.TypeOnVirtualKeyboard(text);

        /// <summary>
        /// Types the text specified by <paramref name="text"/> into the numeric keypad.
        /// </summary>
        /// <param name="text">Text to type.</param>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public void TypeOnNumericKeypad(string text) => _ouiService.TypeOnNumericKeypad(text);


        /// <summary>
        /// Scrolls to and highlights (focus) the element that matches the specified element selector.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <exception cref="ArgumentException">
        ///     <para><paramref name="elementSelector"/> matches more than one element.</para>
        /// </exception>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public void ScrollToItem(string elementSelector) => _ouiService.ScrollToItem(elementSelector);


        /// <summary>
        /// Scrolls to and presses the element that matches the specified element selector without waiting.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <exception cref="ArgumentException">
        ///     <para><paramref name="elementSelector"/> matches more than one element.</para>
        /// </exception>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public void ScrollPress(string elementSelector) => _ouiService.ScrollPress(elementSelector);

        /// <summary>
        /// Scrolls to and presses the element that matches the specified element selector and waits for
        /// the specified element selector to match at least one element.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="newElementSelector">New element selector.</param>
        /// <returns>
        ///     <see langword="true"/> if the element matching <paramref name="newElementSelector"/>
        ///     appeared successfully; otherwise, <see langword="false"/> if the <see cref="DefaultWaitTime"/>
        ///     was exceeded.
        /// </returns>
        /// <exception cref="ArgumentException">
        ///     <para><paramref name="elementSelector"/> matches more than one element.</para>
        ///     <para>-OR-</para>
        ///     <para><paramref name="newElementSelector"/> matches more than one element.</para>
        /// </exception>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public bool ScrollPressWait(string elementSelector, string newElementSelector)
        {
            // Scrolls the element into view before pressing, then waits for the new selector to
            // reach Useable within the default wait.
            bool success = _ouiService.ScrollPressWait(elementSelector, newElementSelector, OmniElementState.Useable, DefaultWaitTime);
            return success;
        }

        /// <summary>
        /// Scrolls to and presses the element that matches the specified element selector and waits for
        /// the specified element selector to match at least one element.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="newElementSelector">New element selector.</param>
        /// <param name="waitTime">The wait time.</param>
        /// <returns>
        ///     <see langword="true"/> if the element matching <paramref name="newElementSelector"/>
        ///     appeared successfully; otherwise, <see langword="false"/> if <paramref name="waitTime"/>
        ///     was exceeded.
        /// </returns>
        /// <exception cref="ArgumentException">
        ///     <para><paramref name="elementSelector"/> matches more than one element.</para>
        ///     <para>-OR-</para>
        ///     <para><paramref name="newElementSelector"/> matches more than one element.</para>
        /// </exception>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public bool ScrollPressWait(string elementSelector, string newElementSelector, TimeSpan waitTime)
        {
            // Same fixed Useable state as above, with the caller's wait time.
            bool success = _ouiService.ScrollPressWait(elementSelector, newElementSelector, OmniElementState.Useable, waitTime);
            return success;
        }


        /// <summary>
        /// Sets the value of the slider that matches the specified element selector.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="value">Slider value.</param>
        /// <exception cref="ArgumentException">
        ///     <para><paramref name="elementSelector"/> matches more than one element.</para>
        /// </exception>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public void SetSliderValue(string elementSelector, int value) => _ouiService.SetSliderValue(elementSelector, value);


        /// <summary>
        /// Waits for the element which matches the specified element selector to declare the specified state.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="state">Expected state</param>
        /// <returns>
        ///     <see langword="true"/> if the element declares <paramref name="state"/> successfully; otherwise,
        ///     <see langword="false"/> if the <see cref="DefaultWaitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public bool WaitForState(string elementSelector, OmniElementState state)
        {
            // Positive assertion only: waits for the state to appear, within the default wait.
            bool success = _ouiService.WaitForState(elementSelector, state, DefaultWaitTime);
            return success;
        }

        /// <summary>
        /// Waits for the element which matches the specified element selector to declare the specified state.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="state">Expected state</param>
        /// <param name="waitTime">The wait time.</param>
        /// <returns>
        ///     <see langword="true"/> if the element declares <paramref name="state"/> successfully; otherwise,
        ///     <see langword="false"/> if <paramref name="waitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public bool WaitForState(string elementSelector, OmniElementState state, TimeSpan waitTime)
        {
            // Positive assertion with the caller's wait time, which is not validated here.
            bool success = _ouiService.WaitForState(elementSelector, state, waitTime);
            return success;
        }

        /// <summary>
        /// Waits for the element which matches the specified element selector to declare the specified state.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="state">Expected state</param>
        /// <param name="stateIs"><see langword="true"/> for a positive assertion, <see langword="false"/> for a negative assertion.</param>
        /// <returns>
        ///     <see langword="true"/> if the element declares the specified state successfully; otherwise,
        ///     <see langword="false"/> if the <see cref="DefaultWaitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public bool WaitForState(string elementSelector, OmniElementState state, bool stateIs)
        {
            // With stateIs false, this waits for the element to stop declaring the state.
            bool success = _ouiService.WaitForState(elementSelector, state, stateIs, DefaultWaitTime);
            return success;
        }

        /// <summary>
        /// Waits for the element which matches the specified element selector to declare the specified state.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="state">Expected state</param>
        /// <param name="stateIs"><see langword="true"/> for a positive assertion, <see langword="false"/> for a negative assertion.</param>
        /// <param name="waitTime">The wait time.</param>
        /// <returns>
        ///     <see langword="true"/> if the element declares the specified state successfully; otherwise,
        ///     <see langword="false"/> if <paramref name="waitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public bool WaitForState(string elementSelector, OmniElementState state, bool stateIs, TimeSpan waitTime)
        {
            // stateIs and wait time both come from the caller.
            bool success = _ouiService.WaitForState(elementSelector, state, stateIs, waitTime);
            return success;
        }


        /// <summary>
        /// Waits for the element which matches the specified element selector to have the specified value.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="propertyName">Property name.</param>
        /// <param name="propertyType">String representation of the property.</param>
        /// <param name="propertyValue">Value to check for.</param>
        /// <returns>
        ///     <see langword="true"/> if the value appeared successfully; otherwise,
        ///     <see langword="false"/> if the <see cref="DefaultWaitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public bool WaitForValue(string elementSelector, string propertyName, OmniPropertyType propertyType, string propertyValue)
        {
            // String comparison with no match mode given; the default wait applies.
            bool success = _ouiService.WaitForValue(elementSelector, propertyName, propertyType, propertyValue, DefaultWaitTime);
            return success;
        }

        /// <summary>
        /// Waits for the element which matches the specified element selector to have the specified value.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="propertyName">Property name.</param>
        /// <param name="propertyType">String representation of the property.</param>
        /// <param name="propertyValue">Value to check for.</param>
        /// <param name="waitTime">The wait time.</param>
        /// <returns>
        ///     <see langword="true"/> if the value appeared successfully; otherwise,
        ///     <see langword="false"/> if <paramref name="waitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public bool WaitForValue(string elementSelector, string propertyName, OmniPropertyType propertyType, string propertyValue, TimeSpan waitTime)
        {
            // String comparison with the caller's wait time.
            bool success = _ouiService.WaitForValue(elementSelector, propertyName, propertyType, propertyValue, waitTime);
            return success;
        }

        /// <summary>
        /// Waits for the element which matches the specified element selector to have the specified value.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="propertyName">Property name.</param>
        /// <param name="propertyType">String representation of the property.</param>
        /// <param name="propertyValue">Value to check for.</param>
        /// <param name="match">
        ///     <para>Specifies whether the value should be an equality match or a
        ///     regular expression match.</para>
        /// </param>
        /// <returns>
        ///     <see langword="true"/> if the value appeared successfully; otherwise,
        ///     <see langword="false"/> if the <see cref="DefaultWaitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public bool WaitForValue(string elementSelector, string propertyName, OmniPropertyType propertyType, string propertyValue, StringMatch match)
        {
            // With a regular expression match, propertyValue is treated as a pattern; the default
            // wait applies.
            bool success = _ouiService.WaitForValue(elementSelector, propertyName, propertyType, propertyValue, match, DefaultWaitTime);
            return success;
        }

        /// <summary>
        /// Waits for the element which matches the specified element selector to have the specified value.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="propertyName">Property name.</param>
        /// <param name="propertyType">String representation of the property.</param>
        /// <param name="propertyValue">Value to check for.</param>
        /// <param name="match">
        ///     <para>Specifies whether the value should be an equality match or a
        ///     regular expression match.</para>
        /// </param>
        /// <param name="waitTime">The wait time.</param>
        /// <returns>
        ///     <see langword="true"/> if the value appeared successfully; otherwise,
        ///     <see langword="false"/> if <paramref name="waitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public bool WaitForValue(string elementSelector, string propertyName, OmniPropertyType propertyType, string propertyValue, StringMatch match, TimeSpan waitTime)
        {
            // Match mode and wait time both come from the caller.
            bool success = _ouiService.WaitForValue(elementSelector, propertyName, propertyType, propertyValue, match, waitTime);
            return success;
        }

        /// <summary>
        /// Waits for the element which matches the specified element selector to have the specified value.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="propertyName">Property name.</param>
        /// <param name="propertyType">String representation of the property.</param>
        /// <param name="propertyValue">Value to check for.</param>
        /// <returns>
        ///     <see langword="true"/> if the value appeared successfully; otherwise,
        ///     <see langword="false"/> if the <see cref="DefaultWaitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public bool WaitForValue<T>(string elementSelector, string propertyName, OmniPropertyType propertyType, T propertyValue) where T : struct
        {
            // T is a value type and is passed typed, not turned into a string here; the default
            // wait applies.
            bool success = _ouiService.WaitForValue(elementSelector, propertyName, propertyType, propertyValue, DefaultWaitTime);
            return success;
        }

        /// <summary>
        /// Waits for the element which matches the specified element selector to have the specified value.
        /// </summary>
        /// <param name="elementSelector">Element selector.</param>
        /// <param name="propertyName">Property name.</param>
        /// <param name="propertyType">String representation of the property.</param>
        /// <param name="propertyValue">Value to check for.</param>
        /// <param name="waitTime">The wait time.</param>
        /// <returns>
        ///     <see langword="true"/> if the value appeared successfully; otherwise,
        ///     <see langword="false"/> if <paramref name="waitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="ElementNotFoundException">
        ///     <para>No element matched <paramref name="elementSelector"/>.</para>
        /// </exception>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public bool WaitForValue<T>(string elementSelector, string propertyName, OmniPropertyType propertyType, T propertyValue, TimeSpan waitTime) where T : struct
        {
            // Typed value with the caller's wait time.
            bool success = _ouiService.WaitForValue(elementSelector, propertyName, propertyType, propertyValue, waitTime);
            return success;
        }


        /// <summary>
        /// Tells the device that user activity has happened.
        /// </summary>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public void SignalUserActivity() => _ouiService.SignalUserActivity();


        /// <summary>
        /// Takes a screen capture of the physical control panel screen.
        /// </summary>
        /// <returns>
        /// Screen capture.
        /// </returns>
        public Image ScreenCapture() => _testService.ScreenCapture();


        /// <summary>
        /// Executes the JavaScript specified by <paramref name="script"/>.
        /// </summary>
        /// <param name="script">JavaScript to run in the browser</param>
        /// <returns>
        /// JSON-formatted string of values returned by the JavaScript.
        /// </returns>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public string ExecuteJavaScript(string script) => _testService.ExecuteJavaScript(null, script);

        /// <summary>
        /// Executes the JavaScript specified by <paramref name="script"/>.
        /// </summary>
        /// <param name="uiContextId">Specific UI context ID for which to run JavaScript</param>
        /// <param name="script">JavaScript to run in the browser</param>
        /// <returns>
        /// JSON-formatted string of values returned by the JavaScript.
        /// </returns>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public string ExecuteJavaScript(string uiContextId, string script) => _testService.ExecuteJavaScript(uiContextId, script);

        /// <summary>
        /// Executes the JavaScript specified by <paramref name="script"/>.
        /// </summary>
        /// <param name="script">JavaScript to run in the browser</param>
        /// <param name="browserIdleWaitTime">Amount of time to wait for the OXPd API Browser to exit a busy state.</param>
        /// <returns>
        /// JSON-formatted string of values returned by the JavaScript.
        /// </returns>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public string ExecuteJavaScript(string script, TimeSpan browserIdleWaitTime) =>
            _testService.ExecuteJavaScript(null, script, browserIdleWaitTime);

        /// <summary>
        /// Executes the JavaScript specified by <paramref name="script"/>.
        /// </summary>
        /// <param name="uiContextId">Specific UI context ID for which to run JavaScript</param>
        /// <param name="script">JavaScript to run in the browser</param>
        /// <param name="browserIdleWaitTime">Amount of time to wait for the OXPd API Browser to exit a busy state.</param>
        /// <returns>
        /// JSON-formatted string of values returned by the JavaScript.
        /// </returns>
        /// <exception cref="OmniInvalidOperationException">
        ///     <para>An error occurred accessing the OUI Server.</para>
        /// </exception>
        public string ExecuteJavaScript(string uiContextId, string script, TimeSpan browserIdleWaitTime) =>
            _testService.ExecuteJavaScript(uiContextId, script, browserIdleWaitTime);


        /// <summary>
        /// Explicit implementation; the owning JediOmniDevice disposes the panel through
        /// IDisposable.
        /// </summary>
        void IDisposable.Dispose()
        {
            // The OUI service is released before the test service.
            _ouiService.Dispose();
            _testService.Dispose();
        }
    }
}
