using System;
using System.Collections.Generic;
using System.Reflection;

namespace IXVEVO.DeviceAutomation.Jedi.OmniUserInteraction
{
    /// <summary>
    /// Represents the position of a UI element.
    /// </summary>
    public struct ElementPosition : IEquatable<ElementPosition>
    {
        /// <summary>
        /// Gets the left-most x coordinate of the element.
        /// </summary>
        public int Left { get; }

        /// <summary>
        /// Gets the right-most x coordinate of the element.
        /// </summary>
        public int Right { get; }

        /// <summary>
        /// Gets the top-most y coordinate of the element.
        /// </summary>
        public int Top { get; }

        /// <summary>
        /// Gets the bottom-most y coordinate of the element.
        /// </summary>
        public int Bottom { get; }

        /// <summary>
        /// Gets the width of the element.
        /// </summary>
        public int Width { get; }

        /// <summary>
        /// Gets the height of the element.
        /// </summary>
        public int Height { get; }

        /// <summary>
        /// Gets tthe center x coordinate of the element.
        /// </summary>
        public int CenterX { get; }

        /// <summary>
        /// Gets the center y coordinate of the element.
        /// </summary>
        public int CenterY { get; }

        /// <summary>
        /// Gets whether the center of the element is currently visible.
        /// </summary>
        public bool CenterVisible { get; }

        /// <summary>
        /// Gets whether the top-left coordinate of the element is currently visible.
        /// </summary>
        public bool TopLeftVisible { get; }

        /// <summary>
        /// Gets whether the top-right coordinate of the element is currently visible.
        /// </summary>
        public bool TopRightVisible { get; }

        /// <summary>
        /// Gets whether the bottom-left coordinate of the element is currently visible.
        /// </summary>
        public bool BottomLeftVisible { get; }

        /// <summary>
        /// Gets whether the bottom-right coordinate of the element is currently visible.
        /// </summary>
        public bool BottomRightVisible { get; }

        /// <summary>
        /// Initializes a new instance of the <see cref="ElementPosition" /> class.
        /// </summary>
        /// <param name="position">Response data from Omni that represents an element position.</param>
        internal ElementPosition(WebInspectorResponse position)
        {
            // Every key is read through GetValueObject, so the response value must be a JSON
            // object holding all thirteen keys; a missing key throws KeyNotFoundException and a
            // non-object value throws InvalidOperationException.
            Left = position.GetValue<int>("left");
            Right = position.GetValue<int>("right");
            Top = position.GetValue<int>("top");
            Bottom = position.GetValue<int>("bottom");
            Width = position.GetValue<int>("width");
            Height = position.GetValue<int>("height");
            CenterX = position.GetValue<int>("centerX");
            CenterY = position.GetValue<int>("centerY");
            CenterVisible = position.GetValue<bool>("centerVisible");
            TopLeftVisible = position.GetValue<bool>("topLeftVisible");
            TopRightVisible = position.GetValue<bool>("topRightVisible");
            BottomLeftVisible = position.GetValue<bool>("bottomLeftVisible");
            BottomRightVisible = position.GetValue<bool>("bottomRightVisible");
        }

        /// <summary>
        /// Only the eight coordinate fields are compared; the five visibility flags are left out,
        /// so two positions with the same box but different visibility count as equal.
        /// </summary>
        public bool Equals(ElementPosition other)
        {
            return Left == other.Left &&
                Right == other.Right &&
                Top == other.Top &&
                Bottom == other.Bottom &&
                Width == other.Width &&
                Height == other.Height &&
                CenterX == other.CenterX &&
                CenterY == other.CenterY;
        }

        public override bool Equals(object obj)
        {
            if (obj is ElementPosition o)
            {
                return Equals(o);
            }

            return false;
        }

        public override int GetHashCode()
        {
            // The hash mixes Left, Top, Width and Bottom in base 1000, e.g. Left 10, Top 20, Width
            // 30, Bottom 40 gives 10020030040 before the int wraps; overflow wraps silently in an
            // unchecked context, and equal positions still hash alike because these fields take
            // part in Equals.
            return ((Left * 1000 + Top) * 1000 + Width) * 1000 + Bottom;
        }

        public static bool operator ==(ElementPosition left, ElementPosition right)
        {
            return left.Equals(right);
        }

        public static bool operator !=(ElementPosition left, ElementPosition right)
        {
            return !left.Equals(right);
        }
    }

