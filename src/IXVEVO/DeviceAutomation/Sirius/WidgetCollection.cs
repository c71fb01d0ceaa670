using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Xml.Linq;

namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Represents a collection of UI v2/v3 Widgets.
    /// </summary>
    public sealed class WidgetCollection : ReadOnlyCollection<Widget>
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="WidgetCollection"/> class.
        /// </summary>
        /// <param name="screenInfoXml">The screen info Xml with the list of widgets.</param>
        internal WidgetCollection(XElement screenInfoXml) : base(BuildCollection(screenInfoXml))
        {
        }

        /// <summary>
        /// Builds the widget collection.
        /// </summary>
        /// <param name="screenInfoXml">The screen info Xml with the list of widgets.</param>
        /// <returns>List of Widget objects.</returns>
        private static IList<Widget> BuildCollection(XElement screenInfoXml)
        {
            var ns = screenInfoXml.GetDefaultNamespace();
            // Descendants searches every depth, so widgets nested inside other widgets are also
            // included.
            var widgetXml = screenInfoXml.Descendants(ns + "Widget");
            var customWidgetXml = screenInfoXml.Descendants(ns + "CustomWidget");
            // All Widget elements come before all CustomWidget elements, so First finds a plain
            // widget ahead of a custom one with the same match.
            var widgets = widgetXml.Concat(customWidgetXml).Select(n => new Widget(n)).ToList();
            return widgets;
        }

        /// <summary>
        /// Finds a Widget using its Id.
        /// </summary>
        /// <param name="widgetId">Indicates which widget Id to find.</param>
        /// <returns>The matched widget. Will throw an exception if no widget Id match is found.</returns>
        public Widget Find(string widgetId)
        {
            if (widgetId == null)
            {
                throw new ArgumentNullException(nameof(widgetId));
            }

            try
            {
                // The first widget in collection order wins when several share an Id.
                return this.First(n => StringMatcher.IsMatch(widgetId, n.Id, StringMatch.Exact, true));
            }
            catch (InvalidOperationException)
            {
                // First throws InvalidOperationException when nothing matches, and here it becomes
                // ElementNotFoundException.
                throw new ElementNotFoundException($"Could not find widget {widgetId}.");
            }
        }

        /// <summary>
        /// Finds a Widget by matching against the first found value. Default match criteria is exact.
        /// </summary>
        /// <param name="value">The value to match against in the widget values.</param>
        /// <returns></returns>
        public Widget FindByValue(string value)
        {
            if (value == null)
            {
                throw new ArgumentNullException(nameof(value));
            }

            try
            {
                // This uses HasValue(value), which is an exact match.
                return this.First(n => n.HasValue(value));
            }
            catch (InvalidOperationException)
            {
                throw new ElementNotFoundException($"Could not find widget with value '{value}'.");
            }
        }

        /// <summary>
        /// Finds a widget by the first found matching value using the passed match type.
        /// </summary>
        /// <param name="value">The value to match against in the widget values.</param>
        /// <param name="match">The match type to look for.</param>
        /// <returns></returns>
        public Widget FindByValue(string value, StringMatch match)
        {
            if (value == null)
            {
                throw new ArgumentNullException(nameof(value));
            }

            try
            {
                // Only InvalidOperationException is translated, so any other exception from the
                // matcher propagates unchanged.
                return this.First(n => n.HasValue(value, match));
            }
            catch (InvalidOperationException)
            {
                throw new ElementNotFoundException($"Could not find widget with value '{value}'.");
            }
        }
    }
}
