using System;
using System.Collections.Generic;
using System.Drawing;


namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// Provides APIs for automating the control panel of a device which uses the Windjammer
    /// (four-line display) UI.
    /// </summary>
    public sealed class JediFourLineControlPanel : IJavaScriptExecutor, IDisposable
    {
        /// <summary>
        /// Answers queries about forms, controls and properties, and carries out scrolling and
        /// waiting. It receives the debug address when one is given.
        /// </summary>
        private readonly WindjammerRuiService _ruiService;
        /// <summary>
        /// Handles hard key presses, screen capture and JavaScript execution, always against the
        /// main address.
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
        /// 30 seconds until changed. Overloads without a waitTime read this at call time, so a
        /// change applies to every later call on this panel.
        /// </summary>
        private TimeSpan _defaultWaitTime = TimeSpan.FromSeconds(30);
        

        /// <summary>
        /// Without a debug address, both services use the same device address.
        /// </summary>
        internal JediFourLineControlPanel(DeviceNetworkAddress address, string adminPassword)
        {
            // Null is rejected before either service is created. adminPassword may be null and is
            // passed through.
            if (address == null) { throw new ArgumentNullException(nameof(address)); }

            _ruiService = new WindjammerRuiService(address, adminPassword);
            _testService = new OxpdTestService(address, adminPassword);
        }

        /// <summary>
        /// With a debug address, only the RUI service receives it; the test service is built
        /// exactly as in the other constructor.
        /// </summary>
        internal JediFourLineControlPanel(DeviceNetworkAddress address, DeviceNetworkAddress debugAddress, string adminPassword)
        {
            if (address == null) { throw new ArgumentNullException(nameof(address)); }
            // Both addresses are required here. Callers with no debug address go through the other
            // constructor.
            if (debugAddress == null) { throw new ArgumentNullException(nameof(debugAddress)); }

            _ruiService = new WindjammerRuiService(address, debugAddress, adminPassword);
            _testService = new OxpdTestService(address, adminPassword);
        }


        /// <summary>
        /// Gets the current form on the control panel.
        /// </summary>
        /// <returns>
        /// Name of the current form.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        /// <exception cref="InvalidOperationException">
        ///     <para>There is no current form on the control panel.</para>
        /// </exception>
        public string CurrentForm() => _ruiService.CurrentForm();

        /// <summary>
        /// Gets the names of the controls in the current form on the control panel.
        /// </summary>
        /// <returns>
        /// Collection of control names.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        /// <exception cref="InvalidOperationException">
        ///     <para>There is no current form on the control panel.</para>
        /// </exception>
        public IEnumerable<string> GetControls() => _ruiService.GetControls();

        /// <summary>
        /// Gets the value of a control's property.
        /// </summary>
        /// <param name="controlName">Control name.</param>
        /// <param name="propertyPath">Property path.</param>
        /// <returns>
        /// Property value.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        /// <exception cref="ControlNotFoundException">
        ///     <para>The specified control does not exist in the current form.</para>
        /// </exception>
        public string GetProperty(string controlName, string propertyPath) => _ruiService.GetProperty(controlName, propertyPath);

        /// <summary>
        /// Gets the value of a control's property as the specified type.
        /// </summary>
        /// <typeparam name="T">Property type.</typeparam>
        /// <param name="controlName">Control name.</param>
        /// <param name="propertyPath">Property path.</param>
        /// <returns>
        /// Property value.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        /// <exception cref="ControlNotFoundException">
        ///     <para>The specified control does not exist in the current form.</para>
        /// </exception>
        public T GetProperty<T>(string controlName, string propertyPath) where T : struct =>
            _ruiService.GetProperty<T>(controlName, propertyPath);


        /// <summary>
        /// Presses the specified <see cref="JediHardKey"/> without waiting.
        /// </summary>
        /// <param name="key"><see cref="JediHardKey"/> to press.</param>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public void PressKey(JediHardKey key) => _testService.PressKey(key);

        /// <summary>
        /// Presses the specified <see cref="JediHardKey"/> and waits for the specified form to
        /// appear.
        /// </summary>
        /// <param name="key"><see cref="JediHardKey"/> to press.</param>
        /// <param name="formName">Name of the form.</param>
        /// <returns>
        ///     <see langword="true"/> if the form appeared successfully; otherwise, <see langword="false"/>
        ///     if the <see cref="DefaultWaitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public bool PressKeyWait(JediHardKey key, string formName)
        {
            // The key press goes through the test service, the wait through the RUI service. The
            // key is pressed once only; a false result means the form did not appear in time.
            _testService.PressKey(key);
            // DefaultWaitTime is read now, after the press has returned, so the wait starts after
            // the key press completes.
            bool success = _ruiService.WaitForForm(formName, DefaultWaitTime);
            return success;
        }

        /// <summary>
        /// Presses the specified <see cref="JediHardKey"/> and waits for the specified form to
        /// appear.
        /// </summary>
        /// <param name="key"><see cref="JediHardKey"/> to press.</param>
        /// <param name="formName">Name of the form.</param>
        /// <param name="waitTime">The wait time.</param>
        /// <returns>
        ///     <see langword="true"/> if the form appeared successfully; otherwise, <see langword="false"/>
        ///     if <paramref name="waitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public bool PressKeyWait(JediHardKey key, string formName, TimeSpan waitTime)
        {
            _testService.PressKey(key);
            // The caller's waitTime goes straight through, with no positivity check here.
            bool success = _ruiService.WaitForForm(formName, waitTime);
            return success;
        }

        /// <summary>
        /// Presses the specified <see cref="JediHardKey"/> and waits for the specified form to
        /// appear.
        /// </summary>
        /// <param name="key"><see cref="JediHardKey"/> to press.</param>
        /// <param name="formName">Name of the form.</param>
        /// <param name="match">
        ///     <para>Specifies whether the name should be an equality match or a
        ///     regular expression match.</para>
        /// </param>
        /// <returns>
        ///     <see langword="true"/> if the form appeared successfully; otherwise, <see langword="false"/>
        ///     if the <see cref="DefaultWaitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public bool PressKeyWait(JediHardKey key, string formName, StringMatch match)
        {
            _testService.PressKey(key);
            // A regular expression match makes formName a pattern rather than an exact name. The
            // default wait time applies.
            bool success = _ruiService.WaitForForm(formName, match, DefaultWaitTime);
            return success;
        }

        /// <summary>
        /// Presses the specified <see cref="JediHardKey"/> and waits for the specified form to
        /// appear.
        /// </summary>
        /// <param name="key"><see cref="JediHardKey"/> to press.</param>
        /// <param name="formName">Name of the form.</param>
        /// <param name="match">
        ///     <para>Specifies whether the name should be an equality match or a
        ///     regular expression match.</para>
        /// </param>
        /// <param name="waitTime">The wait time.</param>
        /// <returns>
        ///     <see langword="true"/> if the form appeared successfully; otherwise, <see langword="false"/>
        ///     if <paramref name="waitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public bool PressKeyWait(JediHardKey key, string formName, StringMatch match, TimeSpan waitTime)
        {
            _testService.PressKey(key);
            // Match mode and wait time both come from the caller; nothing is defaulted.
            bool success = _ruiService.WaitForForm(formName, match, waitTime);
            return success;
        }


        /// <summary>
        /// Gets the name of the current form and then scrolls to (and highlights without selecting)
        /// the specified control.
        /// </summary>
        /// <param name="scrollControlName">Name of the control to scroll up or down through.</param>
        /// <param name="controlName">Name of the control to scroll to.</param>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        /// <exception cref="ControlNotFoundException">
        ///     <para>The specified scroll control does not exist in the current form.</para>
        ///     <para>-OR-</para>
        ///     <para>The specified control name does not exist in the collection of scroll items.</para>
        /// </exception>
        /// <exception cref="TimeoutException">
        ///     <para>Operation timed out before the control was found.</para>
        /// </exception>
        public void ScrollToItem(string scrollControlName, string controlName)
        {
            // Looks items up by their "Name" property. Calling the three-argument overload with
            // "Name" gives the same result.
            _ruiService.ScrollToItem(scrollControlName, "Name", controlName);
        }

        /// <summary>
        /// Gets the name of the current form and then scrolls to (and highlights without selecting)
        /// the specified control.
        /// </summary>
        /// <param name="scrollControlName">Name of the control to scroll up or down through.</param>
        /// <param name="propertyName">Name of the property containing the value to look for.</param>
        /// <param name="propertyValue">Value to scroll to.</param>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        /// <exception cref="ControlNotFoundException">
        ///     <para>The specified scroll control does not exist in the current form.</para>
        ///     <para>-OR-</para>
        ///     <para>The specified property value does not exist in the collection of scroll items.</para>
        /// </exception>
        /// <exception cref="TimeoutException">
        ///     <para>Operation timed out before the control was found.</para>
        /// </exception>
        public void ScrollToItem(string scrollControlName, string propertyName, object propertyValue)
        {
            // The value goes through as object without conversion. Comparison against the items is
            // left to the RUI service.
            _ruiService.ScrollToItem(scrollControlName, propertyName, propertyValue);
        }

        /// <summary>
        /// Gets the name of the current form and then scrolls to and presses the specified
        /// control.
        /// </summary>
        /// <param name="scrollControlName">Name of the control to scroll up or down through.</param>
        /// <param name="controlName">Name of the control to scroll to and press.</param>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        /// <exception cref="ControlNotFoundException">
        ///     <para>The specified scroll control does not exist in the current form.</para>
        ///     <para>-OR-</para>
        ///     <para>The specified control name does not exist in the collection of scroll items.</para>
        /// </exception>
        /// <exception cref="TimeoutException">
        ///     <para>Operation timed out before the control was found.</para>
        /// </exception>
        public void ScrollSelect(string scrollControlName, string controlName)
        {
            // Same lookup as ScrollToItem, but the found item is also pressed.
            _ruiService.ScrollPress(scrollControlName, "Name", controlName);
        }

        /// <summary>
        /// Gets the name of the current form and then scrolls to and presses the specified
        /// control.
        /// </summary>
        /// <param name="scrollControlName">Name of the control to scroll up or down through.</param>
        /// <param name="propertyName">Name of the property containing the value to look for.</param>
        /// <param name="propertyValue">Value to scroll to and press.</param>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        /// <exception cref="ControlNotFoundException">
        ///     <para>The specified scroll control does not exist in the current form.</para>
        ///     <para>-OR-</para>
        ///     <para>The specified property value does not exist in the collection of scroll items.</para>
        /// </exception>
        /// <exception cref="TimeoutException">
        ///     <para>Operation timed out before the control was found.</para>
        /// </exception>
        public void ScrollSelect(string scrollControlName, string propertyName, object propertyValue)
        {
            // As above, with the property chosen by the caller. Failing to find the item throws
            // rather than returning false.
            _ruiService.ScrollPress(scrollControlName, propertyName, propertyValue);
        }

        /// <summary>
        /// Waits for a control's property to have the specified value.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="propertyName">Name of the property containing the value to check.</param>
        /// <param name="propertyValue">Value to check for.</param>
        /// <returns>
        ///     <see langword="true"/> if the value appeared successfully; otherwise, <see langword="false"/>
        ///     if the <see cref="DefaultWaitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public bool WaitForPropertyValue(string controlName, string propertyName, string propertyValue)
        {
            // String comparison with no match mode given; the default wait applies.
            bool success = _ruiService.WaitForPropertyValue(controlName, propertyName, propertyValue, DefaultWaitTime);
            return success;
        }

        /// <summary>
        /// Waits for a control's property to have the specified value.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="propertyName">Name of the property containing the value to check.</param>
        /// <param name="propertyValue">Value to check for.</param>
        /// <param name="waitTime">The wait time.</param>
        /// <returns>
        ///     <see langword="true"/> if the value appeared successfully; otherwise, <see langword="false"/>
        ///     if <paramref name="waitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public bool WaitForPropertyValue(string controlName, string propertyName, string propertyValue, TimeSpan waitTime)
        {
            // String comparison with the caller's wait time, which is not validated here.
            bool success = _ruiService.WaitForPropertyValue(controlName, propertyName, propertyValue, waitTime);
            return success;
        }

        /// <summary>
        /// Waits for a control's property to have the specified value.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="propertyName">Name of the property containing the value to check.</param>
        /// <param name="propertyValue">Value to check for.</param>
        /// <param name="match">
        ///     <para>Specifies whether the value should be an equality match or a
        ///     regular expression match.</para>
        /// </param>
        /// <returns>
        ///     <see langword="true"/> if the value appeared successfully; otherwise, <see langword="false"/>
        ///     if the <see cref="DefaultWaitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public bool WaitForPropertyValue(string controlName, string propertyName, string propertyValue, StringMatch match)
        {
            // With a regular expression match, propertyValue is treated as a pattern.
            bool success = _ruiService.WaitForPropertyValue(controlName, propertyName, propertyValue, match, DefaultWaitTime);
            return success;
        }

        /// <summary>
        /// Waits for a control's property to have the specified value.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="propertyName">Name of the property containing the value to check.</param>
        /// <param name="propertyValue">Value to check for.</param>
        /// <param name="match">
        ///     <para>Specifies whether the value should be an equality match or a
        ///     regular expression match.</para>
        /// </param>
        /// <param name="waitTime">The wait time.</param>
        /// <returns>
        ///     <see langword="true"/> if the value appeared successfully; otherwise, <see langword="false"/>
        ///     if <paramref name="waitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public bool WaitForPropertyValue(string controlName, string propertyName, string propertyValue, StringMatch match, TimeSpan waitTime)
        {
            // Match mode and wait time both come from the caller.
            bool success = _ruiService.WaitForPropertyValue(controlName, propertyName, propertyValue, match, waitTime);
            return success;
        }

        /// <summary>
        /// Waits for a control's property to have the specified value.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="propertyName">Name of the property containing the value to check.</param>
        /// <param name="propertyValue">Value to check for.</param>
        /// <returns>
        ///     <see langword="true"/> if the value appeared successfully; otherwise, <see langword="false"/>
        ///     if the <see cref="DefaultWaitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public bool WaitForPropertyValue<T>(string controlName, string propertyName, T propertyValue) where T : struct
        {
            // T is a value type and is passed typed, not turned into a string here; the default
            // wait applies.
            bool success = _ruiService.WaitForPropertyValue(controlName, propertyName, propertyValue, DefaultWaitTime);
            return success;
        }

        /// <summary>
        /// Waits for a control's property to have the specified value.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="propertyName">Name of the property containing the value to check.</param>
        /// <param name="propertyValue">Value to check for.</param>
        /// <param name="waitTime">The wait time.</param>
        /// <returns>
        ///     <see langword="true"/> if the value appeared successfully; otherwise, <see langword="false"/>
        ///     if <paramref name="waitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public bool WaitForPropertyValue<T>(string controlName, string propertyName, T propertyValue, TimeSpan waitTime) where T : struct
        {
            // Typed value with the caller's wait time.
            bool success = _ruiService.WaitForPropertyValue(controlName, propertyName, propertyValue, waitTime);
            return success;
        }


        /// <summary>
        /// Waits for a control to appear.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <returns>
        ///     <see langword="true"/> if the control appeared successfully; otherwise, <see langword="false"/>
        ///     if the <see cref="DefaultWaitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public bool WaitForControl(string controlName)
        {
            // A timeout yields false rather than an exception, so the caller must check the
            // result.
            bool success = _ruiService.WaitForControl(controlName, DefaultWaitTime);
            return success;
        }

        /// <summary>
        /// Waits for a control to appear.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="waitTime">The wait time.</param>
        /// <returns>
        ///     <see langword="true"/> if the control appeared successfully; otherwise, <see langword="false"/>
        ///     if <paramref name="waitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public bool WaitForControl(string controlName, TimeSpan waitTime)
        {
            // Same as above, with the caller's wait time.
            bool success = _ruiService.WaitForControl(controlName, waitTime);
            return success;
        }

        /// <summary>
        /// Waits for a control to appear.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="match">
        ///     <para>Specifies whether the name should be an equality match or a
        ///     regular expression match.</para>
        /// </param>
        /// <returns>
        ///     <see langword="true"/> if the control appeared successfully; otherwise, <see langword="false"/>
        ///     if the <see cref="DefaultWaitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public bool WaitForControl(string controlName, StringMatch match)
        {
            // With a regular expression match, controlName is treated as a pattern; the default
            // wait applies.
            bool success = _ruiService.WaitForControl(controlName, match, DefaultWaitTime);
            return success;
        }

        /// <summary>
        /// Waits for a control to appear.
        /// </summary>
        /// <param name="controlName">Name of the control.</param>
        /// <param name="match">
        ///     <para>Specifies whether the name should be an equality match or a
        ///     regular expression match.</para>
        /// </param>
        /// <param name="waitTime">The wait time.</param>
        /// <returns>
        ///     <see langword="true"/> if the control appeared successfully; otherwise, <see langword="false"/>
        ///     if <paramref name="waitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public bool WaitForControl(string controlName, StringMatch match, TimeSpan waitTime)
        {
            // Match mode and wait time both from the caller.
            bool success = _ruiService.WaitForControl(controlName, match, waitTime);
            return success;
        }


        /// <summary>
        /// Waits for a form to appear.
        /// </summary>
        /// <param name="formName">Name of the form.</param>
        /// <returns>
        ///     <see langword="true"/> if the form appeared successfully; otherwise, <see langword="false"/>
        ///     if the <see cref="DefaultWaitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service
        ///         or UI configuration information.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public bool WaitForForm(string formName)
        {
            // A timeout yields false. Errors from the service still throw.
            bool success = _ruiService.WaitForForm(formName, DefaultWaitTime);
            return success;
        }

        /// <summary>
        /// Waits for a form to appear.
        /// </summary>
        /// <param name="formName">Name of the form.</param>
        /// <param name="waitTime">The wait time.</param>
        /// <returns>
        ///     <see langword="true"/> if the form appeared successfully; otherwise, <see langword="false"/>
        ///     if <paramref name="waitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service
        ///         or UI configuration information.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public bool WaitForForm(string formName, TimeSpan waitTime)
        {
            // Caller's wait time, passed on unchecked.
            bool success = _ruiService.WaitForForm(formName, waitTime);
            return success;
        }

        /// <summary>
        /// Waits for a form to appear.
        /// </summary>
        /// <param name="formName">Name of the form.</param>
        /// <param name="match">
        ///     <para>Specifies whether the name should be an equality match or a
        ///     regular expression match.</para>
        /// </param>
        /// <returns>
        ///     <see langword="true"/> if the form appeared successfully; otherwise, <see langword="false"/>
        ///     if the <see cref="DefaultWaitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service
        ///         or UI configuration information.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public bool WaitForForm(string formName, StringMatch match)
        {
            // With a regular expression match, formName is a pattern; the default wait applies.
            bool success = _ruiService.WaitForForm(formName, match, DefaultWaitTime);
            return success;
        }

        /// <summary>
        /// Waits for a form to appear.
        /// </summary>
        /// <param name="formName">Name of the form.</param>
        /// <param name="match">
        ///     <para>Specifies whether the name should be an equality match or a
        ///     regular expression match.</para>
        /// </param>
        /// <param name="waitTime">The wait time.</param>
        /// <returns>
        ///     <see langword="true"/> if the form appeared successfully; otherwise, <see langword="false"/>
        ///     if <paramref name="waitTime"/> was exceeded.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service
        ///         or UI configuration information.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public bool WaitForForm(string formName, StringMatch match, TimeSpan waitTime)
        {
            // Match mode and wait time both from the caller.
            bool success = _ruiService.WaitForForm(formName, match, waitTime);
            return success;
        }


        /// <summary>
        /// Waits until the device is not busy.
        /// </summary>
        /// <param name="formName">Name of the form.</param>
        /// <param name="ignorePopups"><see langword="true"/> to ignore popups on the form; <see langword="false"/> otherwise.</param>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service
        ///         or UI configuration information.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public void WaitForForm(string formName, bool ignorePopups)
        {
            // Passes neither a wait time nor DefaultWaitTime and returns no result. How long this
            // blocks is decided by the RUI service alone.
            _ruiService.WaitForForm(formName, ignorePopups);
        }


        /// <summary>
        /// Takes a screen capture of the physical control panel screen.
        /// </summary>
        /// <returns>
        /// Screen capture.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public Image ScreenCapture() => _testService.ScreenCapture();


        /// <summary>
        /// Executes the JavaScript specified by <paramref name="script"/>.
        /// </summary>
        /// <param name="script">JavaScript to run in the browser</param>
        /// <returns>
        /// JSON-formatted string of values returned by the JavaScript.
        /// </returns>
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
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
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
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
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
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
        /// <exception cref="WindjammerInvalidOperationException">
        ///     <para>An error occurred accessing the device's UI configuration service.</para>
        ///     <para>-OR-</para>
        ///     <para>The device is not running a Windjammer-based firmware release.</para>
        /// </exception>
        public string ExecuteJavaScript(string uiContextId, string script, TimeSpan browserIdleWaitTime) =>
            _testService.ExecuteJavaScript(uiContextId, script, browserIdleWaitTime);


        /// <summary>
        /// Explicit implementation; the owning JediFourLineDevice disposes the panel through
        /// IDisposable.
        /// </summary>
        void IDisposable.Dispose()
        {
            // The RUI service is released before the test service.
            _ruiService.Dispose();
            _testService.Dispose();
        }
    }
}
