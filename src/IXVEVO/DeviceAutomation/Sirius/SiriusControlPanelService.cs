using System;
using System.Drawing;
using System.Linq;

using IXVEVO.DeviceAutomation.Sirius.Rest;

namespace IXVEVO.DeviceAutomation.Sirius
{
	/// <summary>
	/// Provides an interface to the Sirius device control panel
	/// </summary>
	internal sealed partial class SiriusControlPanelService
	{
		/// <summary>
		/// Device address and admin password
		/// </summary>
		private readonly string _address;
		private readonly string _adminPassword;

		/// <summary>
		/// Sirius REST client
		/// </summary>
        private readonly Lazy<SiriusTestClient> _testClient;
        /// <summary>
        /// Null means the device has not been probed yet. The version is probed on the first
        /// GetScreenInfo call and then kept for the life of this instance.
        /// </summary>
        private ScreenInfoVersion? _screenInfoVersion = null;

		/// <summary>
		/// Initializes a new instance of the <see cref="SiriusControlPanelService" /> class.
		/// </summary>
		/// <param name="address">The device IP address.</param>
		/// <param name="adminPassword">The device admin password.</param>
		public SiriusControlPanelService(DeviceNetworkAddress address, string adminPassword)
		{
			// Only the string form of the address is kept; a null address throws here.
			// adminPassword may be null.
			_address = address?.StringAddress ?? throw new ArgumentNullException(nameof(address));
			_adminPassword = adminPassword;

            // The REST client is not built during construction; it is created on first use and
            // then reused.
            _testClient = new Lazy<SiriusTestClient>(CreateSiriusTestClient);

            NetworkConfiguration.ConfigureCertificateAcceptance();
        }

        private SiriusTestClient CreateSiriusTestClient()
        {
            var client = new SiriusTestClient(_address, _adminPassword);
            return client;
        }

        /// <summary>
        /// Gets screen information.
        /// </summary>
        /// <returns>The <see cref="ScreenInfo"/> for the current screen.</returns>
        public ScreenInfo GetScreenInfo()
		{
            // The manifest is fetched only once. Later calls reuse the cached version even if the
            // device's manifest changes.
            if (!_screenInfoVersion.HasValue)
            {
                _screenInfoVersion = GetScreenInfoVersion();
            }

            // Both versions of the reply are parsed by the same ScreenInfo constructor.
            return _screenInfoVersion == ScreenInfoVersion.V2
                ? new ScreenInfo(CallService(s => s.GetScreenInfoV2(), true))
                : new ScreenInfo(CallService(s => s.GetScreenInfo(), true));
		}

        /// <summary>
        /// Gets the screen information version supported by the device.
        /// </summary>
        /// <returns>Screen information version</returns>
        public ScreenInfoVersion GetScreenInfoVersion()
        {
            var manifestXml = CallService(s => s.GetManifest(), true);
            // V2 is chosen when any element anywhere in the manifest has the text "ScreenInfoV2"
            // exactly. Otherwise V1 is used.
            return manifestXml.Descendants().Any(n => n.Value == "ScreenInfoV2") ? ScreenInfoVersion.V2 : ScreenInfoVersion.V1;
        }

		/// <summary>
		/// Gets the currently active screen identifier.
		/// </summary>
		/// <returns>The current screen id.</returns>
		public string ActiveScreenId()
		{
			var active = GetScreenInfo();
			// Fresh screen info is fetched on every call. Only the first direct ScreenId child is
			// returned, or null when there is none.
			return active.LegacyScreenId;
		}

		/// <summary>
		/// Gets the currently active screen label.
		/// </summary>
		/// <returns>The current label.</returns>
		public string ActiveScreenLabel()
		{
			var active = GetScreenInfo();
			// As with the id, only the first direct ScreenLabel child is returned, unsplit, or
			// null.
			return active.LegacyScreenLabel;
		}

		/// <summary>
		/// Emits a key press to the local control panel.
		/// </summary>
		/// <param name="key">The key to press.</param>
		public void KeyPress(SiriusKeyPad key)
		{
			var keyPayload = SiriusPayloadAttribute.GetPayloadString(key);
			CallService(n => n.KeyPress(keyPayload));
		}

