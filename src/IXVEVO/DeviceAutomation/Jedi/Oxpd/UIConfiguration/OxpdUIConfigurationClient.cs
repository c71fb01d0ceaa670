/*
 * Client for the OXPd UI configuration service over HTTPS on port 7627 with transport security,
 * using the user "admin" and the password from AdminPassword. GetUIProfile returns the profile
 * object from the channel unchanged. GetUIAttributes sends the empty request contract and converts
 * the key and value array in the reply into a dictionary.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Jedi.Oxpd.UIConfiguration
{
    [CLSCompliant(false)]
    public sealed class OxpdUIConfigurationClient : ClientBase<IOxpdUIConfiguration>
    {
        public string Address { get; }

        public string AdminPassword
        {
            get { return ClientCredentials.UserName.Password; }
            set { ClientCredentials.UserName.Password = value; }
        }

        public OxpdUIConfigurationClient(string address) : base(new BsiHttpBinding(SecurityMode.Transport), BuildEndpointAddress(address))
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

            var uriBuilder = new UriBuilder(Uri.UriSchemeHttps, address, 7627, "hp/device/webservices/OXPd/UIConfigurationService");
            return new EndpointAddress(uriBuilder.Uri);
        }

        public UIProfile GetUIProfile()
        {
            LogMethodCall();
            return Channel.GetUIProfile();
        }

        public Dictionary<string, string> GetUIAttributes()
        {
            LogMethodCall();

            var request = new GetUIAttributesRequest();
            var response = Channel.GetUIAttributes(request);

            // ToDictionary throws ArgumentException when a key appears twice and
            // ArgumentNullException when a key or the Attributes array is null. An empty array
            // gives an empty dictionary.
            return response.Attributes.ToDictionary(n => n.Key, n => n.Value);
        }

        private void LogMethodCall(object[] parameters = null, [CallerMemberName] string methodName = null)
        {
            Logger.Trace(string.Format("OXPd UI Configuration call to {0}: {1}", Address, Logger.BuildMethodCall(methodName, parameters)));
        }
    }
}