    /// <summary>
    /// Represents a connection to the OmniTester client running on a device.
    /// This connection uses the HTTP CDP protocol.
    /// </summary>
    /// <remarks>
    /// This client will be deprecated as the test track attempts to move away from CDP as a whole.
    /// </remarks>
    public sealed class OmniTesterClient : IDisposable
    {
        private readonly string _address;
        private readonly WebInspector _webInspector;
        /// <summary>
        /// The inspector port is fixed at 9222 and cannot be changed through the constructor.
        /// </summary>
        private readonly int _port = 9222;

        /// <summary>
        /// Initializes a new instance of the <see cref="OmniTesterClient" /> class.
        /// </summary>
        /// <param name="address">The IP address or host name of the device.</param>
        /// <param name="timeout">The timeout to connect to the remote inspector.</param>
        /// <exception cref="ArgumentNullException">Thrown if address is null.</exception>
        public OmniTesterClient(string address, TimeSpan timeout)
        {
            _address = address ?? throw new ArgumentNullException(nameof(address));
            // Only the inspector object is created here; no network traffic happens until Connect
            // is called.
            _webInspector = new WebInspector(address, _port, timeout);
        }

        /// <summary>
        /// Connect to the remote user interaction client.
        /// </summary>
        public void Connect()
        {
            _webInspector.Connect();

            // Console messages are cleared right after the socket opens, so later log reads only
            // see output from this session.
            _webInspector.ClearLogMessages();

            // NOTE: HEAVY XPATH QUERIES WILL CAUSE THE WEBKIT SERVER TO REBOOT.
            // DO NOT REPLACE THE CSS SELECTORS WITH XPATH!
            var assemblyVersion = Assembly.GetExecutingAssembly().GetCustomAttribute<AssemblyInformationalVersionAttribute>().InformationalVersion;
            // The check is true when the helper object is missing or was loaded by a different
            // assembly version, so a page left with older scripts gets them reloaded.
            bool userInteractionScriptsNotLoaded()
            {
                // The version is placed inside single quotes without escaping, so an informational
                // version containing a quote would break this expression.
                string script = $"window.$OmniTester === undefined || window.omniTesterScriptVersion != '{assemblyVersion}'";

                bool result = _webInspector.RuntimeEvaluate(script).GetValue<bool>();
                return result;
            }

            if (userInteractionScriptsNotLoaded())
            {
                // The script text comes from the embedded resource; the version marker is set only
                // after it has been evaluated, so a failed load leaves the marker unset and the
                // next check still reports the scripts as missing.
                _webInspector.RuntimeEvaluate(OmniTesterScript.UserInteractionScripts);
                _webInspector.RuntimeEvaluate($"window.omniTesterScriptVersion = '{assemblyVersion}'");
                // The same check runs a second time so that a script which evaluated without
                // throwing but did not define the helper still counts as a failure.
                if (userInteractionScriptsNotLoaded())
                {
                    Logger.Warn($"Omni tester client could not load user interaction scripts at {_address}.");
                    throw new WebInspectorException($"Could not load user interaction scripts at {_address}.");
                }
                else
                {
                    Logger.Trace($"User interaction scripts loaded into browser at {_address}.");
                }
            }
        }

        /// <summary>
        /// Disconnect from the remote user interaction client.
        /// </summary>
        public void Disconnect()
        {
            _webInspector.Disconnect();
        }

        #region User Interaction Methods

        /// <summary>
        /// Gets the amount of elements matching the specified selector.
        /// </summary>
        /// <param name="elementSelector">A CSS selector for an element to get the count of.</param>
        /// <returns>The count of elements matching the specified selector.</returns>
        public int GetCount(string elementSelector)
        {
            // This call goes straight to the page's $ function instead of the helper object; the
            // selector is wrapped in double quotes, so a selector containing a double quote
            // changes the expression.
            var script = $"$(\"{elementSelector}\").length";

            LogMethodCall(script);

            return _webInspector.RuntimeEvaluate(script).GetValue<int>();
        }

        /// <summary>
        /// Clicks on an element matching the specified selector.
        /// </summary>
        /// <param name="elementSelector">A CSS selector for an element to click.</param>
        public void Click(string elementSelector)
        {
            // The selector is placed between single quotes without escaping, so it must not
            // contain a single quote; only GetLocation escapes quotes.
            var command = $"click('{elementSelector}')";

            ExecuteOmniTesterCommand(command);
        }

