using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// <para>Represents a WCF client to the Windjammer device's Remote User Interface web service.</para>
    /// </summary>
    /// <remarks>
    /// Instances of this class are disposable because they can represent a WCF channel that
    /// needs to be opened and closed.
    /// </remarks>
    internal sealed class WindjammerRuiService : IDisposable
    {
        #region Fields

        /// <summary>
        /// Assigned only when the lazy client is created, to the address actually used. It stays
        /// null until then, and the log and error messages read it.
        /// </summary>
        private string _ruiAddress;
        private readonly string _address;
        private readonly string _debugAddress;
        private readonly string _adminPassword;
        private readonly Lazy<RemoteUserInterface.RemoteUserInterfaceClient> _remoteUserInterface;

        #endregion

        #region Constructors

        /// <summary>
        /// <para>Instantiates an instance of <see cref="WindjammerRuiService"/>.</para>
        /// </summary>
        /// <param name="address">
        /// <para>The network address of the device to be controlled.</para>
        /// </param>
        /// <param name="adminPassword">
        /// <para>The admin password of the device being controlled.</para>
        /// </param>
        public WindjammerRuiService(DeviceNetworkAddress address, string adminPassword)
            : this(address, address, adminPassword)
        {
        }

        /// <summary>
        /// <para>Instantiates an instance of <see cref="WindjammerRuiService"/>.</para>
        /// </summary>
        /// <param name="address">
        /// <para>The network address of the device to be controlled.</para>
        /// </param>
        /// <param name="debugAddress">
        /// <para>The network address of the device's remote user interface when in development mode.</para>
        /// </param>
        /// <param name="adminPassword">
        /// <para>The admin password of the device being controlled.</para>
        /// </param>
        public WindjammerRuiService(DeviceNetworkAddress address, DeviceNetworkAddress debugAddress, string adminPassword)
        {
            // The throw fires when either the address object or its StringAddress is null, and
            // both cases are reported as the address parameter.
            _address = address?.StringAddress ?? throw new ArgumentNullException(nameof(address));
            // The two-argument constructor passes the same address here, so both fields then hold
            // the same string.
            _debugAddress = debugAddress?.StringAddress ?? throw new ArgumentNullException(nameof(debugAddress));
            // The password is not checked for null and is handed as given to JediSystemTest and to
            // the client.
            _adminPassword = adminPassword;

            // No connection is made here, because the client is built on first use. A Lazy created
            // with only a factory caches any exception the factory throws. So after a failed
            // creation, every later access to Value rethrows that same exception rather than
            // trying again.
            _remoteUserInterface = new Lazy<RemoteUserInterface.RemoteUserInterfaceClient>(CreateRemoteUserInterfaceClient);
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Chooses the client mode by first trying to enable system test on the device. It then
        /// builds the client and makes one call, so an unreachable service fails here with a
        /// DeviceCommunicationException that names the address.
        /// </summary>
        private RemoteUserInterface.RemoteUserInterfaceClient CreateRemoteUserInterfaceClient()
        {
            bool enablePushed;
            RemoteUserInterface.RemoteUserInterfaceClientMode clientMode;

            // The system-test helper is needed only for the Enable call and is disposed before the
            // client is built.
            using (var systemTest = new JediSystemTest(_address, _adminPassword))
            {
                enablePushed = systemTest.Enable();

                // When Enable returns true, SystemTest mode is used on the main address. When it
                // returns false, Development mode is used on the debug address. With the
                // two-argument constructor both addresses are the same string, so only the mode
                // differs.
                if (enablePushed)
                {
                    clientMode = RemoteUserInterface.RemoteUserInterfaceClientMode.SystemTest;
                    _ruiAddress = _address;
                }
                else
                {
                    clientMode = RemoteUserInterface.RemoteUserInterfaceClientMode.Development;
                    _ruiAddress = _debugAddress;
                }
            }

            var remoteUserInterface = new RemoteUserInterface.RemoteUserInterfaceClient(_ruiAddress, clientMode)
            {
                AdminPassword = _adminPassword
            };

            try
            {
                // BringToFront is the first real call, so transport failures show up during
                // creation. EndpointNotFoundException derives from CommunicationException and must
                // be caught before it. Exceptions outside these three types pass through
                // untranslated.
                remoteUserInterface.BringToFront();
            }
            catch (TimeoutException ex)
            {
                LogException(ex);
                throw new DeviceCommunicationException("Remote User Interface service at " + _ruiAddress + " did not respond.", ex);
            }
            catch (System.ServiceModel.EndpointNotFoundException ex)
            {
                LogException(ex);
                throw new DeviceCommunicationException("Remote User Interface service could not be found at " + _ruiAddress + ".", ex);
            }
            catch (System.ServiceModel.CommunicationException ex)
            {
                LogException(ex);
                throw new DeviceCommunicationException("Remote User Interface service at " + _ruiAddress + " could not be contacted.", ex);
            }

            return remoteUserInterface;
        }

        #endregion

        #region Public Methods - Query

        /// <summary>
        /// <para>Gets the name of the Qt form stack's top-most form.</para>
        /// </summary>
        /// <returns>
        /// <para>Returns the name of the top-most form.</para>
        /// </returns>
        public string CurrentForm()
        {
            string currentForm = CallService(n => n.CurrentForm());
            return currentForm;
        }

        /// <summary>
        /// <para>Gets the names of all the controls on the Qt form stack's top-most form.</para>
        /// </summary>
        /// <returns>
        /// <para>Returns a list of control names.</para>
        /// </returns>
        public IEnumerable<string> GetControls()
        {
            var controls = CallService(n => n.Controls());
            // The names are copied into a ReadOnlyCollection, so callers get a snapshot taken at
            // the time of the call and cannot change it, even by casting.
            var readOnlyControls = new System.Collections.ObjectModel.ReadOnlyCollection<string>(controls.ToList());

            return readOnlyControls;
        }

        /// <summary>
        /// <para>Gets the value of a property.</para>
        /// </summary>
        /// <param name="controlName">
        /// <para>The name of the control to get the property from.</para>
        /// </param>
        /// <param name="propertyPath">
        /// <para>The name of the property to get.</para>
        /// </param>
        /// <returns>
        /// <para>Returns the value of the property as a <c>string</c>.</para>
        /// </returns>
        /// <remarks>
        /// The value may optionally be converted to another type, such as <c>bool</c>, <c>int</c>, or
        /// any other type that implements <see cref="IConvertible"/>, see
        /// <see cref="O:Convert.ToBoolean"/>, <see cref="O:Convert.ToInt32"/>, and <see cref="IConvertible"/>.
        /// </remarks>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="controlName"/> is <c>null</c> or
        /// <paramref name="propertyPath"/> is <c>null</c> or
        /// </exception>
        public string GetProperty(string controlName, string propertyPath)
        {
            // Null checks run before any service call, so a null argument never creates the lazy
            // client or reaches the device.
            if (controlName == null)
            {
                throw new ArgumentNullException(nameof(controlName));
            }
            if (propertyPath == null)
            {
                throw new ArgumentNullException(nameof(propertyPath));
            }

            string propertyValue = CallService(n => n.GetProperty(controlName, propertyPath));
            return propertyValue;
        }

        /// <summary>
        /// <para>Gets the value of a property, converting the value to the specified type.</para>
        /// </summary>
        /// <typeparam name="T">
        /// <para>The type to convert the value to.</para>
        /// </typeparam>
        /// <param name="controlName">
        /// <para>The name of the control to get the property from.</para>
        /// </param>
        /// <param name="propertyPath">
        /// <para>The name of the property to get.</para>
        /// </param>
        /// <returns>
        /// <para>Returns the value of the property as <typeparamref name="T"/>.</para>
        /// </returns>
        /// <remarks>
        /// <typeparamref name="T"/> must implement <see cref="IConvertible"/>, see <see cref="Convert"/> and <see cref="IConvertible"/>.
        /// </remarks>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="controlName"/> is <c>null</c> or
        /// <paramref name="propertyPath"/> is <c>null</c> or
        /// </exception>
        public T GetProperty<T>(string controlName, string propertyPath) where T : struct
        {
            string propertyValue = GetProperty(controlName, propertyPath);
            // Conversion uses the invariant culture, so a device value of "1.5" becomes 1.5 as a
            // double on any machine culture. A value that cannot be parsed as T, such as "abc" to
            // int, throws FormatException rather than yielding a default.
            T converted = (T)Convert.ChangeType(propertyValue, typeof(T), CultureInfo.InvariantCulture);

            return converted;
        }

        /// <summary>
        /// <para>Sets the value of a property on a control.</para>
        /// </summary>
        /// <param name="controlName">
        /// <para>The name of the control with the property to set.</para>
        /// </param>
        /// <param name="propertyPath">
        /// <para>The name of the property to set.</para>
        /// </param>
        /// <param name="propertyValue">
        /// <para>The new value of the property to set.</para>
        /// </param>
        public void SetProperty(string controlName, string propertyPath, object propertyValue)
        {
            if (controlName == null)
            {
                throw new ArgumentNullException(nameof(controlName));
            }
            if (propertyPath == null)
            {
                throw new ArgumentNullException(nameof(propertyPath));
            }
            if (propertyValue == null)
            {
                throw new ArgumentNullException(nameof(propertyValue));
            }

            Logger.Debug($"Setting property {controlName}.{propertyPath} to value '{propertyValue}'.");
            CallService(n => n.SetProperty(controlName, propertyPath, propertyValue));
        }

        #endregion

        #region Public Methods - Press

        /// <summary>
        /// <para>Presses a control, just as a user would.</para>
        /// </summary>
        /// <param name="controlName">
        /// <para>The name of the control to press.</para>
        /// </param>
        public void Press(string controlName)
        {
            if (controlName == null)
            {
                throw new ArgumentNullException(nameof(controlName));
            }

            Logger.Debug("Pressing " + controlName + ".");
            CallService(n => n.Press(controlName));
        }

        /// <summary>
        /// <para>Presses a control, just as a user would, signalling if a navigation has occured.</para>
        /// </summary>
        /// <param name="controlName">
        /// <para>The name of the control to press.</para>
        /// </param>
        /// <param name="newFormName">
        /// <para>The name of the form you expect to navigate to.</para>
        /// </param>
        /// <param name="ignorePopups">
        /// <para>Determines whether or not popups should be ignored when checking the result of this operation.</para>
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="controlName"/> is <c>null</c>.
        /// </exception>
        public void PressToNavigate(string controlName, string newFormName, bool ignorePopups)
        {
            if (controlName == null)
            {
                throw new ArgumentNullException(nameof(controlName));
            }

            Logger.Debug("Pressing " + controlName + " to navigate to " + newFormName + ".");
            CallService(n => n.PressToNavigate(controlName, newFormName, ignorePopups));
        }

        /// <summary>
        /// <para>Presses a control, just as a user would, and waits for the navigation to finish.</para>
        /// </summary>
        /// <param name="controlName">
        /// <para>The name of the control to press.</para>
        /// </param>
        /// <param name="newFormName">
        /// <para>The name of the form you expect to navigate to.</para>
        /// </param>
        /// <param name="waitTime">
        /// <para>The amount of time to wait before giving up and returning <c>false</c>.</para>
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="controlName"/> is <c>null</c>.
        /// </exception>
        public bool PressWait(string controlName, string newFormName, TimeSpan waitTime)
        {
            // The press always runs before the wait. A null controlName or newFormName throws
            // before anything is pressed. Because a failed press is swallowed, the result depends
            // only on whether the current form matches newFormName within waitTime.
            PressWaitNavigate(controlName, newFormName);
            // CurrentForm is passed as a method group, so Wait can read the form afresh on each
            // check instead of receiving one fixed value.
            bool result = Wait.ForEquals(CurrentForm, newFormName, waitTime);
            return result;
        }

        /// <summary>
        /// <para>Presses a control, just as a user would, and waits for the navigation to finish.</para>
        /// </summary>
        /// <param name="controlName">
        /// <para>The name of the control to press.</para>
        /// </param>
        /// <param name="newFormName">
        /// <para>The name of the form you expect to navigate to.</para>
        /// </param>
        /// <param name="match">
        /// <para>The match type to use when waiting for the new form.</para>
        /// </param>
        /// <param name="waitTime">
        /// <para>The amount of time to wait before giving up and returning <c>false</c>.</para>
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="controlName"/> is <c>null</c>.
        /// </exception>
        public bool PressWait(string controlName, string newFormName, StringMatch match, TimeSpan waitTime)
        {
            PressWaitNavigate(controlName, newFormName);
            bool result = Wait.ForEquals(CurrentForm, newFormName, match, waitTime);
            return result;
        }

        /// <summary>
        /// Shared by both PressWait overloads. Popups are never ignored on this path, because
        /// ignorePopups is always false.
        /// </summary>
        private void PressWaitNavigate(string controlName, string newFormName)
        {
            if (controlName == null)
            {
                throw new ArgumentNullException(nameof(controlName));
            }
            if (newFormName == null)
            {
                throw new ArgumentNullException(nameof(newFormName));
            }

            Logger.Debug("Pressing " + controlName + " and waiting for " + newFormName + ".");

            // Every fault that CallService maps to WindjammerInvalidOperationException is dropped
            // here. That covers InvalidOperationException faults, TimeoutException faults and any
            // unlisted fault code. Argument, control-not-found, security and communication errors
            // still propagate, and success is judged by the wait that follows.
            try
            {
                CallService(n => n.PressToNavigate(controlName, newFormName, false));
            }
            catch (WindjammerInvalidOperationException)
            {
            }
        }

        #endregion

        #region Public Methods - Type

        /// <summary>
        /// <para>Types something, as if a user was using the physical keyboard.</para>
        /// </summary>
        /// <param name="text">
        /// <para>The text to type.</para>
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="text"/> is <c>null</c>.
        /// </exception>
        public void Type(string text)
        {
            if (text == null)
            {
                throw new ArgumentNullException(nameof(text));
            }

            Logger.Debug("Typing '" + text + "' on physical keyboard.");
            CallService(n => n.Type(text));
        }

        /// <summary>
        /// <para>Types something, as if a user was using the virtual keyboard.</para>
        /// </summary>
        /// <param name="controlName">
        /// <para>The name of a text field control to type into.</para>
        /// </param>
        /// <param name="text">
        /// <para>The text to type.</para>
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="controlName"/> is <c>null</c> or
        /// <paramref name="text"/> is <c>null</c>.
        /// </exception>
        public void TypeOnVirtualKeyboard(string controlName, string text)
        {
            if (controlName == null)
            {
                throw new ArgumentNullException(nameof(controlName));
            }
            if (text == null)
            {
                throw new ArgumentNullException(nameof(text));
            }

            Logger.Debug("Typing '" + text + "' on virtual keyboard.");
            CallService(n => n.TypeOnVirtualKeyboard(controlName, text));
        }

        #endregion

        #region Public Methods - Scroll

        /// <summary>
        /// <para>Scrolls to an item in a scroll control.</para>
        /// </summary>
        /// <param name="scrollControlName">
        /// <para>The name of the scroll control to scroll.</para>
        /// </param>
        /// <param name="propertyName">
        /// <para>The name of the property used to identify the item to scroll to. The value of the property is
        /// considered to be the unique identifier of the item.</para>
        /// </param>
        /// <param name="propertyValue">
        /// <para>The value of the property of the item to scroll to.</para>
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="scrollControlName"/> is <c>null</c> or
        /// <paramref name="propertyName"/> is <c>null</c> or
        /// <paramref name="propertyValue"/> is <c>null</c>.
        /// </exception>
        /// <remarks>
        /// If multiple items within the scroll control have the same matching property value, the first
        /// item will be selected.</remarks>
        public void ScrollToItem(string scrollControlName, string propertyName, object propertyValue)
        {
            if (scrollControlName == null)
            {
                throw new ArgumentNullException(nameof(scrollControlName));
            }
            if (propertyName == null)
            {
                throw new ArgumentNullException(nameof(propertyName));
            }
            if (propertyValue == null)
            {
                throw new ArgumentNullException(nameof(propertyValue));
            }

            Logger.Debug($"Scrolling to control with {propertyName} = '{propertyValue}'.");
            CallService(n => n.ScrollToItem(scrollControlName, propertyName, propertyValue));
        }

        /// <summary>
        /// <para>Scrolls to and presses an item in a scroll control.</para>
        /// </summary>
        /// <param name="scrollControlName">
        /// <para>The name of the scroll control to scroll.</para>
        /// </param>
        /// <param name="propertyName">
        /// <para>The name of the property used to identify the item to press. The value of the property is
        /// considered to be the unique identifier of the item.</para>
        /// </param>
        /// <param name="propertyValue">
        /// <para>The value of the property of the item to press.</para>
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="scrollControlName"/> is <c>null</c> or
        /// <paramref name="propertyName"/> is <c>null</c> or
        /// <paramref name="propertyValue"/> is <c>null</c>.
        /// </exception>
        /// <remarks>
        /// If multiple items within the scroll control have the same matching property value, the first
        /// item will be selected.</remarks>
        public void ScrollPress(string scrollControlName, string propertyName, object propertyValue)
        {
            if (scrollControlName == null)
            {
                throw new ArgumentNullException(nameof(scrollControlName));
            }
            if (propertyName == null)
            {
                throw new ArgumentNullException(nameof(propertyName));
            }
            if (propertyValue == null)
            {
                throw new ArgumentNullException(nameof(propertyValue));
            }

            Logger.Debug($"Scrolling to and pressing control with {propertyName} = '{propertyValue}'.");
            CallService(n => n.ScrollPress(scrollControlName, propertyName, propertyValue));
        }

        /// <summary>
        /// <para>Scrolls to and presses an item in a scroll control, signalling if a navigation has occured.</para>
        /// </summary>
        /// <param name="scrollControlName">
        /// <para>The name of the scroll control to scroll.</para>
        /// </param>
        /// <param name="propertyName">
        /// <para>The name of the property used to identify the item to press. The value of the proeprty is
        /// considered to be the unique identifier of the item.</para>
        /// </param>
        /// <param name="propertyValue">
        /// <para>The value of the property of the item to press.</para>
        /// </param>
        /// <param name="newFormName">
        /// <para>The name of the form you expect to navigate to.</para>
        /// </param>
        /// <param name="ignorePopups">
        /// <para>Determines whether or not popups should be ignored when checking the result of this operation.</para>
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="scrollControlName"/> is <c>null</c> or
        /// <paramref name="propertyName"/> is <c>null</c> or
        /// <paramref name="propertyValue"/> is <c>null</c>.
        /// </exception>
        /// <remarks>
        /// If multiple items within the scroll control have the same matching property value, the first
        /// item will be selected.</remarks>
        public void ScrollPressNavigate(string scrollControlName, string propertyName, object propertyValue, string newFormName, bool ignorePopups)
        {
            if (scrollControlName == null)
            {
                throw new ArgumentNullException(nameof(scrollControlName));
            }
            if (propertyName == null)
            {
                throw new ArgumentNullException(nameof(propertyName));
            }
            if (propertyValue == null)
            {
                throw new ArgumentNullException(nameof(propertyValue));
            }

            Logger.Debug($"Scrolling to and pressing control with {propertyName} = '{propertyValue}' to navigate to {newFormName}.");
            CallService(n => n.ScrollPressNavigate(scrollControlName, propertyName, propertyValue, newFormName, ignorePopups));
        }

        /// <summary>
        /// <para>Scrolls to and presses an item in a scroll control, and waits for the navigation to finish.</para>
        /// </summary>
        /// <param name="scrollControlName">
        /// <para>The name of the scroll control to scroll.</para>
        /// </param>
        /// <param name="propertyName">
        /// <para>The name of the property used to identify the item to press. The value of the proeprty is
        /// considered to be the unique identifier of the item.</para>
        /// </param>
        /// <param name="propertyValue">
        /// <para>The value of the property of the item to press.</para>
        /// </param>
        /// <param name="newFormName">
        /// <para>The name of the form you expect to navigate to.</para>
        /// </param>
        /// <param name="waitTime">
        /// <para>The amount of time to wait before giving up and returning <c>false</c>.</para>
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="scrollControlName"/> is <c>null</c> or
        /// <paramref name="propertyName"/> is <c>null</c> or
        /// <paramref name="propertyValue"/> is <c>null</c>.
        /// </exception>
        /// <remarks>
        /// If multiple items within the scroll control have the same matching property value, the first
        /// item will be selected.</remarks>
        public bool ScrollPressWait(string scrollControlName, string propertyName, object propertyValue, string newFormName, TimeSpan waitTime)
        {
            // All null checks and the press happen before the wait begins.
            ScrollPressWaitNavigate(scrollControlName, propertyName, propertyValue, newFormName);
            bool result = Wait.ForEquals(CurrentForm, newFormName, waitTime);
            return result;
        }

        /// <summary>
        /// <para>Scrolls to and presses an item in a scroll control, and waits for the navigation to finish.</para>
        /// </summary>
        /// <param name="scrollControlName">
        /// <para>The name of the scroll control to scroll.</para>
        /// </param>
        /// <param name="propertyName">
        /// <para>The name of the property used to identify the item to press. The value of the proeprty is
        /// considered to be the unique identifier of the item.</para>
        /// </param>
        /// <param name="propertyValue">
        /// <para>The value of the property of the item to press.</para>
        /// </param>
        /// <param name="newFormName">
        /// <para>The name of the form you expect to navigate to.</para>
        /// </param>
        /// <param name="waitTime">
        /// <para>The amount of time to wait before giving up and returning <c>false</c>.</para>
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="scrollControlName"/> is <c>null</c> or
        /// <paramref name="propertyName"/> is <c>null</c> or
        /// <paramref name="propertyValue"/> is <c>null</c>.
        /// </exception>
        /// <remarks>
        /// If multiple items within the scroll control have the same matching property value, the first
        /// item will be selected.</remarks>
        public bool ScrollPressWait(string scrollControlName, string propertyName, object propertyValue, string newFormName, StringMatch match, TimeSpan waitTime)
        {
            ScrollPressWaitNavigate(scrollControlName, propertyName, propertyValue, newFormName);
            bool result = Wait.ForEquals(CurrentForm, newFormName, match, waitTime);
            return result;
        }

        /// <summary>
        /// Shared by both ScrollPressWait overloads. Unlike ScrollPressNavigate, it also requires a
        /// non-null newFormName, and it always passes ignorePopups as false.
        /// </summary>
        private void ScrollPressWaitNavigate(string scrollControlName, string propertyName, object propertyValue, string newFormName)
        {
            if (scrollControlName == null)
            {
                throw new ArgumentNullException(nameof(scrollControlName));
            }
            if (propertyName == null)
            {
                throw new ArgumentNullException(nameof(propertyName));
            }
            if (propertyValue == null)
            {
                throw new ArgumentNullException(nameof(propertyValue));
            }
            if (newFormName == null)
            {
                throw new ArgumentNullException(nameof(newFormName));
            }

            Logger.Debug($"Scrolling to and pressing control with {propertyName} = '{propertyValue}' and waiting for {newFormName}.");

            // As in PressWaitNavigate, a failed press is swallowed here, and the caller's wait on
            // the current form decides the result.
            try
            {
                CallService(n => n.ScrollPressNavigate(scrollControlName, propertyName, propertyValue, newFormName, false));
            }
            catch (WindjammerInvalidOperationException)
            {
            }
        }

        #endregion

        #region Public Methods - Wait

        /// <summary>
        /// <para>Waits for a property to have a value.</para>
        /// </summary>
        /// <param name="controlName">
        /// <para>The name of the control with the property to wait on.</para>
        /// </param>
        /// <param name="propertyName">
        /// <para>The name of the property to wait on.</para>
        /// </param>
        /// <param name="propertyValue">
        /// <para>The value that <paramref name="propertyName"/> should equal.</para>
        /// </param>
        /// <param name="waitTime">
        /// <para>The amount of time to wait before giving up and returning <c>false</c>.</para>
        /// </param>
        /// <returns>
        /// <para>Returns <c>true</c> if the property has the specified value before the wait time elapses, otherwise <c>false</c>.</para>
        /// </returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="controlName"/> is <c>null</c> or
        /// <paramref name="propertyName"/> is <c>null</c> or
        /// <paramref name="propertyValue"/> is <c>null</c>.
        /// </exception>
        /// <remarks>
        /// Wait operations are intended for properties that can change naturally over time (such as a sensor reading),
        /// and <paramref name="waitTime"/> should be small (i.e. less than 10 seconds).
        /// </remarks>
        public bool WaitForPropertyValue(string controlName, string propertyName, string propertyValue, TimeSpan waitTime)
        {
            if (controlName == null)
            {
                throw new ArgumentNullException(nameof(controlName));
            }
            if (propertyName == null)
            {
                throw new ArgumentNullException(nameof(propertyName));
            }
            if (propertyValue == null)
            {
                throw new ArgumentNullException(nameof(propertyValue));
            }

            Logger.Debug("Waiting for " + controlName + " to have " + propertyName + " = '" + propertyValue + "'.");
            // Because the property is read through a lambda, each check makes a new service call.
            // The comparison is against the raw string, with no type conversion.
            bool result = Wait.ForEquals(() => GetProperty(controlName, propertyName), propertyValue, waitTime);

            return result;
        }

        /// <summary>
        /// <para>Waits for a property to have a value.</para>
        /// </summary>
        /// <param name="controlName">
        /// <para>The name of the control with the property to wait on.</para>
        /// </param>
        /// <param name="propertyName">
        /// <para>The name of the property to wait on.</para>
        /// </param>
        /// <param name="propertyValue">
        /// <para>The value that <paramref name="propertyName"/> should equal.</para>
        /// </param>
        /// <param name="match">
        /// <para>The match type to use when waiting.</para>
        /// </param>
        /// <param name="waitTime">
        /// <para>The amount of time to wait before giving up and returning <c>false</c>.</para>
        /// </param>
        /// <returns>
        /// <para>Returns <c>true</c> if the property has the specified value before the wait time elapses, otherwise <c>false</c>.</para>
        /// </returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="controlName"/> is <c>null</c> or
        /// <paramref name="propertyName"/> is <c>null</c> or
        /// <paramref name="propertyValue"/> is <c>null</c>.
        /// </exception>
        /// <remarks>
        /// Wait operations are intended for properties that can change naturally over time (such as a sensor reading),
        /// and <paramref name="waitTime"/> should be small (i.e. less than 10 seconds).
        /// </remarks>
        public bool WaitForPropertyValue(string controlName, string propertyName, string propertyValue, StringMatch match, TimeSpan waitTime)
        {
            if (controlName == null)
            {
                throw new ArgumentNullException(nameof(controlName));
            }
            if (propertyName == null)
            {
                throw new ArgumentNullException(nameof(propertyName));
            }
            if (propertyValue == null)
            {
                throw new ArgumentNullException(nameof(propertyValue));
            }

            Logger.Debug("Waiting for " + controlName + " to have " + propertyName + " like '" + propertyValue + "'.");
            bool result = Wait.ForEquals(() => GetProperty(controlName, propertyName), propertyValue, match, waitTime);

            return result;
        }

        /// <summary>
        /// <para>Waits for a property to have a value, converting the property's value to the specified type.</para>
        /// </summary>
        /// <typeparam name="T">
        /// <para>The type of <paramref name="propertyValue"/> and the type of value to convert
        /// the value to before comparison.</para>
        /// </typeparam>
        /// <param name="controlName">
        /// <para>The name of the control with the property to wait on.</para>
        /// </param>
        /// <param name="propertyName">
        /// <para>The name of the property to wait on.</para>
        /// </param>
        /// <param name="propertyValue">
        /// <para>The value that <paramref name="propertyName"/> should equal.</para>
        /// </param>
        /// <param name="waitTime">
        /// <para>The amount of time to wait before giving up and returning <c>false</c>.</para>
        /// </param>
        /// <returns>
        /// <para>Returns <c>true</c> if the property has the specified value before the wait time elapses, otherwise <c>false</c>.</para>
        /// </returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="controlName"/> is <c>null</c> or
        /// <paramref name="propertyName"/> is <c>null</c> or
        /// </exception>
        /// <remarks>
        /// Wait operations are intended for properties that can change naturally over time (such as a sensor reading),
        /// and <paramref name="waitTime"/> should be small (i.e. less than 10 seconds).
        /// </remarks>
        public bool WaitForPropertyValue<T>(string controlName, string propertyName, T propertyValue, TimeSpan waitTime)
            where T : struct
        {
            if (controlName == null)
            {
                throw new ArgumentNullException(nameof(controlName));
            }
            if (propertyName == null)
            {
                throw new ArgumentNullException(nameof(propertyName));
            }

            Logger.Debug($"Waiting for {controlName} to have {propertyName} = '{propertyValue}'.");
            // Each check reads the property and converts it with GetProperty<T>, so a value that
            // does not parse as T makes the read throw rather than compare unequal.
            bool result = Wait.ForEquals(() => GetProperty<T>(controlName, propertyName), propertyValue, waitTime);

            return result;
        }

        /// <summary>
        /// <para>Waits for a control to be present on the current Qt form.</para>
        /// </summary>
        /// <param name="controlName">
        /// <para>The name of the control to wait for.</para>
        /// </param>
        /// <param name="waitTime">
        /// <para>The amount of time to wait before giving up and returning <c>false</c>.</para>
        /// </param>
        /// <returns>
        /// <para>Returns <c>true</c> if the control is present before the wait time elapses, otherwise <c>false</c>.</para>
        /// </returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="controlName"/> is <c>null</c>.
        /// </exception>
        /// <remarks>
        /// Wait operations are intended for properties that can change naturally over time (such as a sensor reading),
        /// and <paramref name="waitTime"/> should be small (i.e. less than 10 seconds).
        /// </remarks>
        public bool WaitForControl(string controlName, TimeSpan waitTime)
        {
            if (controlName == null)
            {
                throw new ArgumentNullException(nameof(controlName));
            }

            Logger.Debug("Waiting for control " + controlName + ".");
            // GetControls runs inside the lambda, so the control names are fetched afresh on each
            // check. The name must match one of them exactly.
            bool result = Wait.ForTrue(() => StringMatcher.HasMatch(controlName, GetControls(), StringMatch.Exact, true), waitTime);

            return result;
        }

        /// <summary>
        /// <para>Waits for a control to be present on the current Qt form.</para>
        /// </summary>
        /// <param name="controlName">
        /// <para>The name of the control to wait for.</para>
        /// </param>
        /// <param name="match">
        /// <para>The match type to use when waiting.</para>
        /// </param>
        /// <param name="waitTime">
        /// <para>The amount of time to wait before giving up and returning <c>false</c>.</para>
        /// </param>
        /// <returns>
        /// <para>Returns <c>true</c> if the control is present before the wait time elapses, otherwise <c>false</c>.</para>
        /// </returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="controlName"/> is <c>null</c>.
        /// </exception>
        /// <remarks>
        /// Wait operations are intended for properties that can change naturally over time (such as a sensor reading),
        /// and <paramref name="waitTime"/> should be small (i.e. less than 10 seconds).
        /// </remarks>
        public bool WaitForControl(string controlName, StringMatch match, TimeSpan waitTime)
        {
            if (controlName == null)
            {
                throw new ArgumentNullException(nameof(controlName));
            }

            Logger.Debug("Waiting for control " + controlName + ".");
            // Same as the overload above, but with the caller's match type in place of Exact.
            bool result = Wait.ForTrue(() => StringMatcher.HasMatch(controlName, GetControls(), match, true), waitTime);

            return result;
        }

        /// <summary>
        /// <para>Waits for the navigation to a form to finish.</para>
        /// </summary>
        /// <param name="formName">
        /// <para>The name of the form to navigate to.</para>
        /// </param>
        /// <param name="waitTime">
        /// <para>The amount of time to wait before giving up and returning <c>false</c>.</para>
        /// </param>
        /// <returns>
        /// <para>Returns <c>true</c> if the navigation to <paramref name="formName"/> finishes before the wait time elapses, otherwise <c>false</c>.</para>
        /// </returns>
        public bool WaitForForm(string formName, TimeSpan waitTime)
        {
            if (formName == null)
            {
                throw new ArgumentNullException(nameof(formName));
            }

            Logger.Debug("Waiting for form " + formName + ".");
            bool result = Wait.ForEquals(() => CurrentForm(), formName, waitTime);

            return result;
        }

        /// <summary>
        /// <para>Waits for the navigation to a form to finish.</para>
        /// </summary>
        /// <param name="formName">
        /// <para>The name of the form to navigate to.</para>
        /// </param>
        /// <param name="match">
        /// <para>The match type to use when waiting.</para>
        /// </param>
        /// <param name="waitTime">
        /// <para>The amount of time to wait before giving up and returning <c>false</c>.</para>
        /// </param>
        /// <returns>
        /// <para>Returns <c>true</c> if the navigation to <paramref name="formName"/> finishes before the wait time elapses, otherwise <c>false</c>.</para>
        /// </returns>
        public bool WaitForForm(string formName, StringMatch match, TimeSpan waitTime)
        {
            if (formName == null)
            {
                throw new ArgumentNullException(nameof(formName));
            }

            Logger.Debug("Waiting for form " + formName + ".");
            bool result = Wait.ForEquals(() => CurrentForm(), formName, match, waitTime);

            return result;
        }

        /// <summary>
        /// <para>Waits for the navigation to a form to finish.</para>
        /// </summary>
        /// <param name="formName">
        /// <para>The name of the form to navigate to.</para>
        /// </param>
        /// <param name="ignorePopups">
        /// <para>Determines whether or not popups should be ignored when checking the result of this operation.</para>
        /// </param>
        public void WaitForForm(string formName, bool ignorePopups)
        {
            if (formName == null)
            {
                throw new ArgumentNullException(nameof(formName));
            }

            Logger.Debug("Waiting for form " + formName + ".");
            // This overload waits on the device side in a single call and returns nothing. A
            // failure arrives only as an exception mapped by CallService, never as a false result.
            CallService(n => n.WaitForFormIgnorePopups(formName, ignorePopups));
        }

        #endregion

        #region Private Methods - Call Service

        /// <summary>
        /// Routes a void action through the generic overload so that it gets the same exception
        /// translation and endpoint retry. The true return value is never read.
        /// </summary>
        private void CallService(Action<RemoteUserInterface.RemoteUserInterfaceClient> action)
        {
            CallService(client =>
            {
                action(client);
                return true;
            });
        }

        /// <summary>
        /// Runs one service call on the lazily created client and translates WCF failures into the
        /// library's own exceptions. allowRetry is true on the first call and false on the retry,
        /// so an EndpointNotFoundException gets at most two attempts.
        /// </summary>
        private T CallService<T>(Func<RemoteUserInterface.RemoteUserInterfaceClient, T> action, bool allowRetry = true)
        {
            // Catch order matters. FaultException, the two security exceptions and
            // EndpointNotFoundException all derive from CommunicationException, so each must stay
            // above the general CommunicationException handler at the end. Otherwise they lose
            // their own translation.
            try
            {
                // Value builds the client on first use, so the first call of any method also
                // chooses the mode and contacts the device.
                return action(_remoteUserInterface.Value);
            }
            catch (System.ServiceModel.FaultException ex)
            {
                // Fault code names are reduced to their last dot-separated segment, so
                // "Some.Namespace.ArgumentException" becomes "ArgumentException". A null Name
                // short-circuits the whole chain to null, and the switch then takes the default
                // branch.
                string faultCode = ex.Code.Name?.Split('.').Last();
                LogException(faultCode, ex);

                switch (faultCode)
                {
                    // This guarded case must stay above the plain ArgumentException case. Argument
                    // faults whose message starts with "Did not find item", in any letter case,
                    // become ControlNotFoundException. All other argument faults become
                    // ArgumentException.
                    case "ArgumentException" when ex.Message.StartsWith("Did not find item", StringComparison.OrdinalIgnoreCase):
                        throw new ControlNotFoundException(ex.Message);
                    case "ArgumentException":
                        throw new ArgumentException(ex.Message);
                    case "ControlNotFoundException":
                        throw new ControlNotFoundException(ex.Message);
                    // ObjectAccessorException faults reach callers as ArgumentException.
                    case "ObjectAccessorException":
                        throw new ArgumentException(ex.Message);
                    // InvalidOperationException faults, TimeoutException faults and every unlisted
                    // code become WindjammerInvalidOperationException, and the press-and-wait
                    // helpers ignore exactly this type. A TimeoutException fault is reported by
                    // the service, which is separate from the client-side TimeoutException caught
                    // further down.
                    case "InvalidOperationException":
                    case "TimeoutException":
                    default:
                        throw new WindjammerInvalidOperationException(ex.Message);
                }
            }
            catch (System.ServiceModel.Security.MessageSecurityException ex)
            {
                LogException(ex);
                // A message-security failure is reported as an invalid admin password.
                throw new DeviceSecurityException("Admin password for device at " + _address + " is not valid.", ex);
            }
            catch (System.ServiceModel.Security.SecurityNegotiationException ex)
            {
                LogException(ex);
                // A failed certificate negotiation is reported as a network configuration problem.
                throw new NetworkConfigurationException("Device at " + _address + " does not have a trusted certificate.");
            }
            catch (TimeoutException ex)
            {
                LogException(ex);
                throw new DeviceCommunicationException("Remote User Interface service at " + _ruiAddress + " did not respond.", ex);
            }
            catch (System.ServiceModel.EndpointNotFoundException ex)
            {
                LogException(ex);

                // A retry happens at most once, and only when the client is in SystemTest mode,
                // which is recognised by its endpoint port. A Development-mode client goes
                // straight to the exception below. The recursive call passes allowRetry false, so
                // a second EndpointNotFoundException is reported instead of looping.
                bool attemptEnableRui = allowRetry && _remoteUserInterface.Value.Endpoint.Address.Uri.Port == RemoteUserInterface.RemoteUserInterfaceClientMode.SystemTest.Port;
                if (attemptEnableRui)
                {
                    // The enable command is sent again on the main address before the same action
                    // is repeated.
                    var systemTest = new JediSystemTest(_address, _adminPassword);

                    bool enableCommandSent = systemTest.Enable();
                    // If the enable command was not sent, there is no retry, and the original
                    // failure is reported as a DeviceCommunicationException.
                    if (enableCommandSent)
                    {
                        return CallService(action, false);
                    }
                }

                throw new DeviceCommunicationException("Remote User Interface service could not be found at " + _ruiAddress + ".", ex);
            }
            catch (System.ServiceModel.CommunicationException ex)
            {
                LogException(ex);
                throw new DeviceCommunicationException("Remote User Interface service at " + _ruiAddress + " could not be contacted.", ex);
            }
        }

        private void LogException(Exception ex)
        {
            Logger.Error("Call to Remote User Interface service at " + _ruiAddress + " threw " + ex.GetType().Name + ": " + ex.Message, ex);
        }

        private void LogException(string faultCode, System.ServiceModel.FaultException ex)
        {
            Logger.Error("Remote User Interface service at " + _ruiAddress + " returned FaultException[" + faultCode + "]: " + ex.Message, ex);
        }

        #endregion

        #region Dispose

        public void Dispose()
        {
            // Checking IsValueCreated keeps Dispose from building a client, and so contacting the
            // device, only to close it. An instance that was never used closes nothing.
            if (_remoteUserInterface.IsValueCreated)
            {
                _remoteUserInterface.Value.CloseOrAbort();
            }
        }

        #endregion
    }
}
