/*
 * Exposes a device's touch control panel to automation code by forwarding every call to one of two
 * services. An SNMP-based control panel service handles screens, widgets, presses, typing, waits
 * and screenshots. A browser service built from the network address and admin password runs
 * JavaScript. Apart from the two services, the panel's only state is DefaultWaitTime, which the
 * wait overloads without an explicit time read at each call, so changing it affects every later
 * wait.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

namespace IXVEVO.DeviceAutomation.Oz
{
    public sealed class OzWindjammerControlPanel : IJavaScriptExecutor
    {
        /// <summary>
        /// Starting wait for screen and widget waits; DefaultWaitTime replaces it.
        /// </summary>
        private TimeSpan _defaultWaitTime = TimeSpan.FromSeconds(30);

        private readonly OzControlPanelService _controlPanelService;
        private readonly OzBrowserService _browserService;

        /// <summary>
        /// Only strictly positive spans are accepted; TimeSpan.Zero or any negative value throws
        /// and leaves the previous wait time in place.
        /// </summary>
        public TimeSpan DefaultWaitTime 
        {
            get { return _defaultWaitTime; }
            set 
            {
                if (value <= TimeSpan.Zero)
                {
                    throw new ArgumentOutOfRangeException("value", value, "Wait time must be greater than zero.");
                }       
                _defaultWaitTime = value;
            }
        }

        /// <summary>
        /// Address and snmp are checked here, but adminPassword goes to the browser service as
        /// given, including null when the device was built without one.
        /// </summary>
        internal OzWindjammerControlPanel(DeviceNetworkAddress address, Snmp snmp, string adminPassword)
        {
            if (address == null)
            {
                throw new ArgumentNullException("address");
            }
            if (snmp == null)
            {
                throw new ArgumentNullException("snmp");
            }
            // Each service is created once and kept for the panel's lifetime, so every call goes
            // through the same two service instances.
            _controlPanelService = new OzControlPanelService(snmp);
            _browserService = new OzBrowserService(address, adminPassword);
        }

        /// <summary>
        /// Returns the id of the screen currently shown, as the control panel service reports it.
        /// </summary>
        public int ActiveScreenId()
        {
            int screenId = _controlPanelService.ActiveScreenId();
            return screenId;
        }

        public int GetWidgetCount()
        {
            int widgetCount = _controlPanelService.GetWidgetCount();
            return widgetCount;
        }

        /// <summary>
        /// The panel keeps no widget cache; each call asks the service again.
        /// </summary>
        public WidgetCollection GetWidgets() 
        {
            WidgetCollection widgets = _controlPanelService.GetWidgets();
            return widgets;
        }
        /// <summary>
        /// Press(5) binds to this overload rather than the params one, because C# prefers the
        /// non-expanded form.
        /// </summary>
        public void Press(int id)
        {
            _controlPanelService.Press(id);
        }

        /// <summary>
        /// Takes several ids in one call, e.g. Press(3, 7, 12); the service decides how the presses
        /// are carried out.
        /// </summary>
        public void Press(params int[] ids)
        {
            _controlPanelService.Press(ids);
        }

        public void Press(string text)
        {
            _controlPanelService.Press(text);
        }

        public void Press(string text, StringMatch match)
        {
            _controlPanelService.Press(text, match);
        }

        /// <summary>
        /// Two plain strings always bind here as property name then value; to match widget text
        /// with a mode, use the overload that takes a StringMatch.
        /// </summary>
        public void Press(string propertyName, string propertyValue)
        {
            _controlPanelService.Press(propertyName, propertyValue);
        }

        public void Press(string propertyName, string propertyValue, StringMatch match)
        {
            _controlPanelService.Press(propertyName, propertyValue, match);
        }

        public void Press(Widget widget)
        {
            _controlPanelService.Press(widget);
        }

        public void PressKey(OzHardKey key)
        {
            _controlPanelService.PressKey(key);
        }

        /// <summary>
        /// Packs x and y into a Coordinate, so PressScreen(100, 40) is the same as PressScreen(new
        /// Coordinate(100, 40)).
        /// </summary>
        public void PressScreen(int x, int y)
        {
            _controlPanelService.PressScreen(new Coordinate(x, y));
        }

        public void PressScreen(Coordinate coordinate)
        {
            _controlPanelService.PressScreen(coordinate);
        }

        public void TypeOnVirtualKeyboard(string text)
        {
            _controlPanelService.TypeOnVirtualKeyboard(text);
        }

        public void TypeOnNumericKeypad(string text)
        {
            _controlPanelService.TypeOnNumericKeypad(text);
        }

        /// <summary>
        /// Passes the property pair to the service's scrolling search and returns the widget it
        /// yields.
        /// </summary>
        public Widget ScrollToItem(string propertyName, string propertyValue)
        {
            Widget foundWidget = _controlPanelService.ScrollToItem(propertyName, propertyValue);
            return foundWidget;
        }
        
        /// <summary>
        /// DefaultWaitTime is read when this runs, so with the default the service is given 30
        /// seconds; its bool result is passed back unchanged.
        /// </summary>
        public bool WaitForScreen(int screenId)
        {
            bool waitSucceeded = _controlPanelService.WaitForScreen(screenId, DefaultWaitTime);
            return waitSucceeded;
        }

        public bool WaitForScreen(int screenId, TimeSpan waitTime)
        {
            bool waitSucceeded = _controlPanelService.WaitForScreen(screenId, waitTime);
            return waitSucceeded;
        }

        /// <summary>
        /// Every WaitForWidget overload without a TimeSpan substitutes DefaultWaitTime and
        /// otherwise forwards its criteria unchanged; the widget returned is whatever the service
        /// yields.
        /// </summary>
        public Widget WaitForWidget(int id)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(id, DefaultWaitTime);
            return foundWidget;
        }

        public Widget WaitForWidget(int id, TimeSpan waitTime)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(id, waitTime);
            return foundWidget;
        }

        /// <summary>
        /// Accepts several candidate ids, e.g. new[] { 4, 9 }; the service decides which one counts
        /// as found.
        /// </summary>
        public Widget WaitForWidget(IEnumerable<int> ids)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(ids, DefaultWaitTime);
            return foundWidget;
        }

        public Widget WaitForWidget(IEnumerable<int> ids, TimeSpan waitTime)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(ids, waitTime);
            return foundWidget;
        }

        public Widget WaitForWidget(string text)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(text, DefaultWaitTime);
            return foundWidget;
        }

        public Widget WaitForWidget(string text, TimeSpan waitTime)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(text, waitTime);
            return foundWidget;
        }

        public Widget WaitForWidget(string text, StringMatch match)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(text, match, DefaultWaitTime);
            return foundWidget;
        }

        public Widget WaitForWidget(string text, StringMatch match, TimeSpan waitTime)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(text, match, waitTime);
            return foundWidget;
        }

        /// <summary>
        /// As with Press, two strings here are a property name and value; text matching needs the
        /// StringMatch overloads above.
        /// </summary>
        public Widget WaitForWidget(string propertyName, string propertyValue)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(propertyName, propertyValue, DefaultWaitTime);
            return foundWidget;
        }

        public Widget WaitForWidget(string propertyName, string propertyValue, TimeSpan waitTime)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(propertyName, propertyValue, waitTime);
            return foundWidget;
        }

        public Widget WaitForWidget(string propertyName, string propertyValue, StringMatch match)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(propertyName, propertyValue, match, DefaultWaitTime);
            return foundWidget;
        }

        public Widget WaitForWidget(string propertyName, string propertyValue, StringMatch match, TimeSpan waitTime)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(propertyName, propertyValue, match, waitTime);
            return foundWidget;
        }

        /// <summary>
        /// Puts a widget type filter in front of the text criteria.
        /// </summary>
        public Widget WaitForWidget(WidgetType type, string text)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(type, text, DefaultWaitTime);
            return foundWidget;
        }

        public Widget WaitForWidget(WidgetType type, string text, TimeSpan waitTime)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(type, text, waitTime);
            return foundWidget;
        }

        public Widget WaitForWidget(WidgetType type, string text, StringMatch match)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(type, text, match, DefaultWaitTime);
            return foundWidget;
        }

        public Widget WaitForWidget(WidgetType type, string text, StringMatch match, TimeSpan waitTime)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(type, text, match, waitTime);
            return foundWidget;
        }

        public Widget WaitForWidget(WidgetType type, string propertyName, string propertyValue)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(type, propertyName, propertyValue, DefaultWaitTime);
            return foundWidget;
        }

        public Widget WaitForWidget(WidgetType type, string propertyName, string propertyValue, TimeSpan waitTime)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(type, propertyName, propertyValue, waitTime);
            return foundWidget;
        }

        public Widget WaitForWidget(WidgetType type, string propertyName, string propertyValue, StringMatch match)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(type, propertyName, propertyValue, match, DefaultWaitTime);
            return foundWidget;
        }

        public Widget WaitForWidget(WidgetType type, string propertyName, string propertyValue, StringMatch match, TimeSpan waitTime)
        {
            Widget foundWidget = _controlPanelService.WaitForWidget(type, propertyName, propertyValue, match, waitTime);
            return foundWidget;
        }

        public Image ScreenCapture()
        {
            Image screenCapture = _controlPanelService.ScreenCapture();
            return screenCapture;
        }

        /// <summary>
        /// Implements the interface by passing a null ui context id, which leaves the choice of
        /// context to the browser service.
        /// </summary>
        public string ExecuteJavaScript(string script)
        {
            string javaScriptResult = _browserService.ExecuteJavaScript(null, script);
            return javaScriptResult;
        }
        
        /// <summary>
        /// ExecuteJavaScript(a, b) with two strings binds here, so the first is taken as the ui
        /// context id and the second as the script.
        /// </summary>
        public string ExecuteJavaScript(string uiContextId, string script)
        {
            string javaScriptResult = _browserService.ExecuteJavaScript(uiContextId, script);
            return javaScriptResult;
        }

        /// <summary>
        /// The idle wait is separate from DefaultWaitTime and is passed straight through.
        /// </summary>
        public string ExecuteJavaScript(string script, TimeSpan browserIdleWaitTime)
        {
            string javaScriptResult = _browserService.ExecuteJavaScript(null, script, browserIdleWaitTime);
            return javaScriptResult;
        }

        public string ExecuteJavaScript(string uiContextId, string script, TimeSpan browserIdleWaitTime)
        {
            string javaScriptResult = _browserService.ExecuteJavaScript(uiContextId, script, browserIdleWaitTime);
            return javaScriptResult;
        }
    }
}