        /// <summary>
        /// Scrolls to the specified element, if it is not currently in view.
        /// </summary>
        /// <param name="elementSelector">A CSS selector for an element to scroll to.</param>
        public void ScrollTo(string elementSelector)
        {
            var command = $"scrollTo('{elementSelector}')";

            ExecuteOmniTesterCommand(command);
        }

        /// <summary>
        /// Gets an enumerable containing the ids of all the elements on the page.
        /// </summary>
        /// <returns>An enumerable of strings containing element IDs on the page.</returns>
        public IEnumerable<string> GetAllIdsOnPage()
        {
            var command = $"getAllIdsOnPage()";

            // GetArray is lazy, so elements are converted to strings when the caller enumerates
            // them, not at this call.
            var returnVal = ExecuteOmniTesterCommand(command).GetArray();

            return returnVal;
        }

        /// <summary>
        /// Gets ID's of the top-level child elements of the specified element
        /// </summary>
        /// <param name="elementSelector">A CSS selector for an element to retrieve the ID's of the child elements for.</param>
        /// <returns>An enumerable of strings containing element ID's.</returns>
        public IEnumerable<string> GetChildrenIds(string elementSelector)
        {
            var command = $"getChildrenIds('{elementSelector}')";

            var returnVal = ExecuteOmniTesterCommand(command).GetArray();

            return returnVal;
        }

        /// <summary>
        /// Gets ID's of all child element within an element.
        /// </summary>
        /// <param name="elementSelector">A CSS selector for an element to retrieve the ID's of all child elements for.</param>
        /// <returns>An enumerable of strings containing element ID's.</returns>
        public IEnumerable<string> GetDescendantIds(string elementSelector)
        {
            var command = $"getDescendantIds('{elementSelector}')";

            var returnVal = ExecuteOmniTesterCommand(command).GetArray();

            return returnVal;
        }

        /// <summary>
        /// Gets an element's ID, or ID's for all elements matching a class name.
        /// </summary>
        /// <param name="elementSelector">A CSS selector for an element to retrieve the ID's of.</param>
        /// <returns>An enumerable of strings containing element ID's.</returns>
        public IEnumerable<string> GetIds(string elementSelector)
        {
            var command = $"getIds('{elementSelector}')";

            var returnVal = ExecuteOmniTesterCommand(command).GetArray();

            return returnVal;
        }

        /// <summary>
        /// Sets the value of a slider
        /// </summary>
        /// <param name="elementSelector">A CSS selector for an element to retrieve the ID's.</param>
        /// <param name="value">The value to set for the slider.</param>
        public void SetSliderValue(string elementSelector, int value)
        {
            // The numeric value is passed to the script as a quoted string, not as a number.
            var command = string.Format("setSliderValue('{0}', '{1}')", elementSelector, value);

            ExecuteOmniTesterCommand(command);
        }

        /// <summary>
        /// Gets a property value from an element.
        /// </summary>
        /// <param name="elementSelector">A CSS selector for an element whose property is needed.</param>
        /// <param name="propertyName">The name of the property to get.</param>
        /// <returns>The property value.</returns>
        public string GetPropertyFromElement(string elementSelector, string propertyName)
        {
            // Runtime.evaluate($OmniTester.getPropertyFromElement("#element", "className")).result.value

            var command = $"getPropertyFromElement('{elementSelector}', '{propertyName}')";

            // GetValue calls ToString on the raw value, so a JSON null from the script throws
            // NullReferenceException here.
            var returnVal = ExecuteOmniTesterCommand(command).GetValue();

            return returnVal;
        }

        /// <summary>
        /// Gets a property value from an element.
        /// This method should only be used to retrieve primitive types like numbers and boolean.
        /// </summary>
        /// <typeparam name="T">The type of the property to retrieve.</typeparam>
        /// <param name="elementSelector">A CSS selector for an element whose property is needed.</param>
        /// <param name="propertyName">The name of the property to get the value of.</param>
        /// <returns>The property value.</returns>
        public T GetPropertyFromElement<T>(string elementSelector, string propertyName) where T : struct
        {
            var command = $"getPropertyFromElement('{elementSelector}', '{propertyName}')";

            // The value is converted with Convert.ChangeType under the invariant culture, so a
            // string such as "12.5" parses with a dot as the decimal point.
            var returnVal = ExecuteOmniTesterCommand(command).GetValue<T>();

            return returnVal;
        }

