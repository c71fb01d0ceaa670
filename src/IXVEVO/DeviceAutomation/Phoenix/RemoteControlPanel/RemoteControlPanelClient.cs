namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System;
    using System.ServiceModel;
    using System.ServiceModel.Channels;
    using System.Xml;

    /// <summary>Implements the client for the Remote Control Panel web service on the device.</summary>
    public sealed class RemoteControlPanelClient : ClientBase<IRemoteControlPanel>
    {
        /// <summary>
        ///     Initializes a new instance of the <see cref="RemoteControlPanelClient" /> class.
        /// </summary>
        /// <param name="address">The address of the device.</param>
        public RemoteControlPanelClient(string address)
            : this(address, new BasicHttpBinding())
        {
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="RemoteControlPanelClient" /> class.
        /// </summary>
        /// <param name="address">The address of the device.</param>
        /// <param name="binding">The binding.</param>
        /// <exception cref="System.ArgumentNullException">binding</exception>
        /// <exception cref="ArgumentNullException">binding</exception>
        public RemoteControlPanelClient(string address, BasicHttpBinding binding) :
            base(binding, BuildEndpointAddress(address))
        {
            // Guards the writes to binding below.
            if (binding == null)
            {
                throw new ArgumentNullException(nameof(binding));
            }

            // Kept as given, not as the built URI, so log lines show what the caller passed.
            this.Address = address;
            // The binding object is changed in place, so a caller that passes its own binding, or
            // shares one between clients, gets these limits too.
            binding.MaxBufferPoolSize = int.MaxValue;
            // A screenshot arrives as one whole BMP in one reply. For example, an 800 by 480
            // display at 3 bytes per pixel is about 1.15 MB before base64 encoding. That is far
            // above the 65,536-byte default.
            binding.MaxReceivedMessageSize = int.MaxValue;
            // Max quotas lift the array and string length limits, which the image bytes and long
            // capability strings would otherwise hit.
            binding.ReaderQuotas = XmlDictionaryReaderQuotas.Max;
            // ReceiveTimeout governs waiting for incoming messages on the channel. SendTimeout
            // governs the wait for an operation's reply.
            binding.ReceiveTimeout = TimeSpan.MaxValue;
        }

        /// <summary>Gets the address of the device.</summary>
        public string Address { get; }

        /// <summary>Builds the endpoint address of the service on the device.</summary>
        /// <param name="address">The address of the device.</param>
        /// <returns>The endpoint address.</returns>
        private static EndpointAddress BuildEndpointAddress(string address)
        {
            // This runs inside the base constructor call, so it is the first check a null address
            // meets.
            if (address == null)
            {
                throw new ArgumentNullException(nameof(address));
            }

            UriBuilder uriBuilder = new UriBuilder(Uri.UriSchemeHttp, address, 8296);
            EndpointAddress returnValue = new EndpointAddress(uriBuilder.Uri);
            return returnValue;
        }

        #region Command methodss
        /// <summary>Simulates a control panel button press.</summary>
        /// <param name="buttonName">A virtual button name.</param>
        /// <param name="delay">The delay in milliseconds between press and release.</param>
        /// <returns>The name of the pressed button.</returns>
        public string PressButton(string buttonName, int delay)
        {
            // Arguments are logged before the call, so a trace line exists even when the call
            // throws. Faults and communication errors from Channel are not caught in any of these
            // methods.
            this.LogMethodCall(new object[] { buttonName, delay });

            PressButtonRequest request = new PressButtonRequest(buttonName, delay);
            PressButtonResponse response = this.Channel.PressButton(request);

            // Returns the name echoed by the device, not buttonName; the two are not compared.
            string returnValue = response.ButtonName;
            return returnValue;
        }

        /// <summary>Simulates touching virtual button</summary>
        /// <param name="buttonName">The virtual button name.</param>
        /// <returns>The name of the pressed button.</returns>
        public string PressVirtualButton(string buttonName)
        {
            this.LogMethodCall(new object[] { buttonName });

            PressVirtualButtonRequest request = new PressVirtualButtonRequest(buttonName);
            // The reply uses the same type as PressButton.
            PressButtonResponse response = this.Channel.PressVirtualButton(request);

            string returnValue = response.ButtonName;
            return returnValue;
        }

        /// <summary>Simulates touching menu on screen</summary>
        /// <param name="menuBar">The top level menu bar.</param>
        /// <param name="menu">The local menu.</param>
        /// <returns>The return code.</returns>
        public int SelectMenu(string menuBar, string menu)
        {
            this.LogMethodCall(new object[] { menuBar, menu });

            SelectMenuRequest request = new SelectMenuRequest(menuBar, menu);
            SelectMenuResponse response = this.Channel.SelectMenu(request);

            // The selected flag is returned as is; no value is turned into an exception here.
            int returnValue = response.Selected;
            return returnValue;
        }

        /// <summary>Simulates touching menu item on screen</summary>
        /// <param name="menuBar">The top level menu bar.</param>
        /// <param name="parentMenu">The parent menu.</param>
        /// <param name="menu">The local menu.</param>
        /// <param name="menuItem">The local menu item.</param>
        /// <returns>The return code.</returns>
        public int SelectMenuItem(string menuBar, string parentMenu, string menu, string menuItem)
        {
            this.LogMethodCall(new object[] { menuBar, parentMenu, menu, menuItem });

            SelectMenuItemRequest request = new SelectMenuItemRequest(menuBar, parentMenu, menu, menuItem);
            // SelectMenuItem and SelectListItem share the SelectMenu reply type.
            SelectMenuResponse response = this.Channel.SelectMenuItem(request);

            int returnValue = response.Selected;
            return returnValue;
        }

        /// <summary>Simulates selecting a list item on screen (for example 'Change Language')</summary>
        /// <param name="itemName">The list item name.</param>
        /// <param name="itemText">The list item text.</param>
        /// <returns>The return code.</returns>
        public int SelectListItem(string itemName, string itemText)
        {
            this.LogMethodCall(new object[] { itemName, itemText });

            SelectListItemRequest request = new SelectListItemRequest(itemName, itemText);
            SelectMenuResponse response = this.Channel.SelectListItem(request);

            int returnValue = response.Selected;
            return returnValue;
        }

        /// <summary>Simulates touch screen movements.</summary>
        /// <param name="distanceX">The distance in pixels to move in the horizontal direction.</param>
        /// <param name="distanceY">The distance in pixels to move in the vertical direction.</param>
        /// <returns>The result code.</returns>
        public int MoveScreen(int distanceX, int distanceY)
        {
            this.LogMethodCall(new object[] { distanceX, distanceY });

            MoveScreenRequest request = new MoveScreenRequest(distanceX, distanceY);
            MoveScreenResponse response = this.Channel.MoveScreen(request);

            // Only result is returned; the echoed distances are dropped.
            int returnValue = response.Result;
            return returnValue;
        }

        /// <summary>Simulates touch screen activity.</summary>
        /// <param name="x">The x coordinate to touch.</param>
        /// <param name="y">The y coordinate to touch.</param> 
        /// <returns>The result code.</returns>
        public int TouchScreen(int x, int y)
        {
            this.LogMethodCall(new object[] { x, y });

            TouchScreenRequest request = new TouchScreenRequest(x, y);
            TouchScreenResponse response = this.Channel.TouchScreen(request);

            // Only result is returned; the echoed coordinates are dropped.
            int returnValue = response.Result;
            return returnValue;
        }

        /// <summary>Returns the device ready and display ready flags.</summary>
        /// <returns>Device ready and display ready flags.</returns>
        public ScreenStatusResponse GetScreenStatus()
        {
            this.LogMethodCall();

            ScreenStatusRequest request = new ScreenStatusRequest();
            ScreenStatusResponse response = this.Channel.GetScreenStatus(request);

            // The whole reply is returned because it carries two separate flags.
            ScreenStatusResponse returnValue = response;
            return returnValue;
        }

        /// <summary>Returns LED information.</summary>
        /// <returns>LED information.</returns>
        public string GetLedStatus()
        {
            this.LogMethodCall();

            LedStatusRequest request = new LedStatusRequest();
            LedStatusResponse response = this.Channel.GetLedStatus(request);

            // The LED string is returned without parsing.
            string returnValue = response.LedInfo;
            return returnValue;
        }
        #endregion

        #region Get Device Capabilities
        /// <summary>Returns a string of physical buttons.</summary>
        /// <returns>Physical buttons.</returns>
        public string GetAvailablePhysicalButtons()
        {
            this.LogMethodCall();

            AvailablePhysicalButtonsRequest request = new AvailablePhysicalButtonsRequest();
            AvailablePhysicalButtonsResponse response = this.Channel.GetAvailablePhysicalButtons(request);

            // The service contract says an empty string means the device has no physical buttons.
            string returnValue = response.Buttons;
            return returnValue;
        }

        /// <summary>Returns a string of virtual buttons.</summary>
        /// <returns>Virtual buttons.</returns>
        public string GetAvailableVirtualButtons()
        {
            this.LogMethodCall();

            AvailableVirtualButtonsRequest request = new AvailableVirtualButtonsRequest();
            AvailableVirtualButtonsResponse response = this.Channel.GetAvailableVirtualButtons(request);

            string returnValue = response.Buttons;
            return returnValue;
        }

        /// <summary>Returns a string of menu bars.</summary>
        /// <returns>Menu bars.</returns>
        public string GetAvailableMenuBars()
        {
            this.LogMethodCall();

            AvailableMenuBarsRequest request = new AvailableMenuBarsRequest();
            AvailableMenuBarsResponse response = this.Channel.GetAvailableMenuBars(request);

            string returnValue = response.MenuBars;
            return returnValue;
        }

        /// <summary>Returns a string of menus.</summary>
        /// <param name="menuBar">The menu bar name.</param>
        /// <returns>Menu.</returns>
        public string GetAvailableMenus(string menuBar)
        {
            this.LogMethodCall(new object[] { menuBar });

            // menuBar is sent unchecked; valid names can be read with GetAvailableMenuBars.
            AvailableMenusRequest request = new AvailableMenusRequest(menuBar);
            AvailableMenusResponse response = this.Channel.GetAvailableMenus(request);

            string returnValue = response.Menus;
            return returnValue;
        }

        /// <summary>Returns a string of icons.</summary>
        /// <returns>Icons.</returns>
        public string GetAvailableIcons()
        {
            this.LogMethodCall();

            AvailableIconsRequest request = new AvailableIconsRequest();
            AvailableIconsResponse response = this.Channel.GetAvailableIcons(request);

            string returnValue = response.Icons;
            return returnValue;
        }

        /// <summary>Returns a string of widgets.</summary>
        /// <returns>Widgets.</returns>
        public string GetAvailableWidgets()
        {
            this.LogMethodCall();

            AvailableWidgetsRequest request = new AvailableWidgetsRequest();
            AvailableWidgetsResponse response = this.Channel.GetAvailableWidgets(request);

            string returnValue = response.Widgets;
            return returnValue;
        }

        /// <summary>Returns a string of animations.</summary>
        /// <returns>Animations.</returns>
        public string GetAvailableAnimations()
        {
            this.LogMethodCall();

            AvailableAnimationsRequest request = new AvailableAnimationsRequest();
            AvailableAnimationsResponse response = this.Channel.GetAvailableAnimations(request);

            string returnValue = response.Animations;
            return returnValue;
        }

        /// <summary>Returns the localized strings used by the control panel.</summary>
        /// <returns>Localized strings.</returns>
        public string GetLocalizedStrings()
        {
            this.LogMethodCall();

            LocalizedStringsRequest request = new LocalizedStringsRequest();
            LocalizedStringsResponse response = this.Channel.GetLocalizedStrings(request);

            // Only the strings are returned; numStrings is not read.
            string returnValue = response.Strings;
            return returnValue;
        }

        /// <summary>Returns information about the display.</summary>
        /// <returns>Display information.</returns>
        public DisplayInfoResponse GetDisplayInfo()
        {
            this.LogMethodCall();

            DisplayInfoRequest request = new DisplayInfoRequest();
            DisplayInfoResponse response = this.Channel.GetDisplayInfo(request);

            DisplayInfoResponse returnValue = response;
            return returnValue;
        }

        /// <summary>Returns the display's 24 bit bitmap contents.</summary>
        /// <returns>Contents of the display in BMP format.</returns>
        public byte[] RetrieveImage()
        {
            this.LogMethodCall();

            RetrieveImageRequest request = new RetrieveImageRequest();
            RetrieveImageResponse response = this.Channel.RetrieveImage(request);

            // Per the contract this is a 24-bit BMP, so the bytes can be written to a .bmp file as
            // they are.
            byte[] returnValue = response.GetImageBytes();
            return returnValue;
        }

        #endregion

        /// <summary>
        /// CallerMemberName fills methodName with the calling method's name, so no caller passes
        /// it. parameters stays null for calls without arguments.
        /// </summary>
        private void LogMethodCall(object[] parameters = null, [System.Runtime.CompilerServices.CallerMemberName] string methodName = null)
        {
            Logger.Trace("RCP call to " + this.Address + ": " + Logger.BuildMethodCall(methodName, parameters));
        }
    }
}
