using System;
using System.Xml.Serialization;

namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    /// <summary>
    /// Enabled state as serialized by the device.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "urn:wsdisp")]
    public enum LedmEnabled
    {
        /// <summary>
        /// Serialized as enabled or disabled; True is 0, so default(LedmEnabled) is True.
        /// </summary>
        [XmlEnum(Name = "enabled")]
        True = 0,
        [XmlEnum(Name = "disabled")]
        False = 1
    }
}