        /// <summary>
        /// Gets an attribute value from an element.
        /// </summary>
        /// <param name="elementSelector">A CSS selector for an element whose attribute is needed.</param>
        /// <param name="attributeName">The name of the attribute to get the value of.</param>
        /// <returns>The attribute value.</returns>
        public string GetAttributeFromElement(string elementSelector, string attributeName)
        {
            // Runtime.evaluate($OmniTester.getAttributeFromElement("#element", "className")).result.value

            var command = $"getAttributeFromElement('{elementSelector}', '{attributeName}')";

            var returnVal = ExecuteOmniTesterCommand(command).GetValue();

            return returnVal;
        }

        /// <summary>
        /// Gets an attribute value from an element.
        /// This method should only be used to retrieve primitive types like numbers and boolean.
        /// </summary>
        /// <typeparam name="T">The type of the property to retrieve.</typeparam>
        /// <param name="elementSelector">A CSS selector for an element whose attribute is needed.</param>
        /// <param name="attributeName">The name of the attribute to get the value of.</param>
        /// <returns>The attribute value.</returns>
        public T GetAttributeFromElement<T>(string elementSelector, string attributeName) where T : struct
        {
            var command = $"getAttributeFromElement('{elementSelector}', '{attributeName}')";

            var returnVal = ExecuteOmniTesterCommand(command).GetValue<T>();

            return returnVal;
        }

        /// <summary>
        /// Gets a CSS style property value from an element.
        /// </summary>
        /// <param name="elementSelector">A CSS selector for an element whose style is needed.</param>
        /// <param name="stylePropertyName">The name of the style property to get the value of.</param>
        /// <returns>The style property value.</returns>
        public string GetCssFromElement(string elementSelector, string stylePropertyName)
        {
            // getCssFromElement("#keys button.selected", "background-color")
            var command = $"getCssFromElement('{elementSelector}', '{stylePropertyName}')";

            var returnVal = ExecuteOmniTesterCommand(command).GetValue();

            return returnVal;
        }

        /// <summary>
        /// Gets a CSS style property value from an element.
        /// This method should only be used to retrieve primitive types like numbers and boolean.
        /// </summary>
        /// <typeparam name="T">The type of the style property to retrieve.</typeparam>
        /// <param name="elementSelector">A CSS selector for an element whose style is needed.</param>
        /// <param name="stylePropertyName">The name of the style property to get the value of.</param>
        /// <returns>The style property value.</returns>
        public T GetCssFromElement<T>(string elementSelector, string stylePropertyName) where T : struct
        {
            var command = $"getCssFromElement('{elementSelector}', '{stylePropertyName}')";

            var returnVal = ExecuteOmniTesterCommand(command).GetValue<T>();

            return returnVal;
        }

        /// <summary>
        /// Gets the DId for an element, given its string ID.
        /// </summary>
        /// <param name="id">The string ID to get the DId for.</param>
        /// <returns>The DId.</returns>
        public string GetStringFromStringId(string id)
        {
            var command = $"getStringFromStringId('{id}')";

            var returnVal = ExecuteOmniTesterCommand(command).GetValue();

            return returnVal;
        }

        /// <summary>
        /// Gets the ID of the element that is currently active.
        /// </summary>
        /// <returns>The ID of the element that is currently active.</returns>
        public string GetActiveElementId()
        {
            var command = "getActiveElementId()";

            var returnVal = ExecuteOmniTesterCommand(command).GetValue();

            return returnVal;
        }

        /// <summary>
        /// Checks if the element matching the elementSelector exist on the current panel.  Displayed or not.
        /// </summary>
        /// <param name="elementSelector"></param>
        /// <returns>True if the element exist in the dom.</returns>
        public bool Exists(string elementSelector)
        {
            // Runtime.evaluate($OmniTester.exists("#elementSelector")).result.value

            var command = $"exists('{elementSelector}')";

            // GetValue<bool> already returns bool, so the cast has no effect.
            var returnVal = (bool)ExecuteOmniTesterCommand(command).GetValue<bool>();

            return returnVal;
        }

        /// <summary>
        /// Checks if an element is currently visible.
        /// </summary>
        /// <param name="elementSelector">A CSS selector for an element to check the visibility of.</param>
        /// <returns>True, if the element is visible. False, otherwise.</returns>
        public bool IsVisible(string elementSelector)
        {
            // Runtime.evaluate($OmniTester.isVisible("#elementSelector")).result.value

            var command = $"isVisible('{elementSelector}')";

            var returnVal = (bool)ExecuteOmniTesterCommand(command).GetValue<bool>();

            return returnVal;
        }

