namespace IXVEVO.DeviceAutomation.Jedi.WebServices
{
    /// <summary>
    /// <para>Represents a request for a SOAP <c>GET</c> request.</para>
    /// </summary>
    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public sealed class GetRequest
    {
        #region Properties

        /// <summary>
        /// <para>Gets the resource URI associated with a <c>GET</c> request.</para>
        /// </summary>
        public ResourceUri ResourceUri
        {
            get { return _resourceUri; }
        }

        /// <summary>
        /// <para>Gets the locale to use when making the request.</para>
        /// </summary>
        public Locale Locale
        {
            get { return _locale; }
        }

        /// <summary>
        /// <para>Gets the selectors to identify the resource instance being accessed.</para>
        /// </summary>
        public SelectorSet SelectorSet
        {
            get { return _selectorSet; }
        }

        /// <summary>
        /// Each field becomes its own SOAP header in the WS-Management namespace. The attributes
        /// sit on the private fields, so the read-only properties above need no setters.
        /// </summary>
        [System.ServiceModel.MessageHeader(Name = "ResourceURI", Namespace = "http://schemas.dmtf.org/wbem/wsman/1/wsman.xsd")]
        private readonly ResourceUri _resourceUri;
        [System.ServiceModel.MessageHeader(Name = "Locale", Namespace = "http://schemas.dmtf.org/wbem/wsman/1/wsman.xsd")]
        private readonly Locale _locale;
        [System.ServiceModel.MessageHeader(Name = "SelectorSet", Namespace = "http://schemas.dmtf.org/wbem/wsman/1/wsman.xsd")]
        private readonly SelectorSet _selectorSet;

        #endregion

        #region Constructors

        /// <summary>
        /// <para>Instantiates an instance of this class.</para>
        /// </summary>
        /// <remarks>
        /// <para>Default for generating an empty message.</para>
        /// </remarks>
        public GetRequest()
        {
        }

        /// <summary>
        /// <para>Instantiates an instance of this class.</para>
        /// </summary>
        /// <param name="resourceUri">
        /// <para>The resource URI associated with the <c>GET</c> request.</para>
        /// </param>
        /// <param name="locale">
        /// <para>The locale to use when making the request.</para>
        /// </param>
        /// <param name="selectorSet">
        /// <para>The selectors to identify the specific resource instance being accessed.</para>
        /// </param>
        public GetRequest(ResourceUri resourceUri, Locale locale, SelectorSet selectorSet)
        {
            // The arguments are stored as given, with no null checks. The parameterless
            // constructor leaves all three fields null.
            _resourceUri = resourceUri;
            _locale = locale;
            _selectorSet = selectorSet;
        }

        #endregion
    }

    /// <summary>
    /// <para>Represents a response for a <c>GET</c> request.</para>
    /// </summary>
    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public sealed class GetResponse
    {
        #region Properties

        /// <summary>
        /// <para>Gets the body of the response.</para>
        /// </summary>
        public System.Xml.Linq.XElement Body
        {
            get { return _body; }
        }

        /// <summary>
        /// With IsWrapped false and XmlAnyElement, the body element is captured as an XElement
        /// whatever its name or namespace. Callers parse its content themselves.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0), System.Xml.Serialization.XmlAnyElement]
        private readonly System.Xml.Linq.XElement _body;

        #endregion

        #region Constructors

        /// <summary>
        /// <para>Instantiates an instance of this class.</para>
        /// </summary>
        /// <remarks>
        /// <para>Default for generating an empty message.</para>
        /// </remarks>
        public GetResponse()
        {
        }

        /// <summary>
        /// <para>Instantiates an instance of this class.</para>
        /// </summary>
        /// <param name="body">
        /// <para>The body of the response.</para>
        /// </param>
        public GetResponse(System.Xml.Linq.XElement body)
        {
            _body = body;
        }

        #endregion
    }

    /// <summary>
    /// <para>Specifies the language that is expected in the SOAP response message.</para>
    /// </summary>
    ///<remarks>
    /// <para>Note: This class is an exact duplicate of the <c>Language</c> class defined in WS DevicePassword 1.3.3
    /// reference assembly and cannot be combined due to constraints with SOAP serialization.</para>
    ///</remarks>
    public sealed class Locale
    {
        #region Properties

        /// <summary>
        /// <para>Gets the value of the element.</para>
        /// <para>XmlText makes the string the element's text content, so new Locale("en-US")
        /// serialises as a Locale element whose text is en-US, with no child element.</para>
        /// </summary>
        [System.Xml.Serialization.XmlText]
        public string Value
        {
            get { return _value; }
            set { _value = value; }
        }

        private string _value;

        #endregion

        #region Constructors

        /// <summary>
        /// <para>Instantiates an instance of <see cref="Locale"/>.</para>
        /// </summary>
        /// <remarks>
        /// <para>Default for generating an empty message.</para>
        /// </remarks>
        public Locale()
        {
        }

        /// <summary>
        /// <para>Instantiates an instance of <see cref="Locale"/>.</para>
        /// </summary>
        /// <param name="language">
        /// <para>The language value.</para>
        /// </param>
        public Locale(string language)
        {
            // The language string is stored as given, without validation.
            _value = language;
        }

        #endregion
    }
}
