/*
 * Parses an LED status XML document into a read-only map from each Led element's text to its
 * LedState.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Xml.Linq;

namespace IXVEVO.DeviceAutomation.Phoenix
{
    public sealed class LedStateDictionary : ReadOnlyDictionary<string, LedState>
    {
        internal LedStateDictionary(string ledStatusXml) : base(BuildDictionary(ledStatusXml))
        { }

        private static IDictionary<string, LedState> BuildDictionary(string ledStatusXml)
        {
            var document = XElement.Parse(ledStatusXml);
            var ledElements = document.Elements("Led");
            // Only direct children named Led with no namespace are read. The key is the element's
            // concatenated text, so two Led elements with equal text make ToDictionary throw
            // ArgumentException.
            var ledDictionary = ledElements.ToDictionary((n) => (string)n, (n) => new LedState(n));
            return ledDictionary;
        }
    }
}
