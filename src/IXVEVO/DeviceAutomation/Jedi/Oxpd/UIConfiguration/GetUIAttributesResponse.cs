/*
 * Message contract for the UI attributes reply. The GetUIAttributesResult element holds a list of
 * key and value items, each read into a KeyValuePair, and OxpdUIConfigurationClient turns the list
 * into a dictionary.
 */
using System;
using System.ServiceModel;
using System.Xml.Serialization;

namespace IXVEVO.DeviceAutomation.Jedi.Oxpd.UIConfiguration
{
    [MessageContract(IsWrapped = true, WrapperName = "GetUIAttributesResponse", WrapperNamespace = "http://www.hp.com/schemas/imaging/OXPd/service/uiconfiguration/2010/04/14")]
    public sealed class GetUIAttributesResponse
    {
        /// <summary>
        /// The items sit in the common namespace while the result element is in the service
        /// namespace. IsNullable = false means null entries are not written as nil elements.
        /// </summary>
        [MessageBodyMember(Name = "GetUIAttributesResult", Namespace = "http://www.hp.com/schemas/imaging/OXPd/service/uiconfiguration/2010/04/14", Order = 0)]
        [XmlArrayItem(Namespace = "http://www.hp.com/schemas/imaging/OXPd/common/2010/04/14", IsNullable = false)]
        public KeyValuePair[] Attributes { get; set; }
    }

    /// <summary>
    /// This is a separate class, not the framework's generic KeyValuePair struct. The key element
    /// must come before the valueString element.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.hp.com/schemas/imaging/OXPd/common/2010/04/14")]
    [XmlRoot(Namespace = "http://www.hp.com/schemas/imaging/OXPd/common/2010/04/14")]
    public sealed class KeyValuePair
    {
        [XmlElement(ElementName = "key", Order = 0)]
        public string Key { get; set; }

        [XmlElement(ElementName = "valueString", Order = 1)]
        public string Value { get; set; }
    }
}
