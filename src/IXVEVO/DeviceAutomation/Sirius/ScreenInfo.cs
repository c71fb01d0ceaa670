using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.Linq;

namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Represents UI screen information from a Sirius device
    /// </summary>
    public sealed class ScreenInfo
    {
        /// <summary>
        /// Gets the current screen identifier.
        /// </summary>
        [Obsolete("This property is obsolete.  Use ScreenIds instead.")]
        public string ScreenId => LegacyScreenId;

        /// <summary>
        /// Gets the current screen label.
        /// </summary>
        [Obsolete("This property is obsolete.  Use ScreenLabels instead.")]
        public string ScreenLabel => LegacyScreenLabel;

        /// <summary>
        /// Gets the current screen identifiers
        /// </summary>
        public IEnumerable<string> ScreenIds { get; }

        /// <summary>
        /// Gets the current screen labels.
        /// </summary>
        public IEnumerable<string> ScreenLabels { get; }

        /// <summary>
        /// Gets the available page information
        /// </summary>
        public PageInfo Pages { get; }

        /// <summary>
        /// Gets the current LED states
        /// </summary>
        public LedStateDictionary Leds { get; } 

        /// <summary>
        /// Gets the list of widgets
        /// </summary>
        public WidgetCollection Widgets { get; }

        /// <summary>
        /// Gets the legacy current screen identifier.
        /// </summary>
        internal string LegacyScreenId { get; }

        /// <summary>
        /// Gets the legacy current screen label.
        /// </summary>
        internal string LegacyScreenLabel { get; }

        /// <summary>
        /// Initializes a new instance of the <see cref="ScreenInfo"/> class.
        /// </summary>
        /// <param name="screenInfoXml">Xml from a Sirius device</param>
        public ScreenInfo(string screenInfoXml)
        {
            // The XML is parsed as received first; only when that throws XmlException is it
            // repaired and parsed a second time.
            XElement xmlDocument;
            try
            {
                xmlDocument = XElement.Parse(screenInfoXml);
            }
            catch (XmlException)
            {
                // Escapes every '&' not already followed by "amp;", so a bare '&' in panel text
                // becomes legal XML. Other entities such as "&lt;" are escaped too and then read
                // as literal text. If the repaired text still fails to parse, the exception
                // reaches the caller.
                var replacedXml = Regex.Replace(screenInfoXml, "&(?!amp;)", "&amp;");
                xmlDocument = XElement.Parse(replacedXml);
            }

            // Every element is looked up in the root's default namespace, so that Element and
            // Descendants match in a document that declares one.
            var ns = xmlDocument.GetDefaultNamespace();

            // Element reads only direct children of the root, and the string cast gives null when
            // the element is absent.
            this.LegacyScreenId = (string)xmlDocument.Element(ns + "ScreenId");
            this.LegacyScreenLabel = (string)xmlDocument.Element(ns + "ScreenLabel");
            this.ScreenIds = new ReadOnlyCollection<string>(xmlDocument.Descendants(ns + "ScreenId").Select(n => (string)n).ToList());
            // One label element can hold several labels joined by ';', e.g. "Home;Copy" yields
            // "Home" and "Copy". An empty element yields one empty string.
            this.ScreenLabels = new ReadOnlyCollection<string>(xmlDocument.Descendants(ns + "ScreenLabel").SelectMany(n => ((string)n).Split(';')).ToList());
            this.Pages = new PageInfo(xmlDocument.Element(ns + "Pages"));
            this.Leds = new LedStateDictionary(xmlDocument.Element(ns + "LEDs"));
            this.Widgets = new WidgetCollection(xmlDocument);
        }
    }
}
