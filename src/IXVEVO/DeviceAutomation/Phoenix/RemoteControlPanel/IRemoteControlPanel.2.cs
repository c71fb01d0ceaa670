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
        /// With no Action and no contract namespace, WCF builds each Action from its default
        /// namespace, the interface name and the method name, appending Response for replies;
        /// renaming this interface or a method changes the wire action.
        /// </summary>
        [OperationContract]
        [XmlSerializerFormat]
        PressButtonResponse PressButton(PressButtonRequest request);

        /// <summary>
        /// Answers with the same PressButtonResponse type as PressButton.
        /// </summary>
        [OperationContract]
        [XmlSerializerFormat]
        PressButtonResponse PressVirtualButton(PressVirtualButtonRequest request);

        [OperationContract]
        [XmlSerializerFormat]
        SelectMenuResponse SelectMenu(SelectMenuRequest request);

        /// <summary>
        /// SelectMenu, SelectMenuItem and SelectListItem all share SelectMenuResponse.
        /// </summary>
        [OperationContract]
        [XmlSerializerFormat]
        SelectMenuResponse SelectMenuItem(SelectMenuItemRequest request);

        [OperationContract]
        [XmlSerializerFormat]
        SelectMenuResponse SelectListItem(SelectListItemRequest request);

        [OperationContract]
        [XmlSerializerFormat]
        MoveScreenResponse MoveScreen(MoveScreenRequest request);

        [OperationContract]
        [XmlSerializerFormat]
        TouchScreenResponse TouchScreen(TouchScreenRequest request);

        [OperationContract]
        [XmlSerializerFormat]
        ScreenStatusResponse GetScreenStatus(ScreenStatusRequest request);

        [OperationContract]
        [XmlSerializerFormat]
        LedStatusResponse GetLedStatus(LedStatusRequest request);

        [OperationContract]
        [XmlSerializerFormat]
        AvailablePhysicalButtonsResponse GetAvailablePhysicalButtons(AvailablePhysicalButtonsRequest request);

        [OperationContract]
        [XmlSerializerFormat]
        AvailableVirtualButtonsResponse GetAvailableVirtualButtons(AvailableVirtualButtonsRequest request);

        [OperationContract]
        [XmlSerializerFormat]
        AvailableMenuBarsResponse GetAvailableMenuBars(AvailableMenuBarsRequest request);

        [OperationContract]
        [XmlSerializerFormat]
        AvailableMenusResponse GetAvailableMenus(AvailableMenusRequest request);

        [OperationContract]
        [XmlSerializerFormat]
        AvailableIconsResponse GetAvailableIcons(AvailableIconsRequest request);

        [OperationContract]
        [XmlSerializerFormat]
        AvailableWidgetsResponse GetAvailableWidgets(AvailableWidgetsRequest request);

        [OperationContract]
        [XmlSerializerFormat]
        AvailableAnimationsResponse GetAvailableAnimations(AvailableAnimationsRequest request);

        [OperationContract]
        [XmlSerializerFormat]
        LocalizedStringsResponse GetLocalizedStrings(LocalizedStringsRequest request);

        [OperationContract]
        [XmlSerializerFormat]
        DisplayInfoResponse GetDisplayInfo(DisplayInfoRequest request);

        [OperationContract]
        [XmlSerializerFormat]
        RetrieveImageResponse RetrieveImage(RetrieveImageRequest request);
    }
}
