namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System.ServiceModel;

    /// <summary>Message body for the SelectMenuItem request.</summary>
    [MessageContract(IsWrapped = true, WrapperName = "cpSelectMenuItem", WrapperNamespace = "urn:wsdisp")]
    public sealed class SelectMenuItemRequest
    {
        /// <summary>
        /// Element names are all lower case (menubar, parentmenu, menuitem) and differ from the
        /// property names. XML matching is case-sensitive, so they must stay as written.
        /// </summary>
        [MessageBodyMember(Name = "menubar", Namespace = "")]
        private readonly string _menuBar;

        [MessageBodyMember(Name = "parentmenu", Namespace = "")]
        private readonly string _parentMenu;

        [MessageBodyMember(Name = "menu", Namespace = "")]
        private readonly string _menu;

        [MessageBodyMember(Name = "menuitem", Namespace = "")]
        private readonly string _menuItem;

        /// <summary>Gets the menu bar name.</summary>
        public string MenuBar => this._menuBar;

        /// <summary>Gets the parent menu name.</summary>
        public string ParentMenu => this._parentMenu;

        /// <summary>Gets the menu name.</summary>
        public string Menu => this._menu;

        /// <summary>Gets the menu item name.</summary>
        public string MenuItem => this._menuItem;

        /// <summary>Initializes a new instance of the <see cref="SelectMenuItemRequest" /> class.</summary>
        public SelectMenuItemRequest()
        {
        }

        /// <summary>Initializes a new instance of the <see cref="SelectMenuItemRequest" /> class.</summary>
        public SelectMenuItemRequest(string menuBar, string parentMenu, string menu, string menuItem)
        {
            // Callers pass four strings by position in the order menuBar, parentMenu, menu,
            // menuItem. Swapping two of them gives no compile error.
            this._menuBar = menuBar;
            this._parentMenu = parentMenu;
            this._menu = menu;
            this._menuItem = menuItem;
        }
    }
}
