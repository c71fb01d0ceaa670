using System.Net;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Text;
using System.Xml;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// The binding of the device's SOAP services: SOAP 1.2 with WS-Addressing (August 2004) over
    /// HTTPS with Basic authentication (<see cref="SecurityMode.Transport"/>; the client's
    /// ClientCredentials.UserName gives user and password), or over plain HTTP without
    /// authentication (<see cref="SecurityMode.None"/>).
    /// </summary>
    public class BsiHttpBinding : Binding
    {
        private readonly SecurityMode _securityMode;

        /// <summary>
        /// Initializes a new instance of the <see cref="BsiHttpBinding"/> class.
        /// </summary>
        /// <param name="securityMode"><see cref="SecurityMode.Transport"/> for HTTPS with Basic authentication; any other value for plain HTTP.</param>
        public BsiHttpBinding(SecurityMode securityMode)
        {
            _securityMode = securityMode;
        }

        /// <inheritdoc />
        public override string Scheme => _securityMode == SecurityMode.Transport ? "https" : "http";

        /// <inheritdoc />
        public override BindingElementCollection CreateBindingElements()
        {
            // Screen captures come back as one large base64 string, so no size limits apply.
            var encoding = new TextMessageEncodingBindingElement(MessageVersion.Soap12WSAddressingAugust2004, Encoding.UTF8);
            XmlDictionaryReaderQuotas.Max.CopyTo(encoding.ReaderQuotas);

            HttpTransportBindingElement transport;
            if (_securityMode == SecurityMode.Transport)
            {
                transport = new HttpsTransportBindingElement { AuthenticationScheme = AuthenticationSchemes.Basic };
            }
            else
            {
                transport = new HttpTransportBindingElement();
            }

            transport.MaxReceivedMessageSize = int.MaxValue;
            transport.MaxBufferSize = int.MaxValue;

            return new BindingElementCollection { encoding, transport };
        }
    }
}
