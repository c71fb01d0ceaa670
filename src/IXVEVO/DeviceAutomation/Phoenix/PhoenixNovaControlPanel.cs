using System;
using System.Collections.Generic;
using System.Drawing;
using IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel;

namespace IXVEVO.DeviceAutomation.Phoenix
{
    /// <summary>
    /// Represents a Nova control panel.
    /// </summary>
    public sealed class PhoenixNovaControlPanel : IDisposable
    {
        /// <summary>
        /// One service instance carries every call from this panel and lives until Dispose.
        /// </summary>
        private readonly PhoenixControlPanelService _controlPanelService;
        /// <summary>
        /// Thirty seconds is used by every WaitFor overload that takes no wait time.
        /// </summary>
        private TimeSpan _defaultWaitTime = TimeSpan.FromSeconds(30);

        /// <summary>
        /// Gets or sets the default amount of time to wait when calling 
        /// <see cref="WaitForVirtualButton(string)"/> or 
        /// <see cref="WaitForDisplayedText(string)"/>.
        /// </summary>
        /// <exception cref="ArgumentOutOfRangeException">The value specified is less than or equal to zero.</exception>
        public TimeSpan DefaultWaitTime
        {
            get { return _defaultWaitTime; }
            set
            {
                // Zero and negative spans are rejected, which keeps the default-time overloads
                // valid.
                if (value <= TimeSpan.Zero)
                {
                    throw new ArgumentOutOfRangeException(nameof(value), value,
                        "Wait time must be greater than zero.");
                }

                _defaultWaitTime = value;
            }
        }

        /// <summary>
        /// The constructor is internal because only the device creates this panel, with its own
        /// address.
        /// </summary>
        internal PhoenixNovaControlPanel(DeviceNetworkAddress address)
        {
            if (address == null)
            {
                throw new ArgumentNullException(nameof(address));
            }

            _controlPanelService = new PhoenixControlPanelService(address);
        }

        /// <summary>
        /// Determines whether the display is ready.
        /// </summary>
        /// <returns>
        /// <c>true</c> if the display is ready; otherwise, <c>false</c>.
        /// </returns>
        public bool IsDisplayReady()
        {
            var result = _controlPanelService.IsDisplayReady();
            return result;
        }

