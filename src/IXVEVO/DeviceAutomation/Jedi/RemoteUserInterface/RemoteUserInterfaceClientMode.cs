/*
 * Two preset modes supply the scheme, port and security mode for a RemoteUserInterfaceClient. From
 * these they build its endpoint under the path remoteuserinterface and a binding with a longer
 * send timeout. The constructor is private, so these two presets are the only instances.
 */
using System;
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Jedi.RemoteUserInterface
{
    public sealed class RemoteUserInterfaceClientMode
    {
        public static RemoteUserInterfaceClientMode Development { get; } = new RemoteUserInterfaceClientMode(Uri.UriSchemeHttp, 65102, SecurityMode.None);

        public static RemoteUserInterfaceClientMode SystemTest { get; } = new RemoteUserInterfaceClientMode(Uri.UriSchemeHttps, 7627, SecurityMode.Transport);

        public string Scheme { get; }

        public int Port { get; }

        public SecurityMode SecurityMode { get; }

        private RemoteUserInterfaceClientMode(string scheme, int port, SecurityMode securityMode)
        {
            Scheme = scheme;
            Port = port;
            SecurityMode = securityMode;
        }

        public EndpointAddress BuildEndpointAddress(string address)
        {
            if (address == null)
            {
                throw new ArgumentNullException(nameof(address));
            }

            var uriBuilder = new UriBuilder(Scheme, address, Port, "remoteuserinterface");
            return new EndpointAddress(uriBuilder.Uri);
        }

        public BsiHttpBinding CreateDefaultBinding()
        {
            // Each call is bounded at five minutes, so service-side waits such as WaitForForm or
            // WaitForControl can run up to that long before WCF gives up on the call.
            return new BsiHttpBinding(SecurityMode)
            {
                SendTimeout = TimeSpan.FromSeconds(300)
            };
        }
    }
}
