/*
 * Builds a fixed, read-only list of virtual buttons from an XML string, with one VirtualButton per
 * button element.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Xml.Linq;

namespace IXVEVO.DeviceAutomation.Phoenix
{
    /// <summary>
    /// Represents a collection of virtual buttons.
    /// </summary>
    public sealed class VirtualButtonCollection : ReadOnlyCollection<VirtualButton>
    {
        /// <summary>
        /// The list is built before the base constructor runs, so invalid XML throws here and no
        /// collection is created.
        /// </summary>
        internal VirtualButtonCollection(string virtualButtonsXml)
            : base(BuildCollection(virtualButtonsXml))
        {
        }

        private static IList<VirtualButton> BuildCollection(string virtualButtonsXml)
        {
            var xml = XElement.Parse(virtualButtonsXml);
            // Takes only direct children named button with no namespace, in document order; an
            // empty root yields an empty collection.
            var virtualButtons = xml.Elements("button");
            var buttons = virtualButtons.Select(n => new VirtualButton(n)).ToList();
            return buttons;
        }
    }
}
