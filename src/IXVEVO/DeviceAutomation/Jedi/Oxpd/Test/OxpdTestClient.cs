/*
 * Client for the OXPd test service on a device, always over HTTPS on port 7627 with transport
 * security and the user name "admin". It enables the service, presses screen coordinates and keys,
 * captures the screen, reads browser state, runs JavaScript in a UI context, and reads or writes
 * the test configuration. Each method traces its name and arguments, then forwards to the WCF
 * channel. GetScreenCapture wraps the call in the empty request contract and unwraps the image
 * bytes from the reply.
 */
using System;
using System.Runtime.CompilerServices;
using System.ServiceModel;
using System.Xml.Serialization;

namespace IXVEVO.DeviceAutomation.Jedi.Oxpd.Test
{
    /// <summary>
    /// Not CLS compliant because PressScreen exposes ushort parameters.
    /// </summary>
    [CLSCompliant(false)]
    public sealed class OxpdTestClient : ClientBase<IOxpdTest>
    {
        public string Address { get; }

        public string AdminPassword
        {
            get { return ClientCredentials.UserName.Password; }
            set { ClientCredentials.UserName.Password = value; }
        }

        /// <summary>
        /// BuildEndpointAddress is static because it runs inside the base constructor call, before
        /// the instance exists. A null address throws there, before any WCF client state is built.
        /// </summary>
        public OxpdTestClient(string address) : base(new BsiHttpBinding(SecurityMode.Transport), BuildEndpointAddress(address))
        {
            Address = address;
            ClientCredentials.UserName.UserName = "admin";
        }

        private static EndpointAddress BuildEndpointAddress(string address)
        {
            if (address == null)
            {
                throw new ArgumentNullException(nameof(address));
            }

            var uriBuilder = new UriBuilder(Uri.UriSchemeHttps, address, 7627, "hp/device/webservices/OXPd/TestService");
            return new EndpointAddress(uriBuilder.Uri);
        }

        public void EnableService()
        {
            LogMethodCall();
            Channel.EnableService();
        }

        /// <summary>
        /// Ushort limits each coordinate to the range 0 to 65535.
        /// </summary>
        public void PressScreen(ushort xCoordinate, ushort yCoordinate)
        {
            LogMethodCall(new object[] { xCoordinate, yCoordinate });
            Channel.PressScreen(xCoordinate, yCoordinate);
        }

        public void PressKey(KeyCode keyCode, bool isAltPressed, bool isControlPressed, bool isShiftPressed)
        {
            LogMethodCall(new object[] { keyCode, isAltPressed, isControlPressed, isShiftPressed });
            Channel.PressKey(keyCode, isAltPressed, isControlPressed, isShiftPressed);
        }

        public byte[] GetScreenCapture()
        {
            LogMethodCall();

            var request = new GetScreenCaptureRequest();
            var response = Channel.GetScreenCapture(request);

            return response.GetImageBytes();
        }

        public BrowserState GetBrowserState()
        {
            LogMethodCall();
            return Channel.GetBrowserState();
        }

        public string ExecuteJavaScript(string uiContextId, string script)
        {
            LogMethodCall(new object[] { uiContextId, script });
            return Channel.ExecuteJavaScript(uiContextId, script);
        }

        public XmlElementContainer GetTestConfiguration()
        {
            LogMethodCall();
            return Channel.GetTestConfiguration();
        }

        /// <summary>
        /// Only the method name is traced here; the payload is left out of the log line.
        /// </summary>
        public void SetTestConfiguration(XmlElementContainer payload)
        {
            LogMethodCall();
            Channel.SetTestConfiguration(payload);
        }

        private void LogMethodCall(object[] parameters = null, [CallerMemberName] string methodName = null)
        {
            Logger.Trace(string.Format("OXPd Test call to {0}: {1}", Address, Logger.BuildMethodCall(methodName, parameters)));
        }
    }
}
