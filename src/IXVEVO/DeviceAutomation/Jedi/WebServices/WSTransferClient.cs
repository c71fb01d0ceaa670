/*
 * Client for WS-Management Get and Put calls on a device service. Each call is addressed by a
 * resource URI, a locale and an optional single selector, sent as SOAP headers. The public
 * overloads accept the URI as a string or a Uri, trace the call, and wrap the values in
 * ResourceUri, Locale and SelectorSet. They then pass these to private Get or Put overloads, which
 * build the message contract, call the channel and return the reply body as an XElement. The
 * default constructors target HTTPS on port 7627 with the service name as the path.
 */
using System;
using System.Linq;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Xml.Linq;
using System.Xml.Serialization;

namespace IXVEVO.DeviceAutomation.Jedi.WebServices
{
    /// <summary>
    /// Unwrapped message contract for Put. The resource URI, locale and selector set go into wsman
    /// headers, and the body is a single element supplied by the caller.
    /// </summary>
    [MessageContract(IsWrapped = false)]
    public sealed class PutRequest
    {
        [MessageHeader(Name = "ResourceURI", Namespace = "http://schemas.dmtf.org/wbem/wsman/1/wsman.xsd")]
        private readonly ResourceUri _resourceUri;

        [MessageHeader(Name = "Locale", Namespace = "http://schemas.dmtf.org/wbem/wsman/1/wsman.xsd")]
        private readonly Locale _locale;

        [MessageHeader(Name = "SelectorSet", Namespace = "http://schemas.dmtf.org/wbem/wsman/1/wsman.xsd")]
        private readonly SelectorSet _selectorSet;

        [MessageBodyMember(Name = "Body", Namespace = "", Order = 0)]
        [XmlAnyElement]
        private readonly XElement _body;

        public ResourceUri ResourceUri => _resourceUri;

        public Locale Locale => _locale;

        public SelectorSet SelectorSet => _selectorSet;

        public XElement Body => _body;

        public PutRequest()
        {
        }

        public PutRequest(ResourceUri resourceUri, Locale locale, SelectorSet selectorSet, XElement body)
        {
            _resourceUri = resourceUri;
            _locale = locale;
            _selectorSet = selectorSet;
            _body = body;
        }
    }

    /// <summary>
    /// Reply for Put, holding the single body element the service returns.
    /// </summary>
    [MessageContract(IsWrapped = false)]
    public sealed class PutResponse
    {
        [MessageBodyMember(Namespace = "", Order = 0)]
        [XmlAnyElement]
        private readonly XElement _body;

        public XElement Body => _body;

        public PutResponse()
        {
        }

        public PutResponse(XElement body)
        {
            _body = body;
        }
    }


    /// <summary>
    /// Written as the text, typed anyURI, of the ResourceURI header element.
    /// </summary>
    public sealed class ResourceUri
    {
        [XmlText(DataType = "anyURI")]
        public string Value { get; set; }

        public ResourceUri()
        {
        }

        public ResourceUri(string value)
        {
            Value = value;
        }
    }

    /// <summary>
    /// A wsman selector: Name is written as an attribute, and the strings in Text are written as
    /// the element's text content. The params constructor turns Selector("Name", "value") into a
    /// one-string array.
    /// </summary>
    public sealed class Selector
    {
        [XmlAttribute(DataType = "token")]
        public string Name { get; set; }

        [XmlText]
        public string[] Text { get; set; }

        public Selector()
        {
        }

        public Selector(string name, params string[] text)
        {
            Name = name;
            Text = text;
        }
    }

    /// <summary>
    /// Each selector is written as a repeated Selector element directly under the set, with no
    /// extra wrapper.
    /// </summary>
    public sealed class SelectorSet
    {
        [XmlElement(@"Selector", Order = 0)]
        public Selector[] Selectors { get; set; }

        public SelectorSet()
        {
        }

        public SelectorSet(params Selector[] selectors)
        {
            Selectors = selectors;
        }
    }

    public sealed class WSTransferClient : ClientBase<IWSTransfer>
    {
        public string Address { get; }

        public string ServiceName { get; }

        public string UserName
        {
            get { return ClientCredentials.UserName.UserName; }
            set { ClientCredentials.UserName.UserName = value; }
        }

