using System;
using System.Collections.Generic;
using System.Drawing;

namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// Provides Jedi device methods specific to Windjammer OXPd devices (OXD, OXDHE, OXPSE)
    /// </summary>
    public sealed class JediWindjammerControlPanel : IJavaScriptExecutor, IDisposable
    {
        /// <summary>
        /// Form, control, property, typing, scrolling and waiting calls all go through this
        /// service, which is the only one built with the debug address when one is given.
        /// </summary>
        private readonly WindjammerRuiService _ruiService;
        /// <summary>
        /// Hard keys, screen presses, special characters, screen capture and JavaScript go through
        /// this service instead, so a key press and the wait that follows it use two different
        /// channels to the device.
        /// </summary>
        private readonly OxpdTestService _testService;

        /// <summary>
        /// Gets or sets the default amount of time to wait be most connection related operations.
        /// </summary>
        public TimeSpan DefaultWaitTime
        {
            // Overloads that take no wait time read this value at call time, so a change affects
            // only calls made after it.
            get { return _defaultWaitTime; }
            set
            {
                // Zero and negative spans are rejected here, so every overload that falls back to
                // this value always passes a positive timeout. An explicit waitTime argument is
                // passed on without this check.
                if (value <= TimeSpan.Zero) throw new ArgumentOutOfRangeException("value", value, "Wait time must be greater than zero.");
                _defaultWaitTime = value;
            }
        }
        /// <summary>
        /// With no setter call, waits without an explicit time span last 30 seconds.
        /// </summary>
        private TimeSpan _defaultWaitTime = TimeSpan.FromSeconds(30);

        /// <summary>
        /// Initializes a new instance of the <see cref="JediWindjammerControlPanel"/> class.
        /// </summary>
        /// <param name="address">The device address.</param>
        /// <param name="adminPassword">The administrator password.</param>
        internal JediWindjammerControlPanel(DeviceNetworkAddress address, string adminPassword)
        {
            // The admin password is not checked here and goes to both services as given, including
            // null.
            if (address == null) throw new ArgumentNullException("address");
            // Both services are created in the constructor and owned by this instance; they are
            // released only through the explicit IDisposable implementation.
            _ruiService = new WindjammerRuiService(address, adminPassword);
            _testService = new OxpdTestService(address, adminPassword);
        }

        internal JediWindjammerControlPanel(DeviceNetworkAddress address, DeviceNetworkAddress debugAddress, string adminPassword)
        {
            // Both addresses are required in this overload; callers without a debug address use
            // the two-argument constructor instead.
            if (address == null) throw new ArgumentNullException("address");
            if (debugAddress == null) throw new ArgumentNullException("debugAddress");
            // Only the RUI service receives the debug address. The test service always uses the
            // main address, so hard keys, screen presses and scripts never go to the debug
            // endpoint.
            _ruiService = new WindjammerRuiService(address, debugAddress, adminPassword);
            _testService = new OxpdTestService(address, adminPassword);
        }

        /// <summary>
        /// Gets the name of the current form.
        /// </summary>
        /// <returns>System.String.</returns>
        public string CurrentForm()
        {
            // Each read queries the device, so two calls in a row can return different forms if a
            // transition is in progress.
            return _ruiService.CurrentForm();
        }

        /// <summary>
        /// Gets the names of all controls currently available on the device UI.
        /// </summary>
        /// <returns>IEnumerable&lt;System.String&gt;.</returns>
        public IEnumerable<string> GetControls()
        {
            return _ruiService.GetControls();
        }

        /// <summary>
        /// Gets a readable property from the specified control.
        /// </summary>
        /// <param name="controlName">The name of the control.</param>
        /// <param name="propertyPath">The path of the control's readable property to set.</param>
        /// <returns>System.String.</returns>
        public string GetProperty(string controlName, string propertyPath)
        {
            return _ruiService.GetProperty(controlName, propertyPath);
        }

        /// <summary>
        /// Gets a readable property from the specified control.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="controlName">The name of the control.</param>
        /// <param name="propertyPath">The path of the control's boolean readable property to set.</param>
        /// <returns>T.</returns>
        public T GetProperty<T>(string controlName, string propertyPath) where T : struct
        {
            // The struct constraint limits T to value types such as bool or int. Converting the
            // device's value is left to the service.
            return _ruiService.GetProperty<T>(controlName, propertyPath);
        }

        /// <summary>
        /// Sets a writable property on the specified control
        /// </summary>
        /// <param name="controlName">The name of the control.</param>
        /// <param name="propertyPath">The path of the control's writable property to set.</param>
        /// <param name="propertyValue">The value to set the selected property to.</param>
        public void SetProperty(string controlName, string propertyPath, object propertyValue)
        {
            _ruiService.SetProperty(controlName, propertyPath, propertyValue);
        }

        /// <summary>
        /// Presses the specified button control.
        /// </summary>
        /// <param name="controlName">Name of the button control to press.</param>
        public void Press(string controlName)
        {
            // This returns without waiting for any form change. Use PressWait or PressToNavigate
            // when the next step depends on the new screen.
            _ruiService.Press(controlName);
        }


        /// <summary>
        /// Presses the specified button control and waits for navigation to the specified form
        /// </summary>
        /// <param name="controlName">Name of the button control to press.</param>
        /// <param name="newFormName">The name of the form that will be navigated to.</param>
        /// <param name="ignorePopups">if set to <c>true</c> [ignore popups].</param>
        public void PressToNavigate(string controlName, string newFormName, bool ignorePopups)
        {
            // This returns nothing and has no timeout parameter, unlike PressWait, which reports a
            // timeout as false.
            _ruiService.PressToNavigate(controlName, newFormName, ignorePopups);
        }

        /// <summary>
        /// Presses the specified button control and asynchronously waits for the form to navigate to the specified form
        /// </summary>
        /// <param name="controlName">Name of the button control to press.</param>
        /// <param name="newFormName">The name of the form that will be navigated to.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool PressWait(string controlName, string newFormName)
        {
            // A timeout returns false instead of throwing, so callers must check the result.
            return _ruiService.PressWait(controlName, newFormName, DefaultWaitTime);
        }

        /// <summary>
        /// Presses the specified button control and asynchronously waits for the form to navigate to the specified form
        /// </summary>
        /// <param name="controlName">Name of the button control to press.</param>
        /// <param name="newFormName">The name of the form that will be navigated to.</param>
        /// <param name="waitTime">The amount of time to wait before considering the connection to have timed out.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool PressWait(string controlName, string newFormName, TimeSpan waitTime)
        {
            return _ruiService.PressWait(controlName, newFormName, waitTime);
        }

        /// <summary>
        /// Presses the specified button control and asynchronously waits for the form to navigate to the specified form
        /// </summary>
        /// <param name="controlName">Name of the button control to press.</param>
        /// <param name="newFormName">The name of the form that will be navigated to.</param>
        /// <param name="match">The match method used with formName when determining if the specified form is the current form.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool PressWait(string controlName, string newFormName, StringMatch match)
        {
            return _ruiService.PressWait(controlName, newFormName, match, DefaultWaitTime);
        }

        /// <summary>
        /// Presses the specified button control and asynchronously waits for the form to navigate to the specified form
        /// </summary>
        /// <param name="controlName">Name of the button control to press.</param>
        /// <param name="newFormName">The name of the form that will be navigated to.</param>
        /// <param name="match">The match method used with formName when determining if the specified form is the current form.</param>
        /// <param name="waitTime">The amount of time to wait before considering the connection to have timed out.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool PressWait(string controlName, string newFormName, StringMatch match, TimeSpan waitTime)
        {
            return _ruiService.PressWait(controlName, newFormName, match, waitTime);
        }

        /// <summary>
        /// Presses an OXPd hard key.
        /// </summary>
        /// <param name="key">The hard key enumeration value represting the key to press.</param>
        public void PressKey(JediHardKey key)
        {
            _testService.PressKey(key);
        }

        /// <summary>
        /// Presses the specified OXPd hard key and waits for navigation to the specified screen
        /// </summary>
        /// <param name="key">The hard key enumeration value represting the key to press.</param>
        /// <param name="formName">The name of the form to navigate to.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool PressKeyWait(JediHardKey key, string formName)
        {
            // The key goes through the test service and the wait goes through the RUI service. The
            // wait starts only after PressKey returns, so a form that appears and goes away during
            // the key press may be missed.
            _testService.PressKey(key);
            // This returns false if the form does not appear within DefaultWaitTime. The key press
            // has already happened at that point and is not undone.
            return _ruiService.WaitForForm(formName, DefaultWaitTime);
        }

        /// <summary>
        /// Presses the specified OXPd hard key and waits for navigation to the specified screen
        /// </summary>
        /// <param name="key">The hard key enumeration value represting the key to press.</param>
        /// <param name="formName">The name of the form to navigate to.</param>
        /// <param name="waitTime">The amount of time to wait before considering the connection to have timed out.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool PressKeyWait(JediHardKey key, string formName, TimeSpan waitTime)
        {
            _testService.PressKey(key);
            return _ruiService.WaitForForm(formName, waitTime);
        }

        /// <summary>
        /// Presses the specified OXPd hard key and waits for navigation to the specified screen
        /// </summary>
        /// <param name="key">The hard key enumeration value represting the key to press.</param>
        /// <param name="formName">The name of the form to navigate to.</param>
        /// <param name="match">The match method used with formName when determining if the specified form is the current form.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool PressKeyWait(JediHardKey key, string formName, StringMatch match)
        {
            _testService.PressKey(key);
            return _ruiService.WaitForForm(formName, match, DefaultWaitTime);
        }

        /// <summary>
        /// Presses the specified OXPd hard key and waits for navigation to the specified screen
        /// </summary>
        /// <param name="key">The hard key enumeration value represting the key to press.</param>
        /// <param name="formName">The name of the form to navigate to.</param>
        /// <param name="match">The match method used with formName when determining if the specified form is the current form.</param>
        /// <param name="waitTime">The amount of time to wait before considering the connection to have timed out.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool PressKeyWait(JediHardKey key, string formName, StringMatch match, TimeSpan waitTime)
        {
            _testService.PressKey(key);
            return _ruiService.WaitForForm(formName, match, waitTime);
        }

        /// <summary>
        /// Presses the screen at the specified location.
        /// </summary>
        /// <param name="x">The x.</param>
        /// <param name="y">The y.</param>
        /// <remarks>
        /// Important: Sometimes pressing a particular screen location uses the UI information
        /// at the time of the render cycle when the screen was clicked. This means that screen
        /// clicks may need to be timed in order to avoid clicking on the wrong button during
        /// a screen transition. Requiring a timed wait was a point of praise by users when porting
        /// automation from the UIProxy version of Jedi to the embedded version. Take care when porting
        /// automation from Venus OXPd Automation library.
        /// </remarks>
        public void PressScreen(int x, int y)
        {
            // The press is sent at once with no wait for the screen to settle; see the remarks on
            // timing during transitions.
            _testService.PressScreen(new Coordinate(x, y));
        }

        /// <summary>
        /// Presses the screen at the specified location.
        /// </summary>
        /// <param name="coordinate">The screen coordinate to press.</param>
        /// <remarks>
        /// Important: Sometimes pressing a particular screen location uses the UI information
        /// at the time of the render cycle when the screen was clicked. This means that screen
        /// clicks may need to be timed in order to avoid clicking on the wrong button during
        /// a screen transition. Requiring a timed wait was a point of praise by users when porting
        /// automation from the UIProxy version of Jedi to the embedded version. Take care when porting
        /// automation from Venus OXPd Automation library.
        /// </remarks>
        public void PressScreen(Coordinate coordinate)
        {
            _testService.PressScreen(coordinate);
        }

        /// <summary>
        /// Types the specified text on the device keyboard.
        /// </summary>
        /// <param name="text">The text to type on the device keyboard.</param>
        public void Type(string text)
        {
            // Plain text goes through the RUI service, but special characters go through the test
            // service, so the two Type overloads use different channels.
            _ruiService.Type(text);
        }

        /// <summary>
        /// Types the specified special character on the device keyboard.
        /// </summary>
        /// <param name="specialCharacter">The special character to type on the device keyboard.</param>
        public void Type(SpecialCharacter specialCharacter)
        {
            _testService.Type(specialCharacter);
        }

        /// <summary>
        /// Enters the specified text in the given text box name with the virtual keyboard on a given form.
        /// </summary>
        /// <param name="controlName">The name of the control.</param>
        /// <param name="text">The text to be typed.</param>
        public void TypeOnVirtualKeyboard(string controlName, string text)
        {
            // The text box is chosen by control name here, whereas Type sends keystrokes to
            // whatever currently has focus.
            _ruiService.TypeOnVirtualKeyboard(controlName, text);
        }

        /// <summary>
        /// Scrolls the specified control to the specified item.
        /// </summary>
        /// <param name="scrollControlName">The scroll control name.</param>
        /// <param name="controlName">The control to scroll to.</param>
        public void ScrollToItem(string scrollControlName, string controlName)
        {
            // The item is found by its "Name" property, so this is the same as the property
            // overload with "Name" as the property.
            _ruiService.ScrollToItem(scrollControlName, "Name", controlName);
        }

        /// <summary>
        /// Scrolls to item. Identified by property name and value.
        /// </summary>
        /// <param name="scrollControlName">The scroll control.</param>
        /// <param name="propertyName">Name of the property.</param>
        /// <param name="propertyValue">The property value.</param>
        public void ScrollToItem(string scrollControlName, string propertyName, object propertyValue)
        {
            _ruiService.ScrollToItem(scrollControlName, propertyName, propertyValue);
        }

        /// <summary>
        /// Scrolls to the name and presses it. 
        /// </summary>
        /// <param name="scrollControlName">The scroll control name.</param>
        /// <param name="controlName">Name of the control.</param>
        public void ScrollPress(string scrollControlName, string controlName)
        {
            // This looks up the item by the "Name" property, like ScrollToItem.
            _ruiService.ScrollPress(scrollControlName, "Name", controlName);
        }

        /// <summary>
        /// Scrolls to name and presses it.  Identified by property name and value.
        /// </summary>
        /// <param name="scrollControlName">The scroll control.</param>
        /// <param name="propertyName">Name of the property.</param>
        /// <param name="propertyValue">The property value.</param>
        public void ScrollPress(string scrollControlName, string propertyName, object propertyValue)
        {
            _ruiService.ScrollPress(scrollControlName, propertyName, propertyValue);
        }


        /// <summary>
        /// Scrolls to the name, presses it and waits for the new form to appear.
        /// </summary>
        /// <param name="scrollControlName">The scroll control name.</param>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="newFormName">New name of the form.</param>
        /// <param name="ignorePopups">if set to <c>true</c> [ignore popups].</param>
        public void ScrollPressNavigate(string scrollControlName, string controlName, string newFormName, bool ignorePopups)
        {
            // The item is matched on "Name"; the property overload below lets callers match on
            // some other property.
            _ruiService.ScrollPressNavigate(scrollControlName, "Name", controlName, newFormName, ignorePopups);

        }

        /// <summary>
        /// Scrolls to the the name, presses it, and waits for the new form to appear.  Item is identified by 
        /// property name and value.
        /// </summary>
        /// <param name="scrollControlName">The scroll control.</param>
        /// <param name="propertyName">Name of the property.</param>
        /// <param name="propertyValue">The property value.</param>
        /// <param name="newFormName">New name of the form.</param>
        /// <param name="ignorePopups">if set to <c>true</c> [ignore popups].</param>
        public void ScrollPressNavigate(string scrollControlName, string propertyName, object propertyValue, string newFormName, bool ignorePopups)
        {
            _ruiService.ScrollPressNavigate(scrollControlName, propertyName, propertyValue, newFormName, ignorePopups);
        }

        /// <summary>
        /// Scrolls to the selected item, presses it, and asynchronously waits for the form to navigate to the specified form.
        /// </summary>
        /// <param name="scrollControlName">The scroll control.</param>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="newFormName">New name of the form.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool ScrollPressWait(string scrollControlName, string controlName, string newFormName)
        {
            // The item is matched on "Name", and a timeout is reported as false.
            return _ruiService.ScrollPressWait(scrollControlName, "Name", controlName, newFormName, DefaultWaitTime);
        }

        /// <summary>
        /// Scrolls to selected item, presses it, and asynchronously waits for the form to navigate to the specified form.
        /// </summary>
        /// <param name="scrollControlName">The scroll control.</param>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="newFormName">New name of the form.</param>
        /// <param name="waitTime">The amount of time to wait before considering the connection to have timed out.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool ScrollPressWait(string scrollControlName, string controlName, string newFormName, TimeSpan waitTime)
        {
            return  _ruiService.ScrollPressWait(scrollControlName, "Name", controlName, newFormName, waitTime);
        }

        /// <summary>
        /// Scrolls to selected item, presses it, and asynchronously waits for the form to navigate to the specified form.
        /// </summary>
        /// <param name="scrollControlName">The scroll control.</param>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="newFormName">New name of the form.</param>
        /// <param name="match">The match method used with formName when determining if the specified form is the current form.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool ScrollPressWait(string scrollControlName, string controlName, string newFormName, StringMatch match)
        {
            return  _ruiService.ScrollPressWait(scrollControlName, "Name", controlName, newFormName, match, DefaultWaitTime);
        }

        /// <summary>
        /// Scrolls to selected item, presses it, and asynchronously waits for the form to navigate to the specified form.
        /// </summary>
        /// <param name="scrollControlName">The scroll control.</param>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="newFormName">New name of the form.</param>
        /// <param name="match">The match method used with formName when determining if the specified form is the current form.</param>
        /// <param name="waitTime">The amount of time to wait before considering the connection to have timed out.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool ScrollPressWait(string scrollControlName, string controlName, string newFormName, StringMatch match, TimeSpan waitTime)
        {
            return  _ruiService.ScrollPressWait(scrollControlName, "Name", controlName, newFormName, match, waitTime);
        }


        /// <summary>
        /// Scrolls to the selected item, presses it, and asynchronously waits for the form to navigate to the specified form.
        /// </summary>
        /// <param name="scrollControlName">The scroll control.</param>
        /// <param name="propertyName">Name of the property.</param>
        /// <param name="propertyValue">The property value.</param>
        /// <param name="newFormName">New name of the form.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool ScrollPressWait(string scrollControlName, string propertyName, object propertyValue, string newFormName)
        {
            return _ruiService.ScrollPressWait(scrollControlName, propertyName, propertyValue, newFormName, DefaultWaitTime);
        }

        /// <summary>
        /// Scrolls to the selected item, presses it, and asynchronously waits for the form to navigate to the specified form.
        /// </summary>
        /// <param name="scrollControlName">The scroll control.</param>
        /// <param name="propertyName">Name of the property.</param>
        /// <param name="propertyValue">The property value.</param>
        /// <param name="newFormName">New name of the form.</param>
        /// <param name="waitTime">The amount of time to wait before considering the connection to have timed out.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool ScrollPressWait(string scrollControlName, string propertyName, object propertyValue, string newFormName, TimeSpan waitTime)
        {
            return  _ruiService.ScrollPressWait(scrollControlName, propertyName, propertyValue, newFormName, waitTime);
        }

        /// <summary>
        /// Scrolls to the selected item, presses it, and asynchronously waits for the form to navigate to the specified form.
        /// </summary>
        /// <param name="scrollControlName">The scroll control.</param>
        /// <param name="propertyName">Name of the property.</param>
        /// <param name="propertyValue">The property value.</param>
        /// <param name="newFormName">New name of the form.</param>
        /// <param name="match">The match method used with formName when determining if the specified form is the current form.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool ScrollPressWait(string scrollControlName, string propertyName, object propertyValue, string newFormName, StringMatch match)
        {
            return _ruiService.ScrollPressWait(scrollControlName, propertyName, propertyValue, newFormName, match, DefaultWaitTime);
        }

        /// <summary>
        /// Scrolls to the selected item, presses it, and asynchronously waits for the form to navigate to the specified form.
        /// </summary>
        /// <param name="scrollControlName">The scroll control.</param>
        /// <param name="propertyName">Name of the property.</param>
        /// <param name="propertyValue">The property value.</param>
        /// <param name="newFormName">New name of the form.</param>
        /// <param name="match">The match method used with formName when determining if the specified form is the current form.</param>
        /// <param name="waitTime">The amount of time to wait before considering the connection to have timed out.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool ScrollPressWait(string scrollControlName, string propertyName, object propertyValue, string newFormName, StringMatch match, TimeSpan waitTime)
        {
            return _ruiService.ScrollPressWait(scrollControlName, propertyName, propertyValue, newFormName, match, waitTime);
        }

        /// <summary>
        /// Asynchronously waits a control to have the specified property value.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="propertyName">Name of the property.</param>
        /// <param name="propertyValue">The property value.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool WaitForPropertyValue(string controlName, string propertyName, string propertyValue)
        {
            // The expected value is compared as a string. Use the StringMatch overloads to match
            // other than by the service's default comparison.
            return _ruiService.WaitForPropertyValue(controlName, propertyName, propertyValue, DefaultWaitTime);
        }

        /// <summary>
        /// Asynchronously waits a control to have the specified property value.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="propertyName">Name of the property.</param>
        /// <param name="propertyValue">The property value.</param>
        /// <param name="waitTime">The amount of time to wait before considering the wait to have timed out.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool WaitForPropertyValue(string controlName, string propertyName, string propertyValue, TimeSpan waitTime)
        {
            return _ruiService.WaitForPropertyValue(controlName, propertyName, propertyValue, waitTime);
        }

        /// <summary>
        /// Asynchronously waits a control to have the specified property value.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="propertyName">Name of the property.</param>
        /// <param name="propertyValue">The property value.</param>
        /// <param name="match">The match method used with propertyValue when determining if the specified property has the expected value.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool WaitForPropertyValue(string controlName, string propertyName, string propertyValue, StringMatch match)
        {
            return _ruiService.WaitForPropertyValue(controlName, propertyName, propertyValue, match, DefaultWaitTime);
        }

        /// <summary>
        /// Asynchronously waits a control to have the specified property value.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="propertyName">Name of the property.</param>
        /// <param name="propertyValue">The property value.</param>
        /// <param name="match">The match method used with propertyValue when determining if the specified property has the expected value.</param>
        /// <param name="waitTime">The amount of time to wait before considering the wait to have timed out.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool WaitForPropertyValue(string controlName, string propertyName, string propertyValue, StringMatch match, TimeSpan waitTime)
        {
            return _ruiService.WaitForPropertyValue(controlName, propertyName, propertyValue, match, waitTime);
        }


        /// <summary>
        /// Asynchronously waits a control to have the specified property value.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="propertyName">Name of the property.</param>
        /// <param name="propertyValue">The property value.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool WaitForPropertyValue<T>(string controlName, string propertyName, T propertyValue) where T : struct
        {
            // This generic call binds to the service's generic overload, so the value stays typed
            // and is not converted to a string first.
            return _ruiService.WaitForPropertyValue(controlName, propertyName, propertyValue, DefaultWaitTime);
        }

        /// <summary>
        /// Asynchronously waits a control to have the specified property value.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="propertyName">Name of the property.</param>
        /// <param name="propertyValue">The property value.</param>
        /// <param name="waitTime">The amount of time to wait before considering the wait to have timed out.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool WaitForPropertyValue<T>(string controlName, string propertyName, T propertyValue, TimeSpan waitTime) where T : struct
        {
            return _ruiService.WaitForPropertyValue(controlName, propertyName, propertyValue, waitTime);
        }

        /// <summary>
        /// Asynchronously waits for the specified control.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool WaitForControl(string controlName)
        {
            return _ruiService.WaitForControl(controlName, DefaultWaitTime);
        }

        /// <summary>
        /// Asynchronously waits for the specified control.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="waitTime">The amount of time to wait before considering the connection to have timed out.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool WaitForControl(string controlName, TimeSpan waitTime)
        {
            return _ruiService.WaitForControl(controlName, waitTime);
        }

        /// <summary>
        /// Asynchronously waits for the specified control.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="match">The match method used with controlName when determining if the specified control is available.</param>
        public bool WaitForControl(string controlName, StringMatch match)
        {
            // The StringMatch overloads let a partial or pattern name satisfy the wait. The first
            // matching control ends the wait.
            return _ruiService.WaitForControl(controlName, match, DefaultWaitTime);
        }

        /// <summary>
        /// Asynchronously waits for the specified control.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="match">The match method used with controlName when determining if the specified control is available.</param>
        /// <param name="waitTime">The amount of time to wait before considering the connection to have timed out.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool WaitForControl(string controlName, StringMatch match, TimeSpan waitTime)
        {
            return _ruiService.WaitForControl(controlName, match, waitTime);
        }

        /// <summary>
        /// Asynchronously waits for the device to navigate to the specified form.
        /// </summary>
        /// <param name="formName">The name of the form that will be navigated to.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool WaitForForm(string formName)
        {
            return _ruiService.WaitForForm(formName, DefaultWaitTime);
        }

        /// <summary>
        /// Asynchronously waits for the device to navigate to the specified form.
        /// </summary>
        /// <param name="formName">The name of the form that will be navigated to.</param>
        /// <param name="waitTime">The amount of time to wait before considering the connection to have timed out.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool WaitForForm(string formName, TimeSpan waitTime)
        {
            return _ruiService.WaitForForm(formName, waitTime);
        }

        /// <summary>
        /// Asynchronously waits for the device to navigate to the specified form.
        /// </summary>
        /// <param name="formName">The name of the form that will be navigated to.</param>
        /// <param name="match">The match method used with formName when determining if the specified form is the current form.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool WaitForForm(string formName, StringMatch match)
        {
            return _ruiService.WaitForForm(formName, match, DefaultWaitTime);
        }

        /// <summary>
        /// Asynchronously waits for the device to navigate to the specified form.
        /// </summary>
        /// <param name="formName">The name of the form that will be navigated to.</param>
        /// <param name="match">The match method used with formName when determining if the specified form is the current form.</param>
        /// <param name="waitTime">The amount of time to wait before considering the connection to have timed out.</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool WaitForForm(string formName, StringMatch match, TimeSpan waitTime)
        {
            return _ruiService.WaitForForm(formName, match, waitTime);
        }

        /// <summary>
        /// Waits for the device to navigate to the specified form.
        /// </summary>
        /// <param name="formName">The name of the form that will be navigated to.</param>
        /// <param name="ignorePopups"><c>True</c> if pop-up windows should be ignored by the embedded browser component.</param>
        /// <remarks>
        /// This method will not return control to the caller until after the device has navigated to the specified form
        /// (unless an exception occurs, of course). During this time, the caller has no control over the device, and no
        /// opportunity to end the wait.  This becomes a problem in the content of a Jedi.ui file generation script.
        /// It requires the generator to cancel the script and retry it.  Since this isn't a great solution, the best
        /// alternative is to use an event handler that wathces for controls being present on a UI.  Since a form contains
        /// controls... and a change to a form is a change to the controls on that form... the event handler can be used.
        /// Use the PressToNavigate for to call this method asynchronously.
        /// </remarks>
        public void WaitForForm(string formName, bool ignorePopups)
        {
            // There is no timeout here; see the remarks. The ignorePopups flag and the blocking
            // wait both belong to the RUI service.
            _ruiService.WaitForForm(formName, ignorePopups);
        }

        /// <summary>
        /// Returns an image capture of the device screen.
        /// </summary>
        /// <returns>Returns a <see cref="System.Drawing.Image"/> representing the device screen at the time it was requested.</returns>
        public Image ScreenCapture()
        {
            // The returned Image belongs to the caller, who must dispose it.
            return _testService.ScreenCapture();
        }

        /// <summary>
        /// Executes the JavaScript on the active user interface context using the default wait time for the browser
        /// to become idle after scipt execution.
        /// </summary>
        /// <param name="script">The JavaScript to execute.</param>
        /// <returns>A string containing the script's return value.</returns>
        public string ExecuteJavaScript(string script)
        {
            // A null context id makes the test service target the active UI context; the public
            // overloads rely on this to mean "current context".
            return _testService.ExecuteJavaScript(null, script);
        }

        /// <summary>
        /// Executes the JavaScript on the specified user interface context using the default wait time for the browser
        /// to become idle after scipt execution.
        /// </summary>
        /// <param name="uiContextId">The UI context Id.</param>
        /// <param name="script">The JavaScript to execute.</param>
        /// <returns>A string containing the script's return value.</returns>
        public string ExecuteJavaScript(string uiContextId, string script)
        {
            return _testService.ExecuteJavaScript(uiContextId, script);
        }

        /// <summary>
        /// Executes the JavaScript on the active user interface context using the specified wait time for the browser
        /// to become idle after scipt execution.
        /// </summary>
        /// <param name="script">The JavaScript to execute.</param>
        /// <param name="browserIdleWaitTime">The wait time for the browser to become idle.</param>
        /// <returns>A string containing the script's return value.</returns>
        /// <exception cref="ArgumentNullException">The <paramref name="script"/> parameter is <c>null</c>.</exception>
        /// <exception cref="ArgumentOutOfRangeException">The <paramref name="browserIdleWaitTime"/> parameter is less than or equal to
        /// <see cref="TimeSpan.Zero"/> and is not <c>-1</c>.
        /// </exception>
        public string ExecuteJavaScript(string script, TimeSpan browserIdleWaitTime)
        {
            // A browserIdleWaitTime of -1 appears to be the accepted "no limit" value, per the
            // documented exception; other values at or below zero are rejected.
            return _testService.ExecuteJavaScript(null, script, browserIdleWaitTime);
        }

        /// <summary>
        /// Executes the JavaScript on the specified user interface context using the specified wait time for the browser
        /// to become idle after script execution.
        /// </summary>
        /// <param name="uiContextId">The UI context Id.</param>
        /// <param name="script">The JavaScript to execute.</param>
        /// <param name="browserIdleWaitTime">The wait time for the browser to become idle.</param>
        /// <returns>A string containing the script's return value.</returns>
        /// <exception cref="ArgumentNullException">The <paramref name="script"/> parameter is <c>null</c>.</exception>
        /// <exception cref="ArgumentOutOfRangeException">The <paramref name="browserIdleWaitTime"/> parameter is less than or equal to
        /// <see cref="TimeSpan.Zero"/> and is not <c>-1</c>.
        /// </exception>
        public string ExecuteJavaScript(string uiContextId, string script, TimeSpan browserIdleWaitTime)
        {
            return _testService.ExecuteJavaScript(uiContextId, script, browserIdleWaitTime);
        }

        /// <summary>
        /// The interface is implemented explicitly, so callers must cast to IDisposable, as
        /// JediWindjammerDevice does. Each service is disposed once per call, with no guard against
        /// a second call.
        /// </summary>
        void IDisposable.Dispose()
        {
            // If the RUI service throws while disposing, the test service is never disposed.
            _ruiService.Dispose();
            _testService.Dispose();
        }
    }
}
