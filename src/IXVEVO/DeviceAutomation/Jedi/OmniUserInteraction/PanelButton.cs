using System;
using System.Xml.Serialization;

namespace IXVEVO.DeviceAutomation.Jedi.OmniUserInteraction
{
    /// <summary>
    /// Buttons of the Omni control panel, sent by member name.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "urn:jedi:omni:controlpanel")]
    public enum PanelButton
    {
        Home
    }
}