		/// <summary>
		/// Perform a screen press event
		/// </summary>
		/// <param name="coordinate">The X and Y screen pixel.</param>
		public void ScreenPress(Coordinate coordinate)
		{
			Logger.Debug($"Performing a screen press at X = {coordinate.X} and Y = {coordinate.Y}.");
			CallService(n => n.ScreenPress(coordinate.X, coordinate.Y));
		}

		/// <summary>
		/// Presses a widget using a default action.
		/// </summary>
		/// <param name="widgetId">The widget identifier.</param>
		public void Press(string widgetId)
		{
			Logger.Debug($"Pressing {widgetId}.");

			var screenInfo = this.GetScreenInfo();
			var widget = screenInfo.Widgets.Find(widgetId);
			this.Press(widget);
		}

		/// <summary>
		/// Presses a widget using a default action.
		/// </summary>
		/// <param name="widgetValue">The widget value.</param>
		public void PressByValue(string widgetValue)
		{
			Logger.Debug($"Pressing widget with value '{widgetValue}'.");

			var screenInfo = this.GetScreenInfo();
			var widget = screenInfo.Widgets.FindByValue(widgetValue);
			this.Press(widget);
		}

		/// <summary>
		/// Presses a widget using a default action.
		/// </summary>
		/// <param name="widgetValue">The widget value.</param>
		/// <param name="match">How the widget value should be matched.</param> 
		public void PressByValue(string widgetValue, StringMatch match)
		{
			Logger.Debug($"Pressing widget with value matching '{widgetValue}'.");

			var screenInfo = this.GetScreenInfo();
			var widget = screenInfo.Widgets.FindByValue(widgetValue, match);
			this.Press(widget);
		}

		/// <summary>
		/// Presses a widget using a default action.
		/// </summary>
		/// <param name="widget">The widget.</param>
		public void Press(Widget widget)
		{
			if (widget == null)
				throw new ArgumentNullException(nameof(widget));

			// The order of this array sets the priority. A widget that supports both Toggle and
			// Tap is toggled.
			var actions = new[] { WidgetAction.Toggle, WidgetAction.Check, WidgetAction.Select, WidgetAction.Tap };
			var candidates = actions.Where(n => widget.HasAction(n)).ToList();

			// not found
			if (candidates.Count == 0)
				throw new SiriusInvalidOperationException("Could not find valid action for the Press method.");

			// more than one candidate
			if (candidates.Count > 1)
			{
				Logger.Debug(
					$"Multiple actions found for the Press method.  Action selected: {candidates.First()}");
			}

			this.PerformAction(candidates.First(), widget.Id);
		}

		/// <summary>
		/// Sets the text of a widget.
		/// </summary>
		/// <param name="widgetId">The widget identifier.</param>
		/// <param name="value">The value of a text box or IP address widget.</param>
		public void SetValue(string widgetId, string value)
		{
			Logger.Debug($"Setting value of {widgetId} to '{value}'.");
			this.PerformAction(WidgetAction.SetValue, widgetId, value);
		}

		/// <summary>
		/// Scrolls through a list until a position is found, validates that it exists, and then changes the value in the widget.
		/// </summary>
		/// <param name="scrollWidgetId">The scroll widget identifier.</param>
		/// <param name="widgetId">The widget identifier.</param>
		/// <exception cref="ElementNotFoundException">Could not find widget '{widgetId}'.</exception>
        /// <returns>The widget found at the scroll position.</returns>
		public Widget ScrollToItem(string scrollWidgetId, string widgetId)
		{
			Logger.Debug($"Scrolling to {widgetId}.");
			// Ids are compared ordinally and without regard to case. A widget with a null Id never
			// matches.
			var match = this.ScrollToItem(scrollWidgetId, widget => widget.Id?.Equals(widgetId, StringComparison.OrdinalIgnoreCase) ?? false);
			return match ?? throw new ElementNotFoundException($"Could not find widget '{widgetId}'.");
		}

		/// <summary>
		/// Scrolls through a list until a position is found, validates that it exists, and then changes the value in the widget.
		/// </summary>
		/// <param name="scrollWidgetId">The scroll widget identifier.</param>
		/// <param name="widgetValue">The widget value.</param>
		/// <exception cref="ElementNotFoundException">Could not find widget with value '{widgetValue}'.</exception>
        /// <returns>The widget found at the scroll position.</returns>
		public Widget ScrollToItemByValue(string scrollWidgetId, string widgetValue)
		{
			Logger.Debug($"Scrolling to widget with value '{widgetValue}'.");
			var match = this.ScrollToItem(scrollWidgetId, widget => widget.HasValue(widgetValue));
			return match ?? throw new ElementNotFoundException($"Could not find widget with value '{widgetValue}'.");
		}

