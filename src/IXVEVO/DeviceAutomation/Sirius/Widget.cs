using System;
using System.Drawing;
using System.Linq;
using System.Xml.Linq;

namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Represents a UI v2/v3 Widget.
    /// </summary>
    public sealed class Widget
    {
        /// <summary>
        /// Gets the Widget Id.
        /// </summary>
        public string Id { get; }

        /// <summary>
        /// Gets the Widget type.
        /// </summary>
        public WidgetType WidgetType { get; }

        /// <summary>
        /// Gets the Widget Location.
        /// </summary>
        public Coordinate Location { get; }

        /// <summary>
        /// Gets the Widget Size.
        /// </summary>
        public Size Size { get; }

        /// <summary>
        /// Gets the Widget Values.
        /// </summary>
        public WidgetValuesDictionary Values { get; }
        
        /// <summary>
        /// Gets the Widget Actions.
        /// </summary>
        public WidgetActionCollection Actions { get; }

        /// <summary>
        /// Initializes a new instance of the <see cref="Widget"/> class.
        /// </summary>
        /// <param name="widgetXml">The Xml document representing this widget.</param>
        internal Widget(XElement widgetXml)
        {
            // Child elements are looked up in the widget element's own default namespace, so XML
            // with or without a namespace is read the same way.
            var ns = widgetXml.GetDefaultNamespace();
            // Id is null when the Id element is missing.
            Id = (string)widgetXml.Element(ns + "Id");
            // A type that is missing or unknown becomes WidgetType.Unknown instead of throwing.
            WidgetType = ParseType((string)widgetXml.Element(ns + "Type"));
            Values = new WidgetValuesDictionary(widgetXml.Element(ns + "Values"));
            Actions = new WidgetActionCollection(widgetXml.Element(ns + "Actions"));
            var geometryElement = widgetXml.Element(ns + "Geometry");
            // A missing Geometry element or coordinate becomes 0, but a value that is present and
            // not numeric makes the cast throw FormatException.
            var x = (int?)geometryElement?.Element(ns + "X") ?? 0;
            var y = (int?)geometryElement?.Element(ns + "Y") ?? 0;
            var width = (int?)geometryElement?.Element(ns + "Width") ?? 0;
            var height = (int?)geometryElement?.Element(ns + "Height") ?? 0;
            
            Location = new Coordinate(x, y);
            // With Geometry missing, the result is Location (0,0) and Size 0x0.
            Size = new Size(width, height);
        }

        /// <summary>
        /// Attempts to parse the widget type.
        /// </summary>
        /// <param name="widgetType">The widget type to parse.</param>
        /// <returns>A Widget type.</returns>
        private static WidgetType ParseType(string widgetType)
        {
            var typeFlag = Enum.TryParse(widgetType ?? string.Empty, true, out WidgetType type);
            return typeFlag ? type : WidgetType.Unknown;
        }

        /// <summary>
        /// Indicates whether or not the specified value is associated with this widget.
        /// </summary>
        /// <param name="value">Value to search for.</param>
        /// <returns>True/False whether the value is associated with this widget.</returns>
        public bool HasValue(string value)
        {
            // The single-argument overload matches the whole value exactly, while the panel's
            // PressByValue uses Contains.
            var hasMatch = HasValue(value, StringMatch.Exact);
            return hasMatch;
        }

        /// <summary>
        /// Indicates whether or not the specified value is associated with this widget using the passed
        /// StringMatch type.
        /// </summary>
        /// <param name="value">Value to search for.</param>
        /// <param name="match">Determines how to look for the value within the widget.</param>
        /// <returns>True/False whether the value is associated with this widget.</returns>
        public bool HasValue(string value, StringMatch match)
        {
            // The search covers only the values, not the property names, and passes true as the
            // last argument to StringMatcher.
            var hasMatch = StringMatcher.HasMatch(value, Values.Values, match, true);
            return hasMatch;
        }

        /// <summary>
        /// Determines whether this widget has the specified action.
        /// </summary>
        /// <param name="action">The type of action to check.</param>
        /// <returns>True if the action exists, false otherwise.</returns>
        public bool HasAction(WidgetAction action)
        {
            // Comparing against the parsed actions means an unknown action name reported by the
            // device is never matched.
            var hasAction = Actions.Contains(action);
            return hasAction;
        }

        /// <summary>
        /// Provides an override to the ToString() method.
        /// </summary>
        /// <returns>String that describes this widget object.</returns>
        public override string ToString()
        {
            // A widget without an Id element returns null from ToString.
            var id = Id;
            return id;
        }
    }
}
