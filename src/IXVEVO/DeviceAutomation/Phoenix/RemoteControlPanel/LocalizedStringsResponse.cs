namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System.ServiceModel;

    /// <summary>Message body for the GetLocalizedStrings response.</summary>
    [MessageContract(IsWrapped = true, WrapperName = "cpLocStringsResponseType", WrapperNamespace = "urn:wsdisp")]
    public sealed class LocalizedStringsResponse
    {
        /// <summary>
        /// Wire name is numStrings with no namespace; renaming the C# field does not change what is
        /// matched in the device's reply.
        /// </summary>
        [MessageBodyMember(Name = "numStrings", Namespace = "")]
        private readonly int _numberOfStrings;

        /// <summary>
        /// All strings arrive in this one value; nothing here splits it or checks it against
        /// numStrings.
        /// </summary>
        [MessageBodyMember(Name = "strings", Namespace = "")]
        private readonly string _strings;

        /// <summary>Gets the number of localized strings returned.</summary>
        public int NumberOfStrings => this._numberOfStrings;

        /// <summary>Gets the localized strings returned </summary>
        public string Strings => this._strings;

        /// <summary>Initializes a new instance of the <see cref="LocalizedStringsResponse" /> class.</summary>
        public LocalizedStringsResponse()
        {
        }

        /// <summary>Initializes a new instance of the <see cref="LocalizedStringsResponse" /> class.</summary>
        public LocalizedStringsResponse(int numberOfStrings, string strings)
        {
            this._numberOfStrings = numberOfStrings;
            this._strings = strings;
        }
    }
}
