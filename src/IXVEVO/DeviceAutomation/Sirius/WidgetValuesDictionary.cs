using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Xml.Linq;

namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Represents the collection of values associated with a UI v2/v3 Widget.
    /// </summary>
    public sealed class WidgetValuesDictionary : ReadOnlyDictionary<string, string>
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="WidgetValuesDictionary"/> class.
        /// </summary>
        /// <param name="valuesXml">The values element within the Xml to use for the dictionary.</param>
        internal WidgetValuesDictionary(XElement valuesXml) : base(BuildDictionary(valuesXml))
        {
        }

        /// <summary>
        /// Builds the dictionary used for this collection.
        /// </summary>
        /// <param name="valuesXml">The values element within the Xml to use for the dictionary.</param>
        /// <returns>A IDictionary of string keys and values.</returns>
        private static IDictionary<string, string> BuildDictionary(XElement valuesXml)
        {
            var values = new Dictionary<string, string>();
            if (valuesXml != null)
            {
                var ns = valuesXml.GetDefaultNamespace();
                var valueElements = valuesXml.Elements(ns + "Value");

                foreach (var valueElement in valueElements)
                {
                    // A Value element without a Property attribute is stored under the empty key.
                    var key = (string)valueElement.Attribute("Property") ?? string.Empty;
                    // A repeated key overwrites the earlier entry, so the last value wins, and an
                    // empty element is stored as an empty string.
                    values[key] = (string)valueElement;
                }
            }
            // A missing Values element gives an empty dictionary, not null.
            return values;
        }
    }
}
