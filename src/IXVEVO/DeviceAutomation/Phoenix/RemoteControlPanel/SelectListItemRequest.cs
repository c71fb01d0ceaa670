namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    using System.ServiceModel;

    /// <summary>Message body for the SelectListItem request.</summary>
    [MessageContract(IsWrapped = true, WrapperName = "cpSelectListItem", WrapperNamespace = "urn:wsdisp")]
    public sealed class SelectListItemRequest
    {
        /// <summary>
        /// Both name and text are sent. The device, not this class, decides how the two identify
        /// the item.
        /// </summary>
        [MessageBodyMember(Name = "itemName", Namespace = "")]
        private readonly string _itemName;

        [MessageBodyMember(Name = "itemText", Namespace = "")]
        private readonly string _itemText;

        /// <summary>Gets the list item name.</summary>
        public string ItemName => this._itemName;

        /// <summary>Gets the list item text.</summary>
        public string ItemText => this._itemText;

        /// <summary>Initializes a new instance of the <see cref="SelectListItemRequest" /> class.</summary>
        public SelectListItemRequest()
        {
        }

        /// <summary>Initializes a new instance of the <see cref="SelectListItemRequest" /> class.</summary>
        public SelectListItemRequest(string itemName, string itemText)
        {
            this._itemName = itemName;
            this._itemText = itemText;
        }
    }
}
