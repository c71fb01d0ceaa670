using System;
using System.Collections.Generic;
using IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel;

namespace IXVEVO.DeviceAutomation.Phoenix
{
    /// <summary>
    /// Represents a Two Line control panel.
    /// </summary>
    public sealed class PhoenixTwoLineControlPanel : IDisposable
    {
        /// <summary>
        /// All two-line operations go through this single service, which is released in Dispose.
        /// </summary>
        private readonly PhoenixControlPanelService _controlPanelService;
        /// <summary>
        /// Thirty seconds is used by every WaitForDisplayedText overload that takes no wait time.
        /// </summary>
        private TimeSpan _defaultWaitTime = TimeSpan.FromSeconds(30);

        /// <summary>
        /// Gets or sets the default amount of time to wait when calling <see cref="WaitForDisplayedText(string)"/>.
        /// </summary>
        /// <exception cref="ArgumentOutOfRangeException">The value specified is less than or equal to zero.</exception>
        public TimeSpan DefaultWaitTime
        {
            get { return _defaultWaitTime; }
            set
            {
                // Non-positive spans are rejected so that the default wait is always usable.
                if (value <= TimeSpan.Zero)
                {
                    throw new ArgumentOutOfRangeException(nameof(value), value,
                        "Wait time must be greater than zero.");
                }

                _defaultWaitTime = value;
            }
        }

        /// <summary>
        /// The constructor is internal because the device creates the panel from its own address.
        /// </summary>
        internal PhoenixTwoLineControlPanel(DeviceNetworkAddress address)
        {
            if (address == null)
            {
                throw new ArgumentNullException(nameof(address));
            }

            _controlPanelService = new PhoenixControlPanelService(address);
        }

        /// <summary>
        /// Gets the LED states.
        /// </summary>
        /// <returns>
        /// Dictionary containing each LED name as a key with the value containing a <see cref="PhoenixLedState"/>.
        /// </returns>
        public LedStateDictionary GetLedStates()
        {
            var states = _controlPanelService.GetLedStates();
            return states;
        }

        /// <summary>
        /// Gets the physical buttons.
        /// </summary>
        /// <returns>A collection of physical button names.</returns>
        public IEnumerable<string> GetPhysicalButtons()
        {
            var buttons = _controlPanelService.GetPhysicalButtons();
            return buttons;
        }

        /// <summary>
        /// Gets the displayed strings.
        /// </summary>
        /// <returns>A collection of displayed strings.</returns>
        public IEnumerable<string> GetDisplayedStrings()
        {
            var displayedStrings = _controlPanelService.GetDisplayedStrings();
            return displayedStrings;
        }

        /// <summary>
        /// Presses the specified key.
        /// </summary>
        /// <param name="key">The key to press.</param>
        public void PressKey(PhoenixHardKey key)
        {
            // This panel takes hardware keys, whereas the touch panels take soft keys.
            _controlPanelService.PressKey(key);
        }

        /// <summary>
        /// Selects the specified item.
        /// </summary>
        /// <param name="itemName">The name of the item to select.</param>
        public void SelectItem(string itemName)
        {
            _controlPanelService.SelectItem(itemName);
        }

        /// <summary>
        /// Selects the specified item by its text.
        /// </summary>
        /// <param name="itemText">The text of the item to select.</param>
        public void SelectItemByText(string itemText)
        {
            _controlPanelService.SelectItemByText(itemText);
        }

        /// <summary>
        /// Waits for the specified text to display for the <see cref="DefaultWaitTime"/>.
        /// </summary>
        /// <param name="text">The text to wait for.</param>
        /// <returns><c>true</c> if the text was displayed before the wait time expired; otherwise, <c>false</c>.</returns>
        public bool WaitForDisplayedText(string text)
        {
            // DefaultWaitTime is read on each call.
            var result = _controlPanelService.WaitForDisplayedText(text, DefaultWaitTime);
            return result;
        }

        /// <summary>
        /// Waits for the specified text to display for up to the specified wait time.
        /// </summary>
        /// <param name="text">The text to wait for.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <exception cref="ArgumentNullException"><c>text</c> is <c>null</c>.</exception>
        /// <exception cref="ArgumentOutOfRangeException">The value specified for <c>waitTime</c> is less than or equal to zero.</exception>
        /// <returns><c>true</c> if the text was displayed before the wait time expired; otherwise, <c>false</c>.</returns>
        public bool WaitForDisplayedText(string text, TimeSpan waitTime)
        {
            var result = _controlPanelService.WaitForDisplayedText(text, waitTime);
            return result;
        }

        /// <summary>
        /// Waits for the specified text to display for the <see cref="DefaultWaitTime"/>.
        /// </summary>
        /// <param name="text">The text to wait for.</param>
        /// <param name="match">The text match type to use.</param>
        /// <returns><c>true</c> if the text was displayed before the wait time expired; otherwise, <c>false</c>.</returns>
        public bool WaitForDisplayedText(string text, StringMatch match)
        {
            var result = _controlPanelService.WaitForDisplayedText(text, match, DefaultWaitTime);
            return result;
        }

        /// <summary>
        /// Waits for the specified text to display for up to the specified wait time.
        /// </summary>
        /// <param name="text">The text to wait for.</param>
        /// <param name="match">The text match type to use.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <exception cref="ArgumentNullException"><c>text</c> is <c>null</c>.</exception>
        /// <exception cref="ArgumentOutOfRangeException">The value specified for <c>waitTime</c> is less than or equal to zero.</exception>
        /// <returns><c>true</c> if the text was displayed before the wait time expired; otherwise, <c>false</c>.</returns>
        public bool WaitForDisplayedText(string text, StringMatch match, TimeSpan waitTime)
        {
            var result = _controlPanelService.WaitForDisplayedText(text, match, waitTime);
            return result;
        }

        /// <summary>
        /// Dispose is explicit, so it is called through an IDisposable cast by the owning device.
        /// </summary>
        void IDisposable.Dispose()
        {
            _controlPanelService.Dispose();
        }
    }
}
