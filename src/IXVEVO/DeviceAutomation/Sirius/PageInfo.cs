namespace IXVEVO.DeviceAutomation.Sirius
{
    using System.Xml.Linq;

    /// <summary>
    ///     Represents the <c>PageInfo_</c> XML element used in various SDAPI interfaces.
    /// </summary>
    public sealed class PageInfo
    {
        /// <summary>
        ///     Gets the page number of the result set or null if not present.
        /// </summary>
        public int? PageNumber { get; }

        /// <summary>
        ///     Gets the total number of pages in the result set or null if not present.
        /// </summary>
        public int? TotalPages { get; }

        /// <summary>
        /// A null element, or a missing child, leaves the property null. Child text that is not an
        /// integer makes the explicit int? cast throw FormatException.
        /// </summary>
        internal PageInfo(XElement pageInfoXml)
        {
            if (pageInfoXml != null)
            {
                var ns = pageInfoXml.GetDefaultNamespace();
                PageNumber = (int?)pageInfoXml.Element(ns + "PageNumber");
                TotalPages = (int?)pageInfoXml.Element(ns + "TotalPages");
            }
        }
    }
}
