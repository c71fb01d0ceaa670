/*
 * Wraps a ticket XML element with lookups of its descendants by local name, ignoring namespaces.
 */
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace IXVEVO.DeviceAutomation.Jedi
{
    public class WebServiceTicket : XElement
    {
        public WebServiceTicket(XElement ticket) : base(ticket) { }
        public WebServiceTicket(string ticket) : this(XElement.Parse(ticket)) { }

        public XElement FindElement(string name)
        {
            // SingleOrDefault returns null when nothing matches and throws
            // InvalidOperationException when more than one descendant has the name.
            var element = Descendants().SingleOrDefault(n => n.Name.LocalName == name);
            return element;
        }

        public IEnumerable<XElement> FindElements(string name)
        {
            var elements = Descendants().Where(n => n.Name.LocalName == name);
            return elements;
        }
    }
}
