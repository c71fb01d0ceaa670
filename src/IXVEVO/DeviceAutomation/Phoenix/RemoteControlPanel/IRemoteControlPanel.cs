namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System.Diagnostics.CodeAnalysis;
    using System.ServiceModel;

    /// <summary>Defines the Remote Control Panel web service.</summary>
    [SuppressMessage("Microsoft.Design", "CA1040:AvoidEmptyInterfaces", Justification = "Required class by .Net Service Model.")]
    [ServiceContract(Namespace = "urn:wsdisp", SessionMode = SessionMode.Required)]
    public interface IRemoteControlPanel
    {
        #region Command methods
        /// <summary>Simulates a control panel button press.</summary>
        /// <param name="request">
        ///     The <see cref="PressButtonRequest" /> that represents the body contents of the request
        ///     message.
        /// </param>
        /// <returns>The <see cref="PressButtonResponse" />.</returns>
        [SuppressMessage("Microsoft.Design", "CA1055:UriReturnValuesShouldNotBeStrings", Justification = "This is the correct return value.")]
        [OperationContract(Action = "urn:automation/cpDevicePressButton", ReplyAction = "urn:automation/cpDevicePressButtonResponse")]
        PressButtonResponse PressButton(PressButtonRequest request);

        /// <summary>Simulates touching virtual button</summary>
        /// <param name="request">
        ///     The <see cref="PressVirtualButtonRequest" /> that represents the body contents of the request
        ///     message.
        /// </param>
        /// <returns>The <see cref="PressButtonResponse" />.</returns>
        [SuppressMessage("Microsoft.Design", "CA1055:UriReturnValuesShouldNotBeStrings", Justification = "This is the correct return value.")]
        [OperationContract(Action = "urn:automation/cpPressVirtualButton", ReplyAction = "urn:automation/cpPressVirtualButtonResponse")]
        PressButtonResponse PressVirtualButton(PressVirtualButtonRequest request);

        /// <summary>Simulates touching menu on screen</summary>
        /// <param name="request">
        ///     The <see cref="SelectMenuRequest" /> that represents the body contents of the request
        ///     message.
        /// </param>
        /// <returns>The <see cref="SelectMenuResponse" />.</returns>
        [OperationContract(Action = "urn:automation/cpSelectMenu", ReplyAction = "urn:automation/cpSelectMenuResponse")]
        SelectMenuResponse SelectMenu(SelectMenuRequest request);

        /// <summary>Simulates touching menu item on screen</summary>
        /// <param name="request">
        ///     The <see cref="SelectMenuItemRequest" /> that represents the body contents of the request
        ///     message.
        /// </param>
        /// <returns>The <see cref="SelectMenuResponse" />.</returns>
        [OperationContract(Action = "urn:automation/cpSelectMenuItem", ReplyAction = "urn:automation/cpSelectMenuResponse")]
        SelectMenuResponse SelectMenuItem(SelectMenuItemRequest request);

        /// <summary>Simulates selecting a list item on screen (for example 'Change Language')</summary>
        /// <param name="request">
        ///     The <see cref="SelectListItemRequest" /> that represents the body contents of the request
        ///     message.
        /// </param>
        /// <returns>The <see cref="SelectMenuResponse" />.</returns>
        [OperationContract(Action = "urn:automation/cpSelectListItem", ReplyAction = "urn:automation/cpSelectMenuResponse")]
        SelectMenuResponse SelectListItem(SelectListItemRequest request);

        /// <summary>Simulates touch screen movements.</summary>
        /// <param name="request">
        ///     The <see cref="MoveScreenRequest" /> that represents the body contents of the request
        ///     message.
        /// </param>
        /// <returns>The <see cref="MoveScreenResponse" />.</returns>
        [OperationContract(Action = "urn:automation/ScreenDeviceMoveScreen", ReplyAction = "urn:automation/ScreenDeviceMoveScreenResponse")]
        MoveScreenResponse MoveScreen(MoveScreenRequest request);

        /// <summary>Simulates touch screen activity.</summary>
        /// <param name="request">
        ///     The <see cref="TouchScreenRequest" /> that represents the body contents of the request
        ///     message.
        /// </param>
        /// <returns>The <see cref="TouchScreenResponse" />.</returns>
        [OperationContract(Action = "urn:automation/ScreenDeviceTouchScreen", ReplyAction = "urn:automation/ScreenDeviceTouchScreenResponse")]
        TouchScreenResponse TouchScreen(TouchScreenRequest request);

        /// <summary>Returns the device ready and display ready flags.</summary>
        /// <param name="request">
        ///     The <see cref="ScreenStatusRequest" /> that represents the body contents of the request
        ///     message.
        /// </param>
        /// <returns>The <see cref="ScreenStatusResponse" />.</returns>
        [OperationContract(Action = "urn:automation/cpGetScreenStatus", ReplyAction = "urn:automation/cpScreenStatusResponse")]
        ScreenStatusResponse GetScreenStatus(ScreenStatusRequest request);
        #endregion

        #region Device status methods
        /// <summary>
        ///     Returns the system LED identification field as a string of hexadecimal characters. This string identifies the
        ///     specific device
        ///     (see the device-specific CP-LED table). If a device has more than 32 LEDs, then leds[0] is the lowest 32 bits and
        ///     leds[1] is the highest 32 bits.
        /// </summary>
        /// <param name="cpInstance">
        ///     The <see cref="LedStatusRequest" /> that represents the body contents of the request
        ///     message.
        /// </param>
        /// <returns>The <see cref="LedStatusResponse" />.</returns>
        [OperationContract(Action = "urn:automation/cpGetLedStatus", ReplyAction = "urn:automation/cpGetLedStatusResponse")]
        LedStatusResponse GetLedStatus(LedStatusRequest cpInstance);
        #endregion

        #region Get device capabilities
        /// <summary>
        ///     Returns a string containing a list of all physical control panel buttons. For products that do not have
        ///     physical buttons, an empty string is returned. Platform-specific physical button names are specified by the
        ///     customer and implemented by the product.
        /// </summary>
        /// <param name="request">
        ///     The <see cref="AvailablePhysicalButtonsRequest" /> that represents the body contents of the
        ///     request message.
        /// </param>
        /// <returns>The <see cref="AvailablePhysicalButtonsResponse" />.</returns>
        [OperationContract(Action = "urn:automation/cpGetAvailablePhysicalButtons", ReplyAction = "urn:automation/cpGetAvailablePhysicalButtonsResponse")]
        AvailablePhysicalButtonsResponse GetAvailablePhysicalButtons(AvailablePhysicalButtonsRequest request);

        /// <summary>
        ///     Returns a string containing a list of all virtual control panel buttons. Virtual button names are specified by
        ///     the manufacturer and implemented by the product.
        /// </summary>
        /// <param name="request">
        ///     The <see cref="AvailableVirtualButtonsRequest" /> that represents the body contents of the
        ///     request message.
        /// </param>
        /// <returns>The <see cref="AvailableVirtualButtonsResponse" />.</returns>
        [OperationContract(Action = "urn:automation/cpGetAvailableVirtualButtons", ReplyAction = "urn:automation/cpGetAvailableVirtualButtonsResponse")]
        AvailableVirtualButtonsResponse GetAvailableVirtualButtons(AvailableVirtualButtonsRequest request);

        /// <summary>Returns a string containing all menu bar names.</summary>
        /// <param name="request">
        ///     The <see cref="AvailableMenuBarsRequest" /> that represents the body contents of the request
        ///     message.
        /// </param>
        /// <returns>The <see cref="AvailableMenuBarsResponse" />.</returns>
        [OperationContract(Action = "urn:automation/cpGetAvailableMenuBars", ReplyAction = "urn:automation/cpGetAvailableMenuBarsResponse")]
        AvailableMenuBarsResponse GetAvailableMenuBars(AvailableMenuBarsRequest request);

        /// <summary>Returns a string containing the names of the subordinate menus for the specified menu bar.</summary>
        /// <param name="request">
        ///     The <see cref="AvailableMenusRequest" /> that represents the body contents of the request
        ///     message.
        /// </param>
        /// <returns>The <see cref="AvailableMenusResponse" />.</returns>
        [OperationContract(Action = "urn:automation/cpGetAvailableMenus", ReplyAction = "urn:automation/cpGetAvailableMenusResponse")]
        AvailableMenusResponse GetAvailableMenus(AvailableMenusRequest request);

        /// <summary>Returns a string containing the names of all icons.</summary>
        /// <param name="request">
        ///     The <see cref="AvailableIconsRequest" /> that represents the body contents of the request
        ///     message.
        /// </param>
        /// <returns>The <see cref="AvailableIconsResponse" />.</returns>
        [OperationContract(Action = "urn:automation/cpGetAvailableIcons", ReplyAction = "urn:automation/cpGetAvailableIconsResponse")]
        AvailableIconsResponse GetAvailableIcons(AvailableIconsRequest request);

        /// <summary>Returns a string containing the names of all widgets.</summary>
        /// <param name="request">
        ///     The <see cref="AvailableWidgetsRequest" /> that represents the body contents of the request
        ///     message.
        /// </param>
        /// <returns>The <see cref="AvailableWidgetsResponse" />.</returns>
        [OperationContract(Action = "urn:automation/cpGetAvailableWidgets", ReplyAction = "urn:automation/cpGetAvailableWidgetsResponse")]
        AvailableWidgetsResponse GetAvailableWidgets(AvailableWidgetsRequest request);

        /// <summary>Returns a string containing the available animations.</summary>
        /// <param name="request">
        ///     The <see cref="AvailableAnimationsRequest" /> that represents the body contents of the request
        ///     message.
        /// </param>
        /// <returns>The <see cref="AvailableAnimationsResponse" />.</returns>
        [OperationContract(Action = "urn:automation/cpGetAvailableAnimations", ReplyAction = "urn:automation/cpGetAvailableAnimationsResponse")]
        AvailableAnimationsResponse GetAvailableAnimations(AvailableAnimationsRequest request);

        /// <summary>
        ///     Returns a newline delimited string of localized resources. These resources contain strings for menu, menu
        ///     item, button, icon, and LED text which are displayed on the control panel.
        /// </summary>
        /// <param name="cpInstance">
        ///     The <see cref="LocalizedStringsRequest" /> that represents the body contents of the request
        ///     message.
        /// </param>
        /// <returns>The <see cref="LocalizedStringsResponse" />.</returns>
        [OperationContract(Action = "urn:automation/cpGetLocStrings", ReplyAction = "urn:automation/cpGetLocStrings")]
        LocalizedStringsResponse GetLocalizedStrings(LocalizedStringsRequest cpInstance);

        /// <summary>Returns information about the display.</summary>
        /// <param name="request">
        ///     The <see cref="DisplayInfoRequest" /> that represents the body contents of the request
        ///     message.
        /// </param>
        /// <returns>The <see cref="DisplayInfoResponse" />.</returns>
        [OperationContract(Action = "urn:automation/ScreenDeviceGetDisplayInfo", ReplyAction = "urn:automation/ScreenDeviceGetDisplayInfoResponse")]
        DisplayInfoResponse GetDisplayInfo(DisplayInfoRequest request);

        /// <summary>Returns the display's 24 bit bitmap contents.</summary>
        /// <param name="request">
        ///     The <see cref="RetrieveImageRequest" /> that represents the body contents of the request
        ///     message.
        /// </param>
        /// <returns>The <see cref="RetrieveImageResponse" />.</returns>
        [OperationContract(Action = "urn:automation/ScreenDeviceRetrieveImageRequest", ReplyAction = "urn:automation/ScreenDeviceRetrieveImageRequestResponse")]
        RetrieveImageResponse RetrieveImage(RetrieveImageRequest request);
        #endregion
        }
}
