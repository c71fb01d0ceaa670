namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System.ServiceModel;
    
    /// <summary>Message body for the SelectMenu request.</summary>
    [MessageContract(IsWrapped = true, WrapperName = "cpSelectMenu", WrapperNamespace = "urn:wsdisp")]
    public sealed class SelectMenuRequest
    {
        /// <summary>
        /// Uses the same lower-case menubar and menu element names as SelectMenuItemRequest. A
        /// change to one must still match the device's schema for both.
        /// </summary>
        [MessageBodyMember(Name = "menubar", Namespace = "")]
        private readonly string _menuBar;

        [MessageBodyMember(Name = "menu", Namespace = "")]
        private readonly string _menu;

        /// <summary>Gets the menu bar name.</summary>
        public string MenuBar => this._menuBar;

        /// <summary>Gets the menu name.</summary>
        public string Menu => this._menu;

        /// <summary>Initializes a new instance of the <see cref="SelectMenuRequest" /> class.</summary>
        public SelectMenuRequest()
        {
        }

        /// <summary>Initializes a new instance of the <see cref="SelectMenuRequest" /> class.</summary>
        public SelectMenuRequest(string menuBar, string menu)
        {
            this._menuBar = menuBar;
            this._menu = menu;
        }
    }
}
