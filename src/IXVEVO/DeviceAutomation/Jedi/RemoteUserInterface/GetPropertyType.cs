/*
 * XML shape of the GetProperty body: a controlName element, then a propertyPath element, in the
 * remote user interface namespace. The parameterless constructor is there for deserialization.
 */
using System;
using System.Xml.Serialization;

namespace IXVEVO.DeviceAutomation.Jedi.RemoteUserInterface
{
    [Serializable]
    [XmlType(Namespace = "http://www.hp.com/schemas/imaging/con/service/qualification/remoteuserinterface/2009/10/26")]
    public sealed class GetPropertyType
    {
        [XmlElement(ElementName = "controlName", Order = 0)]
        public string ControlName { get; set; }

        [XmlElement(ElementName = "propertyPath", Order = 1)]
        public string PropertyPath { get; set; }

        public GetPropertyType()
        {
        }

        public GetPropertyType(string controlName, string propertyPath)
        {
            ControlName = controlName;
            PropertyPath = propertyPath;
        }
    }
}
