/*
 * Reads the device's LEDM UI configuration: manifest and capabilities as parsed XML, and UI
 * attributes flattened into a key-to-string dictionary.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Xml.Linq;

namespace IXVEVO.DeviceAutomation.Sirius.Rest
{
    public sealed class UIConfigurationClient : LedmClientBase
    {
        private readonly XNamespace _uiConfigNamespace = (XNamespace)"http://www.hp.com/schemas/imaging/con/ledm/uiconfig/2012/03/15";
        private readonly XNamespace _dictionaryNamespace = (XNamespace)"http://www.hp.com/schemas/imaging/con/dictionaries/1.0/";

        public UIConfigurationClient(string address, string adminPassword) : base(address, adminPassword)
        { }

        public UIConfigurationClient(IPAddress address, string adminPassword) : base(address?.ToString(), adminPassword)
        { }

        /// <summary>
        /// Returned as parsed XML; malformed text makes Parse throw XmlException.
        /// </summary>
        public XElement GetManifest()
        {
            var xml = LedmGet("UIConfig/UIConfigManifest.xml");
            var manifest = XElement.Parse(xml);
            return manifest;
        }

        public XElement GetCapabilities()
        {
            var xml = LedmGet("UIConfig/UIConfigCap.xml");
            var capabilities = XElement.Parse(xml);
            return capabilities;
        }

        public Dictionary<string, string> GetUIAttributes()
        {
            // Allows up to 10 seconds for reading and writing the attributes response stream.
            var xml = LedmGet("UIConfig/UIAttributes", TimeSpan.FromSeconds(10));
            var attibutes = XElement.Parse(xml);

            var result = new Dictionary<string, string>();
            // Only direct Attribute children in the UI-config namespace are read; Key and
            // ValueString come from the dictionary namespace.
            foreach (var attribute in attibutes.Elements(_uiConfigNamespace + "Attribute"))
            {
                var key = (string)attribute.Element(_dictionaryNamespace + "Key");
                var value = (string)attribute.Element(_dictionaryNamespace + "ValueString");
                // A missing Key gives null and Add throws ArgumentNullException. A repeated key
                // throws ArgumentException, and a missing ValueString stores null.
                result.Add(key, value);
            }

            return result;
        }
    }
}