		/// <summary>
		/// Scrolls through a list until a position is found, validates that it exists, and then changes the value in the widget.
		/// </summary>
		/// <param name="scrollWidgetId">The scroll widget identifier.</param>
		/// <param name="widgetValue">The widget value.</param>
		/// <param name="match">How the widget value should be matched.</param> 
		/// <exception cref="ElementNotFoundException">Could not find widget with value '{widgetValue}'.</exception>
        /// <returns>The widget found at the scroll position.</returns>
		public Widget ScrollToItemByValue(string scrollWidgetId, string widgetValue, StringMatch match)
		{
			Logger.Debug($"Scrolling to widget with value matching '{widgetValue}'.");
			var item = ScrollToItem(scrollWidgetId, widget => widget.HasValue(widgetValue, match));
			return item ?? throw new ElementNotFoundException($"Could not find widget with value matching '{widgetValue}'.");
		}

		/// <summary>
		/// Scrolls through a list until a position is found.
		/// </summary>
		/// <param name="scrollWidgetId">The scroll widget identifier.</param>
		/// <param name="isMatch">The function to determine if a match was found.</param>
		/// <returns>The widget found at the scroll position or null if not found.</returns>
		private Widget ScrollToItem(string scrollWidgetId, Func<Widget, bool> isMatch)
		{
			// Scrolls forward first, then backward once the forward end is reached. There is no
			// step limit: the loop ends only on a match, or when the backward pass finds
			// ScrollPrev absent.
			bool next = true;
			while (true)
			{
				// The screen is read again after every scroll, so newly shown items are tested
				// before the next scroll.
				var screenInfo = this.GetScreenInfo();

				// is it already there?
				var match = screenInfo.Widgets.FirstOrDefault(isMatch);
                if (match != null)
				{
					return match;
				}

				// reached the end, reverse direction
				if (next && !screenInfo.Widgets.Find(scrollWidgetId).HasAction(WidgetAction.ScrollNext))
				{
					// On the pass that reverses direction, the first ScrollPrev is sent without
					// checking for it. ScrollPrev is checked from the next pass on.
					next = false;
				}
				else if (!next && !screenInfo.Widgets.Find(scrollWidgetId).HasAction(WidgetAction.ScrollPrev))
				{
                    // not found
                    return null;
				}

				// next scroll
				var scrollAction = next ? WidgetAction.ScrollNext : WidgetAction.ScrollPrev;
				this.PerformAction(scrollAction, scrollWidgetId);
			}
		}

		/// <summary>
		/// Scrolls through a list until a position is found, then presses the widget.
		/// </summary>
		/// <param name="scrollWidgetId">The scroll widget identifier.</param>
		/// <param name="widgetId">The widget identifier.</param>
		public void ScrollPress(string scrollWidgetId, string widgetId)
		{
            // ScrollToItem throws ElementNotFoundException when nothing matches, so Press is never
            // passed null here.
            var widget = this.ScrollToItem(scrollWidgetId, widgetId);
            this.Press(widget);
		}

		/// <summary>
		/// Scrolls through a list until a position is found, then presses the widget.
		/// </summary>
		/// <param name="scrollWidgetId">The scroll widget identifier.</param>
		/// <param name="widgetValue">The widget value.</param>
		public void ScrollPressByValue(string scrollWidgetId, string widgetValue)
		{
			var widget = this.ScrollToItemByValue(scrollWidgetId, widgetValue);
			this.Press(widget);
		}

		/// <summary>
		/// Scrolls through a list until a position is found, then presses the widget.
		/// </summary>
		/// <param name="scrollWidgetId">The scroll widget identifier.</param>
		/// <param name="widgetValue">The widget value.</param>
		/// <param name="match">How the widget value should be matched.</param>
		public void ScrollPressByValue(string scrollWidgetId, string widgetValue, StringMatch match)
		{
			var widget = this.ScrollToItemByValue(scrollWidgetId, widgetValue, match);
			this.Press(widget);
		}

