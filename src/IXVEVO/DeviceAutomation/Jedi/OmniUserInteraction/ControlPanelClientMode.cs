/*
 * Two preset modes bundle a scheme, a port and a security mode. From these they build the binding
 * and the endpoint address that a ControlPanelClient connects with.
 */
using System;
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Jedi.OmniUserInteraction
{
    public sealed class ControlPanelClientMode
    {
        public static ControlPanelClientMode Development { get; } = new ControlPanelClientMode(Uri.UriSchemeHttp, 65102, SecurityMode.None);

        public static ControlPanelClientMode SystemTest { get; } = new ControlPanelClientMode(Uri.UriSchemeHttps, 7627, SecurityMode.Transport);

        public string Scheme { get; }

        public int Port { get; }

        public SecurityMode SecurityMode { get; }

        /// <summary>
        /// The constructor is private, so the only instances are the Development and SystemTest
        /// presets.
        /// </summary>
        private ControlPanelClientMode(string scheme, int port, SecurityMode securityMode)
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

            var uriBuilder = new UriBuilder(Scheme, address, Port, "controlpanel");
            return new EndpointAddress(uriBuilder.Uri);
        }

        /// <summary>
        /// Each call returns a new binding, so clients never share one binding instance.
        /// </summary>
        public BsiHttpBinding CreateDefaultBinding()
        {
            return new BsiHttpBinding(SecurityMode);
        }
    }
}