        public string Password
        {
            get { return ClientCredentials.UserName.Password; }
            set { ClientCredentials.UserName.Password = value; }
        }

        /// <summary>
        /// Uses a binding with transport security; the address becomes the host of an HTTPS URL on
        /// port 7627.
        /// </summary>
        public WSTransferClient(string address, string serviceName) : this(address, serviceName, new BsiHttpBinding(SecurityMode.Transport))
        {
        }

        public WSTransferClient(string address, string serviceName, BsiHttpBinding binding) : this(
            new UriBuilder(Uri.UriSchemeHttps, address ?? throw new ArgumentNullException(nameof(address)), 7627, serviceName)
                .Uri, binding)
        {
        }

        public WSTransferClient(Uri serviceUri, BsiHttpBinding binding) : base(binding, new EndpointAddress(serviceUri ?? throw new ArgumentNullException(nameof(serviceUri))))
        {
            Address = serviceUri.Host;
            ServiceName = serviceUri.Segments.Last();
        }

        /// <summary>
        /// new Uri throws ArgumentNullException for a null string and UriFormatException for a
        /// relative one, before the null check in the Uri overload runs. The same holds for the
        /// other string overloads.
        /// </summary>
        public XElement Get(string urn, string locale) => Get(new Uri(urn), locale);

        public XElement Get(Uri urn, string locale)
        {
            if (urn == null)
            {
                throw new ArgumentNullException(nameof(urn));
            }

            Logger.Trace($"WS* call to {Address}: Get({ServiceName}:{urn})");
            // Passes no selector set, so the request addresses the resource by its URI alone.
            return Get(new ResourceUri(urn.ToString()), new Locale(locale), null);
        }

        public XElement Get(string urn, string locale, string selectorName, string selectorValue) => Get(new Uri(urn), locale, selectorName, selectorValue);

        public XElement Get(Uri urn, string locale, string selectorName, string selectorValue)
        {
            if (urn == null)
            {
                throw new ArgumentNullException(nameof(urn));
            }

            // The selector overloads always build a set with exactly one selector holding one
            // value.
            Logger.Trace($"WS* call to {Address}: Get({ServiceName}:{urn}[{selectorName}:{selectorValue}])");
            var selectors = new SelectorSet(new Selector(selectorName, selectorValue));
            return Get(new ResourceUri(urn.ToString()), new Locale(locale), selectors);
        }

        /// <summary>
        /// Every Get overload ends here: it builds a GetRequest from the three header values, calls
        /// the channel and returns the body element of the reply.
        /// </summary>
        private XElement Get(ResourceUri resourceUri, Locale locale, SelectorSet selectorSet)
        {
            var request = new GetRequest(resourceUri, locale, selectorSet);
            var response = Channel.Get(request);
            return response.Body;
        }

        public XElement Put(string urn, string locale, XElement body) => Put(new Uri(urn), locale, body);

        public XElement Put(Uri urn, string locale, XElement body)
        {
            if (urn == null)
            {
                throw new ArgumentNullException(nameof(urn));
            }

            Logger.Trace($"WS* call to {Address}: Put({ServiceName}:{urn})");
            return Put(new ResourceUri(urn.ToString()), new Locale(locale), null, body);
        }

        public XElement Put(string urn, string locale, string selectorName, string selectorValue, XElement body) => Put(new Uri(urn), locale, selectorName, selectorValue, body);

        public XElement Put(Uri urn, string locale, string selectorName, string selectorValue, XElement body)
        {
            if (urn == null)
            {
                throw new ArgumentNullException(nameof(urn));
            }

            Logger.Trace($"WS* call to {Address}: Put({ServiceName}:{urn}[{selectorName}:{selectorValue}])");
            var selectors = new SelectorSet(new Selector(selectorName, selectorValue));
            return Put(new ResourceUri(urn.ToString()), new Locale(locale), selectors, body);
        }

        /// <summary>
        /// Returns the body element from the service's reply, not the body that was sent.
        /// </summary>
        private XElement Put(ResourceUri resourceUri, Locale locale, SelectorSet selectorSet, XElement body)
        {
            var request = new PutRequest(resourceUri, locale, selectorSet, body);
            var response = Channel.Put(request);
            return response.Body;
        }
    }
}