		/// <summary>
		/// Manually performs a widget action.
		/// </summary>
		/// <param name="action">The widget action.</param>
		/// <param name="widgetId">The widget identifier.</param>
		public void PerformAction(WidgetAction action, string widgetId)
		{
			Logger.Debug($"Performing action {action} on widget {widgetId}.");
			this.PerformAction(action, widgetId, null);
		}
        
		/// <summary>
		/// Waits for a widget to exist.
		/// </summary>
		/// <param name="widgetId">The widget identifier.</param>
		/// <param name="waitTime">The amount of time to wait.</param>
		/// <returns>The widget found or null if not found.</returns>
		public Widget WaitForWidget(string widgetId, TimeSpan waitTime)
		{
		    Logger.Debug($"Waiting for widget {widgetId}.");
            // Polls the full screen info until a widget's id matches exactly, ignoring case.
            // Returns null when waitTime runs out.
            var widget = Wait.ForNotNull(
                () => this.GetScreenInfo().Widgets.FirstOrDefault(n => StringMatcher.IsMatch(widgetId, n.Id, StringMatch.Exact, ignoreCase: true)),
                waitTime);

		    return widget;
		}

		/// <summary>
		/// Waits for a widget to exist.
		/// </summary>
		/// <param name="widgetValue">The widget value.</param>
		/// <param name="waitTime">The amount of time to wait.</param>
		/// <returns>The widget found or null if not found.</returns>
		public Widget WaitForWidgetByValue(string widgetValue, TimeSpan waitTime)
		{
			Logger.Debug($"Waiting for widget with value '{widgetValue}'.");
            var widget = 
                Wait.ForNotNull(
                () => this.GetScreenInfo().Widgets.FirstOrDefault(n => n.HasValue(widgetValue)),
                waitTime);

		    return widget;
		}

		/// <summary>
		/// Waits for a widget to exist.
		/// </summary>
		/// <param name="widgetValue">The widget value.</param>
		/// <param name="match">How the widget value should be matched.</param>
		/// <param name="waitTime">The amount of time to wait.</param>
		/// <returns>The widget found or null if not found.</returns>
		public Widget WaitForWidgetByValue(string widgetValue, StringMatch match, TimeSpan waitTime)
		{
			Logger.Debug($"Waiting for widget with value matching '{widgetValue}'.");
            var widget =
                Wait.ForNotNull(
                () => this.GetScreenInfo().Widgets.FirstOrDefault(n => n.HasValue(widgetValue, match)),
                waitTime);

		    return widget;
		}

		/// <summary>
		/// Waits for a screen to exist.
		/// </summary>
		/// <param name="identifier">The screen identifier.</param>
		/// <param name="waitTime">The amount of time to wait.</param>
		/// <returns>True if the screen is found or false if not found.</returns>
		public bool WaitForActiveScreenId(string identifier, TimeSpan waitTime)
		{
			Logger.Debug($"Waiting for screen with id = {identifier}.");
			// Matches by Contains against the legacy id only, so waiting for "Copy" also succeeds
			// on a screen whose id is "CopyOptions".
			return Wait.ForTrue(() => StringMatcher.IsMatch(identifier, this.ActiveScreenId(), StringMatch.Contains, ignoreCase: true), waitTime);
		}

		/// <summary>
		/// Waits for a screen to exist.
		/// </summary>
		/// <param name="label">The label.</param>
		/// <param name="waitTime">The amount of time to wait.</param>
		/// <returns>True if the screen is found or false if not found.</returns>
		public bool WaitForActiveScreenLabel(string label, TimeSpan waitTime)
		{
			Logger.Debug($"Waiting for screen {label}.");
			return Wait.ForTrue(() => StringMatcher.IsMatch(label, this.ActiveScreenLabel(), StringMatch.Contains, ignoreCase: true), waitTime);
		}

		/// <summary>
		/// Waits for whether screen ID exists.
		/// </summary>
		/// <param name="screenId">The screen ID.</param>
		/// <param name="waitTime">The amount of time to wait.</param>
		/// <returns>True if the screen ID exists in the GetScreenInfo() message or false if not found.</returns>
		public bool WaitForScreenId(string screenId, TimeSpan waitTime)
		{
			Logger.Debug($"Waiting for screen ID {screenId}.");
			// Unlike WaitForActiveScreenId, this checks every ScreenId in the message, and the
			// match must be exact.
			return Wait.ForTrue(() => StringMatcher.HasMatch(screenId, this.GetScreenInfo().ScreenIds, StringMatch.Exact, ignoreCase: true), waitTime);
		}

