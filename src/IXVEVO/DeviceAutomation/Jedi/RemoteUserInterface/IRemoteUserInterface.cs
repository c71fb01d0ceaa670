/*
 * Declares the client contract for driving a device's user interface by control name: pressing
 * controls, with or without a target form, typing text, scrolling to an item chosen by a property
 * name and value, reading and setting properties, and waiting on forms, controls or property
 * values. Each operation pins its SOAP actions and uses XmlSerializer. No operation is one-way, so
 * even the void ones block until the reply or a fault comes back.
 */
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Jedi.RemoteUserInterface
{
    /// <summary>
    /// Service contract of the remote user interface service.
    /// </summary>
    [ServiceContract(Namespace = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26")]
    public interface IRemoteUserInterface
    {
        /// <summary>
        /// The reply action is the request action plus Response. Most operations here follow this
        /// pattern, except Type, GetProperty and SetProperty.
        /// </summary>
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/Press", ReplyAction = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/PressResponse")]
        [XmlSerializerFormat]
        void Press(string controlName);

        /// <summary>
        /// Sends the press together with a target form name and a popup flag in one round trip;
        /// ScrollPressNavigate takes the same two trailing arguments after its scroll selector.
        /// </summary>
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/PressToNavigate", ReplyAction = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/PressToNavigateResponse")]
        [XmlSerializerFormat]
        void PressToNavigate(string controlName, string newFormName, bool ignorePopups);

        /// <summary>
        /// The request action carries an extra IRemoteUserInterfaceService segment and ends in
        /// TypeRequest, while the reply action is plain TypeResponse, so neither can be derived
        /// from the method name.
        /// </summary>
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/IRemoteUserInterfaceService/TypeRequest", ReplyAction = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/TypeResponse")]
        [XmlSerializerFormat]
        void Type(string textToType);

        [OperationContract(Action = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/TypeOnVirtualKeyboard", ReplyAction = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/TypeOnVirtualKeyboardResponse")]
        [XmlSerializerFormat]
        void TypeOnVirtualKeyboard(string controlName, string textToType);

        /// <summary>
        /// ScrollToItem, ScrollPress and ScrollPressNavigate take the same first three parameters:
        /// the scrolling control's name, then a property name and value that select the item.
        /// </summary>
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/ScrollToItem", ReplyAction = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/ScrollToItemResponse")]
        [XmlSerializerFormat]
        void ScrollToItem(string scrollControlName, string propertyName, string propertyValue);

        [OperationContract(Action = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/ScrollPress", ReplyAction = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/ScrollPressResponse")]
        [XmlSerializerFormat]
        void ScrollPress(string scrollControlName, string propertyName, string propertyValue);

        [OperationContract(Action = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/ScrollPressNavigate", ReplyAction = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/ScrollPressNavigateResponse")]
        [XmlSerializerFormat]
        void ScrollPressNavigate(string scrollControlName, string propertyName, string propertyValue, string newFormName, bool ignorePopups);

        /// <summary>
        /// Wraps its argument and result in CurrentFormRequest and CurrentFormResponse instead of
        /// plain parameters, as Controls and GetProperty also do.
        /// </summary>
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/CurrentForm", ReplyAction = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/CurrentFormResponse")]
        [XmlSerializerFormat]
        CurrentFormResponse CurrentForm(CurrentFormRequest request);

        [OperationContract(Action = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/WaitForForm", ReplyAction = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/WaitForFormResponse")]
        [XmlSerializerFormat]
        void WaitForForm(string formName);

        /// <summary>
        /// Takes the same form name as WaitForForm, plus the ignorePopups flag, under its own
        /// action.
        /// </summary>
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/WaitForFormIgnorePopups", ReplyAction = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/WaitForFormIgnorePopupsResponse")]
        [XmlSerializerFormat]
        void WaitForFormIgnorePopups(string formName, bool ignorePopups);

        /// <summary>
        /// MessageParameter names the returned element controls instead of the default
        /// ControlsResult.
        /// </summary>
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/Controls", ReplyAction = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/ControlsResponse")]
        [XmlSerializerFormat]
        [return: MessageParameter(Name = "controls")]
        ControlsResponse Controls(ControlsRequest request);

        /// <summary>
        /// millisecondTimeout is an int, so the longest wait it can carry is int.MaxValue,
        /// 2147483647 ms, roughly 24.8 days.
        /// </summary>
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/WaitForControl", ReplyAction = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/WaitForControlResponse")]
        [XmlSerializerFormat]
        void WaitForControl(string controlName, int millisecondTimeout);

        /// <summary>
        /// Uses the same action shape as Type: IRemoteUserInterfaceService/GetPropertyRequest as
        /// the request and plain GetPropertyResponse as the reply.
        /// </summary>
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/IRemoteUserInterfaceService/GetPropertyRequest", ReplyAction = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/GetPropertyResponse")]
        [XmlSerializerFormat]
        GetPropertyResponse GetProperty(GetPropertyRequest request);

        /// <summary>
        /// Returns a bare string whose reply element MessageParameter renames to xml. Unlike
        /// GetProperty, it takes only a property path and no control name.
        /// </summary>
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/GetProperties", ReplyAction = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/GetPropertiesResponse")]
        [XmlSerializerFormat]
        [return: MessageParameter(Name = "xml")]
        string GetProperties(string propertyPath);

        /// <summary>
        /// Follows the action shape of Type and GetProperty. The value is always sent as a string,
        /// whatever the property's type.
        /// </summary>
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/IRemoteUserInterfaceService/SetPropertyRequest", ReplyAction = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/SetPropertyResponse")]
        [XmlSerializerFormat]
        void SetProperty(string controlName, string propertyPath, string propertyValue);

        /// <summary>
        /// Carries the same int millisecond timeout range as WaitForControl.
        /// </summary>
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/WaitForPropertyValue", ReplyAction = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/WaitForPropertyValueResponse")]
        [XmlSerializerFormat]
        void WaitForPropertyValue(string controlName, string propertyName, string propertyValue, int millisecondTimeout);

        [OperationContract(Action = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/BringToFront", ReplyAction = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26/BringToFrontResponse")]
        [XmlSerializerFormat]
        void BringToFront();
    }
}
