/*
 * Declares the client contract for a remote control panel: pressing physical and virtual buttons;
 * choosing menus, menu items and list items; moving and touching the screen; reading screen and
 * LED status; listing available buttons, menu bars, menus, icons, widgets and animations; and
 * fetching localized strings, display information and an image. Each operation takes one request
 * type and returns one response type through XmlSerializer. The contract sets no Namespace, so WCF
 * gives it the platform's default namespace, while the wire actions are fixed urn:automation
 * strings.
 */
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    /// <summary>
    /// Service contract of the remote control panel service.
    /// </summary>
    [ServiceContract]
    public interface IRemoteControlPanel
    {
        /// <summary>
        /// Each operation names the panel's urn:automation action, so renaming this interface or
        /// a method leaves the wire action as it is.
        /// </summary>
        [OperationContract(Action = "urn:automation/cpDevicePressButton", ReplyAction = "urn:automation/cpDevicePressButtonResponse")]
        [XmlSerializerFormat]
        PressButtonResponse PressButton(PressButtonRequest request);

        /// <summary>
        /// Returns the same PressButtonResponse type as PressButton, but under its own reply
        /// action.
        /// </summary>
        [OperationContract(Action = "urn:automation/cpPressVirtualButton", ReplyAction = "urn:automation/cpPressVirtualButtonResponse")]
        [XmlSerializerFormat]
        PressButtonResponse PressVirtualButton(PressVirtualButtonRequest request);

        [OperationContract(Action = "urn:automation/cpSelectMenu", ReplyAction = "urn:automation/cpSelectMenuResponse")]
        [XmlSerializerFormat]
        SelectMenuResponse SelectMenu(SelectMenuRequest request);

        /// <summary>
        /// SelectMenu, SelectMenuItem and SelectListItem all expect the reply action
        /// cpSelectMenuResponse and all return SelectMenuResponse, so the reply alone does not show
        /// which of the three was called.
        /// </summary>
        [OperationContract(Action = "urn:automation/cpSelectMenuItem", ReplyAction = "urn:automation/cpSelectMenuResponse")]
        [XmlSerializerFormat]
        SelectMenuResponse SelectMenuItem(SelectMenuItemRequest request);

        [OperationContract(Action = "urn:automation/cpSelectListItem", ReplyAction = "urn:automation/cpSelectMenuResponse")]
        [XmlSerializerFormat]
        SelectMenuResponse SelectListItem(SelectListItemRequest request);

        /// <summary>
        /// MoveScreen, TouchScreen, GetDisplayInfo and RetrieveImage use the ScreenDevice action
        /// prefix instead of cp.
        /// </summary>
        [OperationContract(Action = "urn:automation/ScreenDeviceMoveScreen", ReplyAction = "urn:automation/ScreenDeviceMoveScreenResponse")]
        [XmlSerializerFormat]
        MoveScreenResponse MoveScreen(MoveScreenRequest request);

        [OperationContract(Action = "urn:automation/ScreenDeviceTouchScreen", ReplyAction = "urn:automation/ScreenDeviceTouchScreenResponse")]
        [XmlSerializerFormat]
        TouchScreenResponse TouchScreen(TouchScreenRequest request);

        /// <summary>
        /// The reply action drops the Get: the request is cpGetScreenStatus and the reply is
        /// cpScreenStatusResponse.
        /// </summary>
        [OperationContract(Action = "urn:automation/cpGetScreenStatus", ReplyAction = "urn:automation/cpScreenStatusResponse")]
        [XmlSerializerFormat]
        ScreenStatusResponse GetScreenStatus(ScreenStatusRequest request);

        [OperationContract(Action = "urn:automation/cpGetLedStatus", ReplyAction = "urn:automation/cpGetLedStatusResponse")]
        [XmlSerializerFormat]
        LedStatusResponse GetLedStatus(LedStatusRequest request);

        /// <summary>
        /// The six GetAvailable operations share one pattern: action cpGetAvailableX, reply action
        /// cpGetAvailableXResponse, and a matching AvailableX request and response pair.
        /// </summary>
        [OperationContract(Action = "urn:automation/cpGetAvailablePhysicalButtons", ReplyAction = "urn:automation/cpGetAvailablePhysicalButtonsResponse")]
        [XmlSerializerFormat]
        AvailablePhysicalButtonsResponse GetAvailablePhysicalButtons(AvailablePhysicalButtonsRequest request);

        [OperationContract(Action = "urn:automation/cpGetAvailableVirtualButtons", ReplyAction = "urn:automation/cpGetAvailableVirtualButtonsResponse")]
        [XmlSerializerFormat]
        AvailableVirtualButtonsResponse GetAvailableVirtualButtons(AvailableVirtualButtonsRequest request);

        [OperationContract(Action = "urn:automation/cpGetAvailableMenuBars", ReplyAction = "urn:automation/cpGetAvailableMenuBarsResponse")]
        [XmlSerializerFormat]
        AvailableMenuBarsResponse GetAvailableMenuBars(AvailableMenuBarsRequest request);

        [OperationContract(Action = "urn:automation/cpGetAvailableMenus", ReplyAction = "urn:automation/cpGetAvailableMenusResponse")]
        [XmlSerializerFormat]
        AvailableMenusResponse GetAvailableMenus(AvailableMenusRequest request);

        [OperationContract(Action = "urn:automation/cpGetAvailableIcons", ReplyAction = "urn:automation/cpGetAvailableIconsResponse")]
        [XmlSerializerFormat]
        AvailableIconsResponse GetAvailableIcons(AvailableIconsRequest request);

        [OperationContract(Action = "urn:automation/cpGetAvailableWidgets", ReplyAction = "urn:automation/cpGetAvailableWidgetsResponse")]
        [XmlSerializerFormat]
        AvailableWidgetsResponse GetAvailableWidgets(AvailableWidgetsRequest request);

        [OperationContract(Action = "urn:automation/cpGetAvailableAnimations", ReplyAction = "urn:automation/cpGetAvailableAnimationsResponse")]
        [XmlSerializerFormat]
        AvailableAnimationsResponse GetAvailableAnimations(AvailableAnimationsRequest request);

        /// <summary>
        /// Here the reply action equals the request action, with no Response suffix, and the method
        /// name differs from the action's LocStrings.
        /// </summary>
        [OperationContract(Action = "urn:automation/cpGetLocStrings", ReplyAction = "urn:automation/cpGetLocStrings")]
        [XmlSerializerFormat]
        LocalizedStringsResponse GetLocalizedStrings(LocalizedStringsRequest request);

        [OperationContract(Action = "urn:automation/ScreenDeviceGetDisplayInfo", ReplyAction = "urn:automation/ScreenDeviceGetDisplayInfoResponse")]
        [XmlSerializerFormat]
        DisplayInfoResponse GetDisplayInfo(DisplayInfoRequest request);

        /// <summary>
        /// The request action already ends in Request, and the reply action appends Response to it,
        /// giving ScreenDeviceRetrieveImageRequestResponse.
        /// </summary>
        [OperationContract(Action = "urn:automation/ScreenDeviceRetrieveImageRequest", ReplyAction = "urn:automation/ScreenDeviceRetrieveImageRequestResponse")]
        [XmlSerializerFormat]
        RetrieveImageResponse RetrieveImage(RetrieveImageRequest request);
    }
}
