/*
 * Holds arbitrary XML. XmlAnyElement gathers every child element, from any namespace, into Any and
 * writes them back unchanged, so test configuration passes through without a fixed schema.
 */
using System;
using System.Xml;
using System.Xml.Serialization;

namespace IXVEVO.DeviceAutomation.Jedi.Oxpd.Test
{
    [Serializable]
    [XmlType(Namespace = "http://www.hp.com/schemas/imaging/OXPd/common/2010/04/14")]
    [XmlRoot(Namespace = "http://www.hp.com/schemas/imaging/OXPd/common/2010/04/14")]
    public sealed class XmlElementContainer
    {
        [XmlAnyElement(Order = 0)]
        public XmlElement[] Any { get; set; }
    }
}
