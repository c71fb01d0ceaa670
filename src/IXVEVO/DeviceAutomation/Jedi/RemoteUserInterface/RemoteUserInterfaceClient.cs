/*
 * Drives a device's remote user interface service over WCF. It presses and scrolls to controls,
 * types text, navigates between forms, waits for forms, controls or property values, and reads or
 * sets control properties. The binding and endpoint come from a RemoteUserInterfaceClientMode.
 * Each public method traces its name and arguments, then calls the channel. Property values of any
 * type are first turned into XML strings by Serialize. CurrentForm, Controls and GetProperty go
 * through message contract classes, and their replies are unwrapped here.
 */
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.ServiceModel;
using System.Xml;
using System.Xml.Serialization;

namespace IXVEVO.DeviceAutomation.Jedi.RemoteUserInterface
{
    public sealed class RemoteUserInterfaceClient : ClientBase<IRemoteUserInterface>
    {
        public string Address { get; }

        /// <summary>
        /// The value feeds the WCF user-name password. Set it before the first call, because WCF
        /// credentials become read-only once the channel factory has opened.
        /// </summary>
        public string AdminPassword
        {
            get { return ClientCredentials.UserName.Password; }
            set { ClientCredentials.UserName.Password = value; }
        }

        /// <summary>
        /// The mode gives the binding and the endpoint; the user name is always "admin".
        /// </summary>
        public RemoteUserInterfaceClient(string address, RemoteUserInterfaceClientMode mode) : base(mode.CreateDefaultBinding(), mode.BuildEndpointAddress(address))
        {
            Address = address;
            ClientCredentials.UserName.UserName = "admin";
        }

        public void Press(string controlName)
        {
            LogMethodCall(new object[] {controlName});
            Channel.Press(controlName);
        }

        public void PressToNavigate(string controlName, string newFormName, bool ignorePopups)
        {
            LogMethodCall(new object[] {controlName, newFormName, ignorePopups});
            Channel.PressToNavigate(controlName, newFormName, ignorePopups);
        }

        public void Type(string textToType)
        {
            LogMethodCall(new object[] {textToType});
            Channel.Type(textToType);
        }

        public void TypeOnVirtualKeyboard(string controlName, string textToType)
        {
            LogMethodCall(new object[] {controlName, textToType});
            Channel.TypeOnVirtualKeyboard(controlName, textToType);
        }

        /// <summary>
        /// propertyValue is sent as XML text, not as an object: Serialize turns it into an element
        /// string, while the log line shows the original object. ScrollPress, ScrollPressNavigate
        /// and SetProperty handle their values the same way.
        /// </summary>
        public void ScrollToItem(string scrollControlName, string propertyName, object propertyValue)
        {
            LogMethodCall(new object[] {scrollControlName, propertyName, propertyValue});
            Channel.ScrollToItem(scrollControlName, propertyName, Serialize(propertyValue));
        }

        public void ScrollPress(string scrollControlName, string propertyName, object propertyValue)
        {
            LogMethodCall(new object[] { scrollControlName, propertyName, propertyValue });
            Channel.ScrollPress(scrollControlName, propertyName, Serialize(propertyValue));
        }

        public void ScrollPressNavigate(string scrollControlName, string propertyName, object propertyValue, string newFormName, bool ignorePopups)
        {
            LogMethodCall(new object[] { scrollControlName, propertyName, propertyValue, newFormName, ignorePopups });
            Channel.ScrollPressNavigate(scrollControlName, propertyName, Serialize(propertyValue), newFormName, ignorePopups);
        }

        /// <summary>
        /// Sends the empty request contract and returns the form name carried in the reply.
        /// </summary>
        public string CurrentForm()
        {
            LogMethodCall();

            var request = new CurrentFormRequest();
            var response = Channel.CurrentForm(request);
            return response.CurrentForm;
        }

        public void WaitForForm(string formName)
        {
            LogMethodCall(new object[] {formName});
            Channel.WaitForForm(formName);
        }