		/// <summary>
		/// Waits for whether screen ID exists.
		/// </summary>
		/// <param name="screenId">The screen ID.</param>
		/// <param name="match">How the screen ID should be matched.</param>
		/// <param name="waitTime">The amount of time to wait.</param>
		/// <returns>True if the screen ID exists in the GetScreenInfo() message or false if not found.</returns>
		public bool WaitForScreenId(string screenId, StringMatch match, TimeSpan waitTime)
		{
			Logger.Debug($"Waiting for screen ID {screenId}.");
			return Wait.ForTrue(() => StringMatcher.HasMatch(screenId, this.GetScreenInfo().ScreenIds, match, ignoreCase: true), waitTime);
		}

		/// <summary>
		/// Waits for a screen to exist.
		/// </summary>
		/// <param name="screenLabel">The screen label.</param>
		/// <param name="waitTime">The amount of time to wait.</param>
		/// <returns>True if the screen label exists in the GetScreenInfo() message or false if not found.</returns>
		public bool WaitForScreenLabel(string screenLabel, TimeSpan waitTime)
		{
			Logger.Debug($"Waiting for screen {screenLabel}.");
			// The labels checked are the ';'-split parts, so "Copy" matches an element holding
			// "Home;Copy".
			return Wait.ForTrue(() => StringMatcher.HasMatch(screenLabel, this.GetScreenInfo().ScreenLabels, StringMatch.Exact, ignoreCase: true), waitTime);
		}

		/// <summary>
		/// Waits for a screen to exist.
		/// </summary>
		/// <param name="screenLabel">The screen label.</param>
		/// <param name="match">How the label should be matched.</param>
		/// <param name="waitTime">The amount of time to wait.</param>
		/// <returns>True if the screen label exists in the GetScreenInfo() message or false if not found.</returns>
		public bool WaitForScreenLabel(string screenLabel, StringMatch match, TimeSpan waitTime)
		{
			Logger.Debug($"Waiting for screen {screenLabel}.");
			return Wait.ForTrue(() => StringMatcher.HasMatch(screenLabel, this.GetScreenInfo().ScreenLabels, match, ignoreCase: true), waitTime);
		}

		/// <summary>
		/// Waits for whether screen label exists.
		/// </summary>
		/// <param name="screenLabel">The screen label.</param>
		/// <param name="match">How the label should be matched.</param>
		/// <returns>True if the screen label exists in the GetScreenInfo() message or false if not found.</returns>
		public bool WaitForScreenLabel(string screenLabel, StringMatch match)
		{
			Logger.Debug($"Waiting for screen {screenLabel}.");
			// Despite the name, there is no polling: the current screen is checked exactly once.
			var isFound = StringMatcher.HasMatch(screenLabel, this.GetScreenInfo().ScreenLabels, match, ignoreCase: true);
			return isFound;
		}

		/// <summary>
		/// Retrieves the current control panel snapshot.
		/// </summary>
		/// <returns>An image containing the snapshot.</returns>
		public Image ScreenCapture()
		{
			Logger.Debug("Acquiring screen capture.");

			// The stream is disposed when this block exits, so the returned image must not keep
			// reading from it.
			using (var imageStream = this.CallService(n => n.ScreenCapture(), true))
			{
				return ScreenCaptureImage.FromStream(imageStream);
			}
		}

		/// <summary>
		/// Calls the test service.
		/// </summary>
		/// <param name="action">The action to call.</param>
		private void CallService(Action<SiriusTestClient> action)
		{
			// Wraps a call with no result in the overload that returns a value. The true it
			// returns is discarded.
			this.CallService(client =>
			{
				action(client);
				return true;
			}, true);
		}

		/// <summary>
		/// Logs the exception <paramref name="ex" /> and a descriptive message to the logger.
		/// </summary>
		/// <param name="ex">The exception to log.</param>
		private void LogException(Exception ex)
		{
			Logger.Error($"Call to Sirius Test UI at {_address} threw {ex.GetType().Name}: {ex.Message}", ex);
		}

