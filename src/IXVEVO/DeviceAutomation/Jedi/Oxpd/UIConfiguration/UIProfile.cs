/*
 * XML shape of the UI profile returned by GetUIProfile: icon width, icon height, a color flag and
 * a look-and-feel name, read in that element order. It is marked not CLS compliant because the two
 * sizes are uint.
 */
using System;
using System.Xml.Serialization;

namespace IXVEVO.DeviceAutomation.Jedi.Oxpd.UIConfiguration
{
    [Serializable]
    [XmlType(Namespace = "http://www.hp.com/schemas/imaging/OXPd/service/uiconfiguration/2010/04/14")]
    [XmlRoot(Namespace = "http://www.hp.com/schemas/imaging/OXPd/service/uiconfiguration/2010/04/14")]
    [CLSCompliant(false)]
    public sealed class UIProfile
    {
        [XmlElement(ElementName = "buttonIconWidth", Order = 0)]
        public uint ButtonIconWidth { get; set; }

        [XmlElement(ElementName = "buttonIconHeight", Order = 1)]
        public uint ButtonIconHeight { get; set; }

        [XmlElement(ElementName = "isColor", Order = 2)]
        public bool IsColor { get; set; }

        [XmlElement(ElementName = "lookAndFeel", Order = 3)]
        public string LookAndFeel { get; set; }
    }
}