        /// <summary>
        /// Checks if an element is completely visible in the current viewing area of
        /// the web page.
        /// </summary>
        /// <param name="elementSelector">A CSS selector for an element to check the visibility of.</param>
        /// <returns>True, if the element is completely visible. False, otherwise.</returns>
        public bool IsCompletelyVisible(string elementSelector)
        {
            var command = $"isElementCompletelyVisible('{elementSelector}')";

            var returnVal = (bool)ExecuteOmniTesterCommand(command).GetValue<bool>();

            return returnVal;
        }

        /// <summary>
        /// Checks if an element is active (i.e. not greyed out).
        /// </summary>
        /// <param name="elementSelector">A CSS selector for an element to check the state of.</param>
        /// <returns>True, if the element is active. False, otherwise.</returns>
        public bool IsActive(string elementSelector)
        {
            var command = $"isElementActive('{elementSelector}')";

            var returnVal = (bool)ExecuteOmniTesterCommand(command).GetValue<bool>();

            return returnVal;
        }

        /// <summary>
        /// Checks if an element is disabled (i.e. greyed out).
        /// </summary>
        /// <param name="elementSelector">A CSS selector for an element to check the state of.</param>
        /// <returns>True, if the element is disabled. False, otherwise.</returns>
        public bool IsDisabled(string elementSelector)
        {
            var command = $"isElementDisabled('{elementSelector}')";

            var returnVal = (bool)ExecuteOmniTesterCommand(command).GetValue<bool>();

            return returnVal;
        }

        /// <summary>
        /// Gets the position of an element, based on its CSS Selector.
        /// </summary>
        /// <param name="elementSelector">A CSS selector for the element.'</param>
        /// <returns>Position of the element.</returns>
        public ElementPosition GetLocation(string elementSelector)
        {
            // Need to escape single quotes in the CSS string to get successful omni escape
            if (!string.IsNullOrEmpty(elementSelector))
                elementSelector = elementSelector.Replace("'", "\\'");
            // With single quotes escaped, a selector like a[title='x'] reaches the script as
            // a[title=\'x\'] and stays inside the quoted literal.
            var command = $"getLocation('{elementSelector}')";
            // The script must return an object carrying every position key, or constructing
            // ElementPosition throws.
            var pos = new ElementPosition(ExecuteOmniTesterCommand(command));

            return pos;
        }

        /// <summary>
        /// Enters the given text with the virtual keyboard.
        /// </summary>
        /// <param name="text">The text that needs to be entered.</param>
        /// <param name="continueOnError">A value indicating whether to continue typing on error.</param>
        public void TypeOnVirtualKeyboard(string text, bool continueOnError)
        {
            var continueOnErrorString = continueOnError ? "true" : "false";
            // The text goes inside single quotes with backslashes and single quotes escaped, while
            // the flag is sent as a bare JavaScript boolean literal.
            var escapedText = text?.Replace("\\", "\\\\").Replace("'", "\\'");
            var command = "typeOnVirtualKeyboard('" + escapedText + "', " + continueOnErrorString + ")";

            ExecuteOmniTesterCommand(command);
        }

        /// <summary>
        /// Enters the given text with the numeric keypad.
        /// </summary>
        /// <param name="text">The text that needs to be entered.</param>
        public void TypeOnNumericKeypad(string text)
        {
            var command = $"typeOnNumericKeypad('{text}')";

            ExecuteOmniTesterCommand(command);
        }

        /// <summary>
        /// Checks if anything is being typed currently
        /// </summary>
        /// <returns>a integer value</returns>
        public int IsTyping()
        {
            var command = "isTyping()";

            // The result is an integer count, not a boolean, despite the method name.
            var returnVal = ExecuteOmniTesterCommand(command).GetValue<int>();

            return returnVal;
        }

        #endregion

        #region Helper Methods

        private WebInspectorResponse ExecuteOmniTesterCommand(string command)
        {
            LogMethodCall(command);

            // Every command is qualified with the $OmniTester global, which Connect installs;
            // calling this before Connect, or after the page reloads, makes the script throw.
            var response = _webInspector.RuntimeEvaluate($"$OmniTester.{command}");

            return response;
        }

        private void LogMethodCall(string command)
        {
            Logger.Trace($"OmniTester call to {_address}: {command}");
        }

        #endregion

        public void Dispose()
        {
            // Dispose only closes the socket; this object has no other state to release.
            _webInspector.Dispose();
        }
    }
}
