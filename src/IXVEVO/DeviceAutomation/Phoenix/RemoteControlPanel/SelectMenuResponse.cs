namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System.ServiceModel;

    /// <summary>Message body for the SelectMenu response.</summary>
    [MessageContract(IsWrapped = true, WrapperName = "cpSelectMenuResponseType", WrapperNamespace = "urn:wsdisp")]
    public sealed class SelectMenuResponse
    {
        /// <summary>
        /// The shared reply for SelectMenu, SelectMenuItem and SelectListItem. The client returns
        /// this value unchanged as each method's return code.
        /// </summary>
        [MessageBodyMember(Name = "selected", Namespace = "")]
        private readonly int _selected;

        /// <summary>Get the selected flag.</summary>
        public int Selected => this._selected;

        /// <summary>Initializes a new instance of the <see cref="SelectMenuResponse" /> class.</summary>
        public SelectMenuResponse()
        {
        }

        /// <summary>Initializes a new instance of the <see cref="SelectMenuResponse" /> class.</summary>
        public SelectMenuResponse(int selected)
        {
            this._selected = selected;
        }
    }
}