        public void WaitForFormIgnorePopups(string formName, bool ignorePopups)
        {
            LogMethodCall(new object[] {formName, ignorePopups});
            Channel.WaitForFormIgnorePopups(formName, ignorePopups);
        }

        /// <summary>
        /// Returns the array from the reply as is; nothing is copied or filtered.
        /// </summary>
        public IEnumerable<string> Controls()
        {
            LogMethodCall();

            var request = new ControlsRequest();
            var response = Channel.Controls(request);
            return response.Controls;
        }

        /// <summary>
        /// The timeout goes to the service in milliseconds. With the bindings from
        /// RemoteUserInterfaceClientMode, each call is also bounded by a 300-second send timeout,
        /// so a longer wait on the service side makes the call fail on the client first.
        /// </summary>
        public void WaitForControl(string controlName, int millisecondTimeout)
        {
            LogMethodCall(new object[] {controlName, millisecondTimeout});
            Channel.WaitForControl(controlName, millisecondTimeout);
        }

        /// <summary>
        /// Wraps both arguments in a GetPropertyRequest and returns the Value string from the
        /// reply. Callers parse that string themselves.
        /// </summary>
        public string GetProperty(string controlName, string propertyPath)
        {
            LogMethodCall(new object[] {controlName, propertyPath});

            var request = new GetPropertyRequest(controlName, propertyPath);
            var response = Channel.GetProperty(request);
            return response.Value;
        }

        public string GetProperties(string propertyPath)
        {
            LogMethodCall(new object[] {propertyPath});
            return Channel.GetProperties(propertyPath);
        }

        public void SetProperty(string controlName, string propertyPath, object propertyValue)
        {
            LogMethodCall(new object[] {controlName, propertyPath, propertyValue});
            Channel.SetProperty(controlName, propertyPath, Serialize(propertyValue));
        }

        /// <summary>
        /// Unlike SetProperty, the expected value here is already a string and is sent without
        /// Serialize.
        /// </summary>
        public void WaitForPropertyValue(string controlName, string propertyName, string propertyValue, int millisecondTimeout)
        {
            LogMethodCall(new object[] {controlName, propertyName, propertyValue, millisecondTimeout});
            Channel.WaitForPropertyValue(controlName, propertyName, propertyValue, millisecondTimeout);
        }

        public void BringToFront()
        {
            LogMethodCall();
            Channel.BringToFront();
        }

        /// <summary>
        /// Same trace pattern as the other clients, with an RUI prefix and the caller's name
        /// supplied by CallerMemberName.
        /// </summary>
        private void LogMethodCall(object[] parameters = null, [CallerMemberName] string methodName = null)
        {
            Logger.Trace($"RUI call to {Address}: {Logger.BuildMethodCall(methodName, parameters)}");
        }

        /// <summary>
        /// Serializes the item with an XmlSerializer for its runtime type, writes it into an
        /// XmlDocument through a navigator writer, and returns the document's outer XML. The
        /// namespace map, with one empty prefix and empty URI, stops the xsi and xsd declarations
        /// from being added to the root. For example, an int 5 becomes an int element with the text
        /// 5. A null item throws NullReferenceException at GetType.
        /// </summary>
        private static string Serialize(object item)
        {
            XmlSerializerNamespaces noNamespace = new XmlSerializerNamespaces();
            noNamespace.Add(string.Empty, string.Empty);

            XmlSerializer serializer = new XmlSerializer(item.GetType());

            XmlDocument xmlDoc = new XmlDocument();
            // The writer must be disposed before the document is read, because a navigator's
            // AppendChild writer only inserts its nodes when it closes.
            using (XmlWriter xmlWriter = xmlDoc.CreateNavigator().AppendChild())
            {
                serializer.Serialize(xmlWriter, item, noNamespace);
            }

            return xmlDoc.CreateNavigator().OuterXml;
        }
    }
}