        /// <summary>
        /// Gets the virtual buttons.
        /// </summary>
        /// <returns>Collection of virtual buttons.</returns>
        public VirtualButtonCollection GetVirtualButtons()
        {
            var buttons = _controlPanelService.GetVirtualButtons();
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
        /// Gets the selected list item.
        /// </summary>
        /// <returns>The name of the selected list item.</returns>
        public string GetSelectedListItem()
        {
            var selected = _controlPanelService.GetSelectedListItem();
            return selected;
        }

        /// <summary>
        /// Presses the specified button.
        /// </summary>
        /// <param name="buttonName">The name of the button to press.</param>
        /// <exception cref="ArgumentNullException"><c>buttonName</c> is <c>null</c>.</exception>
        /// <exception cref="InvalidOperationException">The button is not available to be pressed.</exception>
        public void Press(string buttonName)
        {
            _controlPanelService.Press(buttonName);
        }

        /// <summary>
        /// Presses the specified key.
        /// </summary>
        /// <param name="key">The key to press.</param>
        public void PressKey(PhoenixSoftKey key)
        {
            _controlPanelService.PressKey(key);
        }

        /// <summary>
        /// Presses the screen at the specified x and y coordinate.
        /// </summary>
        /// <param name="x">The x coordinate</param>
        /// <param name="y">The y coordinate</param>
        public void PressScreen(int x, int y)
        {
            // The coordinates are passed on without a range check.
            _controlPanelService.PressScreen(new Coordinate(x, y));
        }

        /// <summary>
        /// Presses the screen at the specified coordinate.
        /// </summary>
        /// <param name="coordinate">The coordinate to press.</param>
        public void PressScreen(Coordinate coordinate)
        {
            _controlPanelService.PressScreen(coordinate);
        }

        /// <summary>
        /// Types the specified text on the virtual keyboard.
        /// </summary>
        /// <param name="text">The text to type.</param>
        public void TypeOnVirtualKeyboard(string text)
        {
            // Nova uses the general virtual keyboard routine, unlike the Magic Frame panel.
            _controlPanelService.TypeOnVirtualKeyboard(text);
        }

        /// <summary>
        /// Selects the specified list item.
        /// </summary>
        /// <param name="itemName">The name of the list item to select.</param>
        public void SelectListItem(string itemName)
        {
            _controlPanelService.SelectListItem(itemName);
        }

        /// <summary>
        /// Selects the specified list item by its text.
        /// </summary>
        /// <param name="itemText">The text of the list item to select.</param>
        public void SelectListItemByText(string itemText)
        {
            _controlPanelService.SelectListItemByText(itemText);
        }

        /// <summary>
        /// Scrolls the screen left by the specified amount.
        /// </summary>
        /// <param name="pixels">The number of pixels to scroll.</param>
        public void ScrollLeft(int pixels)
        {
            // The pixel count is forwarded as given, and no sign or range check is made here.
            _controlPanelService.ScrollLeft(pixels);
        }

        /// <summary>
        /// Scrolls the screen right by the specified amount.
        /// </summary>
        /// <param name="pixels">The number of pixels to scroll.</param>
        public void ScrollRight(int pixels)
        {
            _controlPanelService.ScrollRight(pixels);
        }

        /// <summary>
        /// Scrolls the screen up by the specified amount.
        /// </summary>
        /// <param name="pixels">The number of pixels to scroll.</param>
        public void ScrollUp(int pixels)
        {
            _controlPanelService.ScrollUp(pixels);
        }

        /// <summary>
        /// Scrolls the screen down by the specified amount.
        /// </summary>
        /// <param name="pixels">The number of pixels to scroll.</param>
        public void ScrollDown(int pixels)
        {
            _controlPanelService.ScrollDown(pixels);
        }

        /// <summary>
        /// Waits for the specified virtual button to display for the <see cref="DefaultWaitTime"/>.
        /// </summary>
        /// <param name="buttonName">The name of the virtual button.</param>
        /// <returns><c>true</c> if the button was found before the wait time expired; otherwise, <c>false</c>.</returns>
        public bool WaitForVirtualButton(string buttonName)
        {
            // DefaultWaitTime is read on each call, so later changes apply to later waits.
            var result = _controlPanelService.WaitForVirtualButton(buttonName, DefaultWaitTime);
            return result;
        }

        /// <summary>
        /// Waits for the specified virtual button to display for up to the specified wait time.
        /// </summary>
        /// <param name="buttonName">The name of the virtual button.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <exception cref="ArgumentNullException"><c>buttonName</c> is <c>null</c>.</exception>
        /// <exception cref="ArgumentOutOfRangeException">The value specified for <c>waitTime</c> is less than or equal to zero.</exception>
        /// <returns><c>true</c> if the button was found before the wait time expired; otherwise, <c>false</c>.</returns>
        public bool WaitForVirtualButton(string buttonName, TimeSpan waitTime)
        {
            var result = _controlPanelService.WaitForVirtualButton(buttonName, waitTime);
            return result;
        }

        /// <summary>
        /// Waits for the specified virtual button to display for the <see cref="DefaultWaitTime"/>.
        /// </summary>
        /// <param name="buttonName">The name of the virtual button.</param>
        /// <param name="match">The text match type to use.</param>
        /// <returns><c>true</c> if the button was found before the wait time expired; otherwise, <c>false</c>.</returns>
        public bool WaitForVirtualButton(string buttonName, StringMatch match)
        {
            var result = _controlPanelService.WaitForVirtualButton(buttonName, match, DefaultWaitTime);
            return result;
        }

        /// <summary>
        /// Waits for the specified virtual button to display for up to the specified wait time.
        /// </summary>
        /// <param name="buttonName">The name of the virtual button.</param>
        /// <param name="match">The text match type to use.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <returns><c>true</c> if the button was found before the wait time expired; otherwise, <c>false</c>.</returns>
        /// <exception cref="ArgumentNullException"><c>buttonName</c> is <c>null</c>.</exception>
        /// <exception cref="ArgumentOutOfRangeException">The value specified for <c>waitTime</c> is less than or equal to zero.</exception>
        public bool WaitForVirtualButton(string buttonName, StringMatch match, TimeSpan waitTime)
        {
            var result = _controlPanelService.WaitForVirtualButton(buttonName, match, waitTime);
            return result;
        }

        /// <summary>
        /// Waits for the specified text to display for the <see cref="DefaultWaitTime"/>.
        /// </summary>
        /// <param name="text">The text to wait for.</param>
        /// <returns><c>true</c> if the text was displayed before the wait time expired; otherwise, <c>false</c>.</returns>
        public bool WaitForDisplayedText(string text)
        {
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
        /// Gets a new Image object that represents what is currently displayed on the control panel.
        /// </summary>
        /// <returns>An Image object with a custom default resolution of 96x96 dpi.</returns>
        public Image ScreenCapture()
        {
            var image = _controlPanelService.ScreenCapture();
            return image;
        }

        /// <summary>
        /// Dispose is explicit, so it is reached only through an IDisposable cast, as the device
        /// does.
        /// </summary>
        void IDisposable.Dispose()
        {
            _controlPanelService.Dispose();
        }
    }
}
