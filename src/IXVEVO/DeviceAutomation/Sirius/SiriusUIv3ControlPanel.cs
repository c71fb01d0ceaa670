using System;
using System.Drawing;

namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Represents a Sirius v3 UI control panel.
    /// </summary>
    public sealed class SiriusUIv3ControlPanel
    {
        private readonly SiriusControlPanelService _controlPanelService;
        private readonly SiriusUIConfigurationService _uiConfigService;
        /// <summary>
        /// Only overloads that pass this value explicitly use it; the others take the service's own
        /// timeout.
        /// </summary>
        private TimeSpan _defaultWaitTime = TimeSpan.FromSeconds(30);

        /// <summary>
        /// Gets or sets the amount of time to wait by default for waiting methods. Defaults to 30 seconds.
        /// </summary>
        public TimeSpan DefaultWaitTime
        {
            get => _defaultWaitTime;
            set
            {
                // Zero and negative values are rejected, so the default stays positive.
                if (value <= TimeSpan.Zero)
                {
                    throw new ArgumentOutOfRangeException(nameof(value), value, "Wait time must be greater than zero.");
                }
                _defaultWaitTime = value;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusUIv3ControlPanel"/> class.
        /// </summary>
        /// <param name="address">The address of the device.</param>
        /// <param name="adminPassword">The administrator password for the device.</param>
        internal SiriusUIv3ControlPanel(DeviceNetworkAddress address, string adminPassword)
        {
            if (address == null)
            {
                throw new ArgumentNullException(nameof(address));
            }
            // Both services get the same address and password but create their REST clients
            // separately.
            _controlPanelService = new SiriusControlPanelService(address, adminPassword);
            _uiConfigService = new SiriusUIConfigurationService(address, adminPassword);
        }

        /// <summary>
        /// Returns information about the vintage of the connected device.
        /// </summary>
        /// <returns>Information about the device vintage.</returns>
        public SiriusVintageInfo GetVintageInfo()
        {
            // The UI configuration service falls back to SiriusVintage.Sirius when the REST API
            // cannot be reached, so this call does not fail on older devices.
            var uiConfigVintage = _uiConfigService.GetVintage();
            // The vintage and the screen info version come from two separate requests, so they are
            // read at slightly different moments.
            var screenInfoVersion = _controlPanelService.GetScreenInfoVersion();
            var vintageInfo = new SiriusVintageInfo(uiConfigVintage, screenInfoVersion);
            return vintageInfo;
        }

        /// <summary>
        /// Gets the screen info for the device.
        /// </summary>
        /// <returns>The screen info for the device.</returns>
        public ScreenInfo GetScreenInfo()
        {
            var screenInfo = _controlPanelService.GetScreenInfo();
            return screenInfo;
        }

        /// <summary>
        /// Gets the uiv2 screen id for the device.
        /// </summary>
        /// <returns>The uiv2 screen id for the device.</returns>
        [Obsolete("This method is obsolete.  Call GetScreenInfo() and use the ScreenIds property instead.")]
        public string ActiveScreenId()
        {
            // This still works but is marked obsolete; GetScreenInfo().ScreenIds is the
            // replacement.
            var screenId = _controlPanelService.ActiveScreenId();
            return screenId;
        }

        /// <summary>
        /// Gets the uiv2 screen label for the device.
        /// </summary>
        /// <returns>The uiv2 screen label for the device.</returns>
        [Obsolete("This method is obsolete.  Call GetScreenInfo() and use the ScreenLabels property instead.")]
        public string ActiveScreenLabel()
        {
            var screenLabel = _controlPanelService.ActiveScreenLabel();
            return screenLabel;
        }

        /// <summary>
        /// Presses the widget with the specified id.
        /// </summary>
        /// <param name="widgetId">The id of the widget to press.</param>
        public void Press(string widgetId)
        {
            _controlPanelService.Press(widgetId);
        }

        /// <summary>
        /// Presses the widget with the containing text. Case insensitive, uses "Contains".
        /// </summary>
        /// <param name="widgetValue">The value of the widget to press.</param>
        public void PressByValue(string widgetValue)
        {
            _controlPanelService.PressByValue(widgetValue);
        }

        /// <summary>
        /// Presses the widget with the specified value using specified match criteria.
        /// </summary>
        /// <param name="widgetValue">The widget value to press.</param>
        /// <param name="match">The StringMatch type to match against.</param>
        public void PressByValue(string widgetValue, StringMatch match)
        {
            _controlPanelService.PressByValue(widgetValue, match);
        }

        /// <summary>
        /// Presses the passed widget.
        /// </summary>
        /// <param name="widget">The widget to press.</param>
        public void Press(Widget widget)
        {
            _controlPanelService.Press(widget);
        }

        /// <summary>
        /// Presses the specified <see cref="SiriusSoftKey"/>.
        /// </summary>
        /// <param name="key">The key to press.</param>
        public void PressKey(SiriusSoftKey key)
        {
            _controlPanelService.PressKey(key);
        }

        /// <summary>
        /// Presses the specified screen coordinates.
        /// </summary>
        /// <param name="x">The x coordinate to press.</param>
        /// <param name="y">The y coordinate to press.</param>
        public void PressScreen(int x, int y)
        {
            // This builds a Coordinate from x and y and then takes the same path as the Coordinate
            // overload.
            _controlPanelService.PressScreen(new Coordinate(x, y));
        }

        /// <summary>
        /// Presses the specified screen coordinates.
        /// </summary>
        /// <param name="coordinate">The coordinate to press.</param>
        public void PressScreen(Coordinate coordinate)
        {
            _controlPanelService.PressScreen(coordinate);
        }

        /// <summary>
        /// Sets the value of the widget with the specified Id.
        /// </summary>
        /// <param name="widgetId">The Id of the widget.</param>
        /// <param name="value">The value to set on the widget.</param>
        public void SetValue(string widgetId, string value)
        {
            _controlPanelService.SetValue(widgetId, value);
        }

        /// <summary>
        /// Scrolls to the widget with the specified id.
        /// </summary>
        /// <param name="scrollWidgetId">The scroll container to scroll.</param>
        /// <param name="widgetId">The widget to scroll to.</param>
        /// <returns>The widget that was scrolled to.</returns>
        public Widget ScrollToItem(string scrollWidgetId, string widgetId)
        {
            var widget = _controlPanelService.ScrollToItem(scrollWidgetId, widgetId);
            return widget;
        }

        /// <summary>
        /// Scrolls to the widget with the specified value.
        /// </summary>
        /// <param name="scrollWidgetId">The id of the widget to scroll within.</param>
        /// <param name="widgetValue">The value of the widget to scroll to.</param>
        /// <returns>The widget found by value.</returns>
        public Widget ScrollToItemByValue(string scrollWidgetId, string widgetValue)
        {
            var widget = _controlPanelService.ScrollToItemByValue(scrollWidgetId, widgetValue);
            return widget;
        }

        /// <summary>
        /// Scrolls to the widget with the specified value using the specified match criteria.
        /// </summary>
        /// <param name="scrollWidgetId">The id of the widget to scroll within.</param>
        /// <param name="widgetValue">The value of the widget to scroll to.</param>
        /// <param name="match">The StringMatch type to match against.</param>
        /// <returns>The widget found by value.</returns>
        public Widget ScrollToItemByValue(string scrollWidgetId, string widgetValue, StringMatch match)
        {
            var widget = _controlPanelService.ScrollToItemByValue(scrollWidgetId, widgetValue, match);
            return widget;
        }

        /// <summary>
        /// Scrolls to and presses the specified widget.
        /// </summary>
        /// <param name="scrollWidgetId">The id of the widget to scroll within.</param>
        /// <param name="widgetId">The id of the widget to press.</param>
        public void ScrollPress(string scrollWidgetId, string widgetId)
        {
            _controlPanelService.ScrollPress(scrollWidgetId, widgetId);
        }

        /// <summary>
        /// Scrolls to and presses the widget with the specified value.
        /// </summary>
        /// <param name="scrollWidgetId">The id of the widget to scroll within.</param>
        /// <param name="widgetValue">The value of the widget to scroll to.</param>
        public void ScrollPressByValue(string scrollWidgetId, string widgetValue)
        {
            _controlPanelService.ScrollPressByValue(scrollWidgetId, widgetValue);
        }

        /// <summary>
        /// Scrolls to and presses the widget with the specified value using the specified match criteria.
        /// </summary>
        /// <param name="scrollWidgetId">The id of the widget to scroll within.</param>
        /// <param name="widgetValue">The value of the widget to scroll to.</param>
        /// <param name="match">The StringMatch type to match against.</param>
        public void ScrollPressByValue(string scrollWidgetId, string widgetValue, StringMatch match)
        {
            _controlPanelService.ScrollPressByValue(scrollWidgetId, widgetValue, match);
        }

        /// <summary>
        /// Does a drag action in the uiv2 device
        /// </summary>
        /// <param name="action">Indicating the type of the action</param>
        /// <param name="widgetId">Indicating the starting point of the drag action</param>
        public void PerformAction(WidgetAction action, string widgetId)
        {
            _controlPanelService.PerformAction(action, widgetId);
        }

        /// <summary>
        /// Waits the for widget with the given id to be present.
        /// </summary>
        /// <param name="widgetId">The id of the widget to wait for.</param>
        public Widget WaitForWidget(string widgetId)
        {
            // No wait time is passed, so the service's own timeout applies rather than
            // DefaultWaitTime.
            var widget = _controlPanelService.WaitForWidget(widgetId);
            return widget;
        }

        /// <summary>
        /// Waits the for widget with the given id to be present.
        /// </summary>
        /// <param name="widgetId">The id of the widget to wait for.</param>
        /// <param name="waitTime">The time to wait for the widget.</param>
        public Widget WaitForWidget(string widgetId, TimeSpan waitTime)
        {
            var widget = _controlPanelService.WaitForWidget(widgetId, waitTime);
            return widget;
        }

        /// <summary>
        /// Waits for the widget with the given value to be present.
        /// Default match type is Contains, case insensitive.
        /// </summary>
        /// <param name="widgetValue">The value of the widget to wait for.</param>
        public Widget WaitForWidgetByValue(string widgetValue)
        {
            // Unlike the v2 panel, this overload does not pass DefaultWaitTime, so the service's
            // own timeout applies.
            var widget = _controlPanelService.WaitForWidgetByValue(widgetValue);
            return widget;
        }

        /// <summary>
        /// Waits for the widget with the given value to be present.
        /// </summary>
        /// <param name="widgetValue">The value of the widget to wait for.</param>
        /// <param name="waitTime">The time to wait for the widget.</param>
        public Widget WaitForWidgetByValue(string widgetValue, TimeSpan waitTime)
        {
            var widget = _controlPanelService.WaitForWidgetByValue(widgetValue, waitTime);
            return widget;
        }

        /// <summary>
        /// Waits for the widget with the given value to be present.
        /// </summary>
        /// <param name="widgetValue">The value of the widget to wait for.</param>
        /// <param name="match">The StringMatch type to match against.</param>
        public Widget WaitForWidgetByValue(string widgetValue, StringMatch match)
        {
            // The match type is forwarded together with DefaultWaitTime.
            var widget = _controlPanelService.WaitForWidgetByValue(widgetValue, match, DefaultWaitTime);
            return widget;
        }

        /// <summary>
        /// Waits for the widget with the given value to be present.
        /// </summary>
        /// <param name="widgetValue">The value of the widget to wait for.</param>
        /// <param name="match">The StringMatch type to match against.</param>
        /// <param name="waitTime">The time to wait for the widget.</param>
        public Widget WaitForWidgetByValue(string widgetValue, StringMatch match, TimeSpan waitTime)
        {
            var widget = _controlPanelService.WaitForWidgetByValue(widgetValue, match, waitTime);
            return widget;
        }

        /// <summary>
        /// Waits for the device to have the specified active screen id. Default match type is contains, case sensitive.
        /// </summary>
        /// <param name="identifier">The screen id to wait for. Default match type is contains, case sensitive.</param>
        [Obsolete("This method is obsolete.  Use WaitForScreenId(String, StringMatch) instead.")]
        public bool WaitForActiveScreenId(string identifier)
        {
            // The result is a bool, so a timeout gives false instead of an exception.
            var matchFound = _controlPanelService.WaitForActiveScreenId(identifier, DefaultWaitTime);
            return matchFound;
        }

        /// <summary>
        /// Waits for the device to have the specified active screen id.
        /// </summary>
        /// <param name="identifier">The screen id to wait for.</param>
        /// <param name="waitTime">The time to wait for the match.</param>
        [Obsolete("This method is obsolete.  Use WaitForScreenId(String, StringMatch, TimeSpan) instead.")]
        public bool WaitForActiveScreenId(string identifier, TimeSpan waitTime)
        {
            var matchFound = _controlPanelService.WaitForActiveScreenId(identifier, waitTime);
            return matchFound;
        }

        /// <summary>
        /// Waits for the device to have the specified active screen label. Default match type is contains, case sensitive.
        /// </summary>
        /// <param name="label">The screen label to wait for.</param>
        /// <returns></returns>
        [Obsolete("This method is obsolete.  Use WaitForScreenLabel(String, StringMatch) instead.")]
        public bool WaitForActiveScreenLabel(string label)
        {
            var matchFound = _controlPanelService.WaitForActiveScreenLabel(label, DefaultWaitTime);
            return matchFound;
        }

        /// <summary>
        /// Waits for the device to have the specified active screen label.
        /// </summary>
        /// <param name="label">The screen label to wait for.</param>
        /// <param name="waitTime">The time to wait for the match.</param>
        [Obsolete("This method is obsolete.  Use WaitForScreenLabel(String, StringMatch, TimeSpan) instead.")]
        public bool WaitForActiveScreenLabel(string label, TimeSpan waitTime)
        {
            var matchFound = _controlPanelService.WaitForActiveScreenLabel(label, waitTime);
            return matchFound;
        }

        /// <summary>
        /// Waits for the device to have the specified screen id. Default match type is contains, case insensitive.
        /// </summary>
        /// <param name="screenId">The screen id to wait for.</param>
        /// <returns></returns>
        public bool WaitForScreenId(string screenId)
        {
            // This leaves both the match type and the timeout to the service.
            var matchFound = _controlPanelService.WaitForScreenId(screenId);
            return matchFound;
        }

        /// <summary>
        /// Waits for the device to have the specified screen id.
        /// </summary>
        /// <param name="screenId">The screen id to wait for.</param>
        /// <param name="waitTime">The time to wait for the match.</param>
        /// <returns></returns>
        public bool WaitForScreenId(string screenId, TimeSpan waitTime)
        {
            var matchFound = _controlPanelService.WaitForScreenId(screenId, waitTime);
            return matchFound;
        }

        /// <summary>
        /// Waits for the device to have the specified screen id.
        /// </summary>
        /// <param name="screenId">The screen id to wait for.</param>
        /// <param name="match">The StringMatch type to match against.</param>
        /// <returns></returns>
        public bool WaitForScreenId(string screenId, StringMatch match)
        {
            // DefaultWaitTime is passed explicitly, so a change to that property applies here.
            var matchFound = _controlPanelService.WaitForScreenId(screenId, match, DefaultWaitTime);
            return matchFound;
        }

        /// <summary>
        /// Waits for the device to have the specified screen id.
        /// </summary>
        /// <param name="screenId">The screen id to wait for.</param>
        /// <param name="match">The StringMatch type to match against.</param>
        /// <param name="waitTime">The time to wait for the match.</param>
        /// <returns></returns>
        public bool WaitForScreenId(string screenId, StringMatch match, TimeSpan waitTime)
        {
            var matchFound = _controlPanelService.WaitForScreenId(screenId, match, waitTime);
            return matchFound;
        }

        /// <summary>
        /// Waits for the device to have the specified screen label. Default match type is contains, case insensitive.
        /// </summary>
        /// <param name="screenLabel">The screen label to wait for.</param>
        /// <returns></returns>
        public bool WaitForScreenLabel(string screenLabel)
        {
            var matchFound = _controlPanelService.WaitForScreenLabel(screenLabel);
            return matchFound;
        }

        /// <summary>
        /// Waits for the device to have the specified screen label.
        /// </summary>
        /// <param name="screenLabel">The screen label to wait for.</param>
        /// <param name="waitTime">The time to wait for the match.</param>
        /// <returns></returns>
        public bool WaitForScreenLabel(string screenLabel, TimeSpan waitTime)
        {
            var matchFound = _controlPanelService.WaitForScreenLabel(screenLabel, waitTime);
            return matchFound;
        }

        /// <summary>
        /// Waits for the device to have the specified screen label.
        /// </summary>
        /// <param name="screenLabel">The screen label to wait for.</param>
        /// <param name="match">The StringMatch type to match against.</param>
        /// <returns></returns>
        public bool WaitForScreenLabel(string screenLabel, StringMatch match)
        {
            // No timeout is passed, so the service's own timeout applies rather than
            // DefaultWaitTime.
            var matchFound = _controlPanelService.WaitForScreenLabel(screenLabel, match);
            return matchFound;
        }

        /// <summary>
        /// Waits for the device to have the specified screen label.
        /// </summary>
        /// <param name="screenLabel">The screen label to wait for.</param>
        /// <param name="match">The StringMatch type to match against.</param>
        /// <param name="waitTime">The time to wait for the match.</param>
        /// <returns></returns>
        public bool WaitForScreenLabel(string screenLabel, StringMatch match, TimeSpan waitTime)
        {
            var matchFound = _controlPanelService.WaitForScreenLabel(screenLabel, match, waitTime);
            return matchFound;
        }

        /// <summary>
        /// Gets a bitmap image of the UI V2 Control Panel.
        /// </summary>
        /// <returns>A Bitmap Image that represents what is being displayed on the UI V2 Control Panel.</returns>
        public Image ScreenCapture()
        {
            // The caller owns the returned Image and should dispose it.
            var screenImage = _controlPanelService.ScreenCapture();
            return screenImage;
        }
    }
}
