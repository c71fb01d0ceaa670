/*
 * Turns an XML element of LED entries into a read-only map from each LED to its state, parsing the
 * name and state text of each entry into enum values without regard to case.
 */
namespace IXVEVO.DeviceAutomation.Sirius
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Xml.Linq;

    /// <summary>
    ///     Defines a dictionary of LED states indexed by corresponding <see cref="SiriusLed" /> value.
    /// </summary>
    public sealed class LedStateDictionary : ReadOnlyDictionary<SiriusLed, LedState>
    {
        internal LedStateDictionary(XElement ledsXml)
           : base(BuildDictionary(ledsXml))
        {
        }

        private static IDictionary<SiriusLed, LedState> BuildDictionary(XElement ledsXml)
        {
            var dictionary = new Dictionary<SiriusLed, LedState>();

            if (ledsXml != null)
            {
                // Child names are looked up in the element's default namespace, so entries in that
                // namespace are found.
                var ns = ledsXml.GetDefaultNamespace();
                foreach (var element in ledsXml.Elements(ns + "LED"))
                {
                    // A missing name or state child, or text naming no enum member, makes
                    // Enum.Parse throw.
                    var led = (SiriusLed)Enum.Parse(typeof(SiriusLed), (string)element.Element(ns + "LEDName"), true);
                    var state = (LedState)Enum.Parse(typeof(LedState), (string)element.Element(ns + "LEDState"), true);
                    // Indexer assignment means a repeated LED keeps its last state instead of
                    // throwing.
                    dictionary[led] = state;
                }
            }

            return dictionary;
        }
    }
}