		/// <summary>
		/// Waits for the value of widget.
		/// </summary>
		/// <param name="widgetValue">The widget value.</param>
		/// <returns>The widget.</returns>
		public Widget WaitForWidgetByValue(string widgetValue)
		{
			Logger.Debug($"Waiting for Widget ByValue'{widgetValue}'.");
			// No polling: a single snapshot is taken, and the result is null when no widget has
			// the value.
			var screenInfo = this.GetScreenInfo();
			Widget widget = screenInfo.Widgets.FirstOrDefault(n => n.HasValue(widgetValue));

			return widget;
		}

		/// <summary>
		/// Waits for a widget to exist.
		/// </summary>
		/// <param name="widgetId">The widget identifier.</param>
		/// <returns>The widget found or null if not found.</returns>
		public Widget WaitForWidget(string widgetId)
		{
			Logger.Debug($"Waiting for widget {widgetId}.");
			var screenInfo = this.GetScreenInfo();
			// One snapshot only; ids match exactly, ignoring case.
			var widget = screenInfo.Widgets.FirstOrDefault(n => StringMatcher.IsMatch(widgetId, n.Id, StringMatch.Exact, ignoreCase: true));
			return widget;
		}
        
		/// <summary>
		/// Manually performs a widget action with an optional value.
		/// </summary>
		/// <param name="action">The widget action.</param>
		/// <param name="widgetId">The widget identifier.</param>
		/// <param name="value">The value of the widget as used for SetValue.</param>
		private void PerformAction(WidgetAction action, string widgetId, string value)
		{
			// The enum is turned into the device's payload text. value is null for every action
			// except SetValue.
			var payloadAction = SiriusPayloadAttribute.GetPayloadString(action);
			this.CallService(n => n.PerformAction(widgetId, payloadAction, value));
		}

		/// <summary>
		/// Waits for a screen to exist.
		/// </summary>
		/// <param name="label">The label.</param>
		/// <returns>True if the screen is found or false if not found.</returns>       
		public bool WaitForActiveScreenLabel(string label)
		{
			Logger.Debug($"Waiting for screen {label}.");
			// Single check using Contains against the legacy label; no waiting.
			var isFound = StringMatcher.IsMatch(label, this.ActiveScreenLabel(), StringMatch.Contains, ignoreCase: true);
			return isFound;
		}
        
		/// <summary>
		/// Waits for whether screen ID exists.
		/// </summary>
		/// <param name="screenId">The screen ID.</param>
		/// <returns>True if the screen ID exists in the GetScreenInfo() message or false if not found.</returns>
		public bool WaitForScreenId(string screenId)
		{
			Logger.Debug($"Waiting for screen ID {screenId}.");
			// Single check over all screen ids, exact and ignoring case; no waiting.
			var isFound = StringMatcher.HasMatch(screenId, this.GetScreenInfo().ScreenIds, StringMatch.Exact, ignoreCase: true);
			return isFound;
		}
        
		/// <summary>
		/// Waits for whether screen label exists.
		/// </summary>
		/// <param name="screenLabel">The screen label.</param>
		/// <returns>True if the screen label exists in the GetScreenInfo() message or false if not found.</returns>
		public bool WaitForScreenLabel(string screenLabel)
		{
			Logger.Debug($"Waiting for screen {screenLabel}.");
			// Single exact, case-insensitive check over the ';'-split labels; no waiting.
			var isFound = StringMatcher.HasMatch(screenLabel, this.GetScreenInfo().ScreenLabels, StringMatch.Exact, ignoreCase: true);
			return isFound;
		}

		/// <summary>
		/// Waits for a widget to exist.
		/// </summary>
		/// <param name="widgetValue">The widget value.</param>
		/// <param name="match">How the widget value should be matched.</param>
		/// <returns>The widget found or null if not found.</returns>        
		public Widget WaitForWidgetByValue(string widgetValue, StringMatch match)
		{
			Logger.Debug($"Waiting for widget with value matching '{widgetValue}'.");
			// One snapshot, with no polling; null when nothing matches.
			var screenInfo = this.GetScreenInfo();
			var widget = screenInfo.Widgets.FirstOrDefault(n => n.HasValue(widgetValue, match));
			return widget;
		}
	}
}
