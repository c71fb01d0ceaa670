using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

namespace IXVEVO.DeviceAutomation.Oz
{
    /// <summary>
    /// A collection of widgets.  May represent a widget layout on a touchpanel UI, or a subset of enumerated widgets.
    /// </summary>
    public sealed class WidgetCollection : ReadOnlyCollection<Widget>
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="WidgetCollection"/>
        ///     class that acts as a read-only wrapper around the specified list of widgets.
        /// </summary>
        public WidgetCollection(IList<Widget> widgets) : base(widgets ?? throw new ArgumentNullException("widgets"))
        {
        }

        /// <summary>
        /// Determines whether the collection contains a widget with the specified <b>Id</b> property value.
        /// </summary>
        /// <param name="id">The <b>Id</b> property value to search for.</param>
        /// <returns>True if a widget with <b>Id</b> property equal to the specified value is found; otherwise, false.</returns>
        public bool Contains(int id)
        {
            return this.Any(n => n.Id == id);
        }

        /// <summary>
        /// Determines whether the collection contains one or more widgets with the specified <b>Id</b> property values.
        /// </summary>
        /// <param name="ids">An array of <b>Id</b> property values to search for.</param>
        /// <returns>True if a widget with one or more of the <b>Id</b> property values is found; otherwise, false.</returns>
        public bool Contains(params int[] ids)
        {
            if (ids == null) {
                throw new ArgumentNullException("ids");
            }

            return this.Any(n => ids.Contains(n.Id));
        }

        /// <summary>
        /// Determines whether the collection contains a widget with the specified text.  The search uses the exact values (case sensitive).
        /// </summary>
        /// <param name="text">The text to search for.</param>
        /// <returns>True if a widget with exact text is found; otherwise, false.</returns>
        /// <remarks>Use the overload with the match parameter to specify a different search method.</remarks>
        public bool Contains(string text)
        {
            return this.Contains(text, StringMatch.Exact);
        }

        /// <summary>
        /// Determines whether the collection contains a widget with the specified text, using the specified matching method.
        /// </summary>
        /// <param name="text">The text to search for.</param>
        /// <param name="match">A StringMatch value that indicates the search method to use.</param>
        /// <returns>
        /// True if the text is found and the matching method is <b>StringMatch.Exact</b> or <b>StringMatch.Contains</b>, 
        /// or if the string starts with or ends with the specified value and the matching method is <b>StringMatch.StartsWith</b> 
        /// or <b>StringMatch.EndsWith</b>, respectively; otherwise, false.
        /// </returns>
        /// <remarks>Use this overload with <b>WidgetCollection.StringMatch.Regex</b> to search text specified as a regular expression pattern.</remarks>
        public bool Contains(string text, StringMatch match)
        {
            return StringMatcher.HasMatch(text, this.Select(n => n.Text), match, true);
        }

        /// <summary>
        /// Determines whether the collection contains a widget with the specified <b>Properties</b> value, using the exact value (case sensitive).
        /// </summary>
        /// <param name="propertyName">The property name to search for in the collection.</param>
        /// <param name="propertyValue">The value to search for in the specified property.</param>
        /// <returns>
        /// True if the widget collection contains a property with specific value; otherwise, false.
        /// </returns>
        /// <remarks>The <b>Widget.Properties</b> collection is case insensitive by property name, but the property
        /// value uses binary equality. The value comparison logic for this overload is same as
        /// <b>Contains(string, string, WidgetCollection.StringMatch.Exact)</b>.
        /// </remarks>
        public bool Contains(string propertyName, string propertyValue)
        {
            return this.Contains(propertyName, propertyValue, StringMatch.Exact);
        }

        /// <summary>
        /// Determines whether the collection contains a widget with the specified <b>Properties</b> value, using the specified matching method.
        /// </summary>
        /// <param name="propertyName">The property name to search for in the collection.</param>
        /// <param name="propertyValue">The value to search for in the specified property.</param>
        /// <param name="match">A StringMatch value that indicates the search method to use.</param>
        /// <returns>
        /// True if a widget with specified property value is found and the matching method is 
        /// <b>StringMatch.Exact</b> or <b>StringMatch.Contains</b>, or if the string starts with or ends with the specified 
        /// value and the matching method is <b>StringMatch.StartsWith</b> or <b>StringMatch.EndsWith</b>, respectively; 
        /// otherwise, false.
        /// </returns>
        /// <exception cref="ArgumentNullException">propertyName is null.</exception>
        /// <remarks>The <b>Widget.Properties</b> collection is case insensitive by property name, but the property
        /// value uses binary equality. The value comparison logic for this overload is same as
        /// <b>Find(string, string, WidgetCollection.StringMatch)</b>.
        /// </remarks>
        public bool Contains(string propertyName, string propertyValue, StringMatch match)
        {
            if (propertyName == null) {
                throw new ArgumentNullException("propertyName");
            }

            return StringMatcher.HasMatch(propertyValue, this.Select(n => n.Properties[propertyName]), match, true);
        }

        /// <summary>
        /// Searches for and returns the first widget in the collection with the specified <b>Id</b> property value.
        /// </summary>
        /// <param name="id">The <b>Id</b> property value to search for.</param>
        /// <returns>The first Widget that matches the conditions specified, or null if no such widget is found.</returns>
        /// <exception cref="WidgetMatchAmbiguityException">More than one widget was found that satisfied the conditions.</exception>
        public Widget Find(int id)
        {
            try {
                return this.SingleOrDefault(n => n.Id == id);
            }
            catch (InvalidOperationException) {
                throw new WidgetMatchAmbiguityException(string.Format("Multiple widgets found with id {0}.", id));
            }
        }

        /// <summary>
        /// Searches for and returns the first widget in the collection with one or more of the specified <b>Id</b> property values.
        /// </summary>
        /// <param name="ids">An array of <b>Id</b> property values to search for.</param>
        /// <returns>The first Widget that matches the conditions specified, or null if no such widget is found.</returns>
        /// <exception cref="ArgumentNullException">ids is null.</exception>
        /// <exception cref="WidgetMatchAmbiguityException">More than one widget was found that satisfied the conditions.</exception>
        public Widget Find(params int[] ids)
        {
            if (ids == null) {
                throw new ArgumentNullException("ids");
            }

            try {
                return this.SingleOrDefault(n => ids.Contains(n.Id));
            }
            catch (InvalidOperationException) {
                throw new WidgetMatchAmbiguityException("Multiple widgets found with ids in (" + string.Join(", ", ids) + ").");
            }
        }

        /// <summary>
        /// Searches for and returns the first widget in the collection with the specified text.  The search uses the
        /// exact values (case sensitive).
        /// </summary>
        /// <param name="text">The text to search for.</param>
        /// <returns>The first Widget that matches the conditions specified, or null if no such widget is found.</returns>
        /// <remarks>Use the overload with the match parameter to specify a different search method.</remarks>
        /// <exception cref="WidgetMatchAmbiguityException">More than one widget was found that satisfied the conditions.</exception>
        public Widget Find(string text)
        {
            try {
                return this.SingleOrDefault(n => StringMatcher.IsMatch(text, n.Text, StringMatch.Exact, true));
            }
            catch (InvalidOperationException) {
                throw new WidgetMatchAmbiguityException("Multiple widgets found with text '" + text + "'.");
            }
        }

        /// <summary>
        /// Searches for and returns the first Widget in the collection with the specified text, using the specified
        /// search method.
        /// </summary>
        /// <param name="text">The text to search for.</param>
        /// <param name="match">A StringMatch value that indicates the search method to use.</param>
        /// <returns>
        /// The first Widget that matches the conditions specified, or null if no such widget is found.
        /// </returns>
        /// <exception cref="WidgetMatchAmbiguityException">More than one widget was found that satisfied the conditions.</exception>
        /// <remarks>Use this overload with <b>WidgetCollection.StringMatch.Regex</b> to search text specified as a regular expression pattern.</remarks>
        public Widget Find(string text, StringMatch match)
        {
            try {
                return this.SingleOrDefault(n => StringMatcher.IsMatch(text, n.Text, match, true));
            }
            catch (InvalidOperationException) {
                throw new WidgetMatchAmbiguityException("Multiple widgets found with text matching '" + text + "'.");
            }
        }

        /// <summary>
        /// Searches for and returns the first Widget in the collection with a <b>Properties</b> value equal to the
        /// specified search value (case sensitive).
        /// </summary>
        /// <param name="propertyName">The property name to search for in the collection.</param>
        /// <param name="propertyValue">The property value to search for.</param>
        /// <returns>The first Widget that matches the conditions specified, or null if no such widget is found.</returns>
        /// <exception cref="WidgetMatchAmbiguityException">More than one widget was found that satisfied the conditions.</exception>
        /// <remarks>The <b>Widget.Properties</b> collection is case insensitive by property name, but the property
        /// value uses binary equality. The value comparison logic for this overload is same as
        /// <b>Find(string, string, WidgetCollection.StringMatch.Exact)</b>.
        /// </remarks>
        public Widget Find(string propertyName, string propertyValue)
        {
            if (propertyName == null) {
                throw new ArgumentNullException("propertyName");
            }

            try {
                return this.SingleOrDefault(n => StringMatcher.IsMatch(propertyValue, n.Properties[propertyName], StringMatch.Exact, true));
            }
            catch (InvalidOperationException) {
                throw new WidgetMatchAmbiguityException("Multiple widgets found with property " + propertyName + " = '" + propertyValue + "'.");
            }
        }

        /// <summary>
        /// Searches for and returns the first widget in the collection with a <b>Properties</b> value matching the
        /// specified search value, using the specified search method.
        /// </summary>
        /// <param name="propertyName">The property name to search for in the collection.</param>
        /// <param name="propertyValue">The property value to search for.</param>
        /// <param name="match">A StringMatch value that indicates the search method to use.</param>
        /// <returns>
        /// The first Widget that matches the conditions specified, or null if no such widget is found.
        /// </returns>
        /// <exception cref="ArgumentNullException">propertyName is null.</exception>
        /// <exception cref="WidgetMatchAmbiguityException">More than one widget was found that satisfied the conditions.</exception>
        /// <remarks>The <b>Widget.Properties</b> collection is case insensitive by property name, but the property
        /// value uses binary equality. The value comparison logic for this overload is same as
        /// <b>Find(string, string)</b>.
        /// </remarks>
        public Widget Find(string propertyName, string propertyValue, StringMatch match)
        {
            if (propertyName == null) {
                throw new ArgumentNullException("propertyName");
            }

            try {
                return this.SingleOrDefault(n => StringMatcher.IsMatch(propertyValue, n.Properties[propertyName], match, true));
            }
            catch (InvalidOperationException) {
                throw new WidgetMatchAmbiguityException("Multiple widgets found with property " + propertyName + " matching '" + propertyValue + "'.");
            }
        }

        /// <summary>
        /// Searches for and returns the first widget in the collection with the specified <b>WidgetType</b> property value and with a text value equal to the
        /// specified search value (case sensitive).
        /// </summary>
        /// <param name="type">The widget type to search for in the collection.</param>
        /// <param name="text">The property value to search for.</param>
        /// <returns>The first Widget that matches the conditions specified, or null if no such widget is found.</returns>
        /// <exception cref="WidgetMatchAmbiguityException">More than one widget was found that satisfied the conditions.</exception>
        public Widget Find(WidgetType type, string text)
        {
            try {
                return this.SingleOrDefault(n => n.WidgetType == type && StringMatcher.IsMatch(text, n.Text, StringMatch.Exact, true));
            }
            catch (InvalidOperationException) {
                throw new WidgetMatchAmbiguityException(string.Format("Multiple {0} widgets found with text '{1}'.", type, text));
            }
        }

        /// <summary>
        /// Searches for and returns the first widget in the collection with the specified <b>WidgetType</b> property value and with a text value matching the
        /// specified search value, using the specified search method.
        /// </summary>
        /// <param name="type">The widget type to search for in the collection.</param>
        /// <param name="text">The property value to search for.</param>
        /// <param name="match">A StringMatch value that indicates the search method to use.</param>
        /// <returns>
        /// The first Widget that matches the conditions specified, or null if no such widget is found.
        /// </returns>
        /// <exception cref="WidgetMatchAmbiguityException">More than one widget was found that satisfied the conditions.</exception>
        /// <remarks>Use this overload with <b>WidgetCollection.StringMatch.Regex</b> to search text specified as a regular expression pattern.</remarks>
        public Widget Find(WidgetType type, string text, StringMatch match)
        {
            try {
                return this.SingleOrDefault(n => n.WidgetType == type && StringMatcher.IsMatch(text, n.Text, match, true));
            }
            catch (InvalidOperationException) {
                throw new WidgetMatchAmbiguityException(string.Format("Multiple {0} widgets found with text matching '{1}'.", type, text));
            }
        }

        /// <summary>
        /// Searches for and returns the first widget in the collection with the specified <b>WidgetType</b> property value and with a property <b>Properties</b> value equal to the
        /// specified search value (case sensitive).
        /// </summary>
        /// <param name="type">The widget type to search for in the collection.</param>
        /// <param name="propertyName">The property name to search for in the collection.</param>
        /// <param name="propertyValue">The property value to search for.</param>
        /// <returns>The first Widget that matches the conditions specified, or null if no such widget is found.</returns>
        /// <exception cref="WidgetMatchAmbiguityException">More than one widget was found that satisfied the conditions.</exception>
        /// <remarks>The <b>Widget.Properties</b> collection is case insensitive by property name, but the property
        /// value uses binary equality. The value comparison logic for this overload is same as
        /// <b>Find(WidgetCollection.WidgetType, string, string, WidgetCollection.StringMatch.Exact)</b>.
        /// </remarks>
        public Widget Find(WidgetType type, string propertyName, string propertyValue)
        {
            if (propertyName == null) {
                throw new ArgumentNullException("propertyName");
            }

            try {
                return this.SingleOrDefault(n => n.WidgetType == type && StringMatcher.IsMatch(propertyValue, n.Properties[propertyName], StringMatch.Exact, true));
            }
            catch (InvalidOperationException) {
                throw new WidgetMatchAmbiguityException(string.Format("Multiple {0} widgets found with property {1} = '{2}'.", type, propertyName, propertyValue));
            }
        }

        /// <summary>
        /// Searches for and returns the first widget in the collection with the specified <b>WidgetType</b> property value and with a property <b>Properties</b> value matching the
        /// specified search value, using the specified search method.
        /// </summary>
        /// <param name="type">The widget type to search for in the collection.</param>
        /// <param name="propertyName">The property name to search for in the collection.</param>
        /// <param name="propertyValue">The property value to search for.</param>
        /// <param name="match">A StringMatch value that indicates the search method to use.</param>
        /// <returns>
        /// The first Widget that matches the conditions specified, or null if no such widget is found.
        /// </returns>
        /// <exception cref="ArgumentNullException">propertyName is null.</exception>
        /// <exception cref="WidgetMatchAmbiguityException">More than one widget was found that satisfied the conditions.</exception>
        /// <remarks>The <b>Widget.Properties</b> collection is case insensitive by property name, but the property
        /// value uses binary equality. The value comparison logic for this overload is same as
        /// <b>Find(WidgetCollection.WidgetType, string, string)</b>.
        /// </remarks>
        public Widget Find(WidgetType type, string propertyName, string propertyValue, StringMatch match)
        {
            if (propertyName == null) {
                throw new ArgumentNullException("propertyName");
            }

            try {
                return this.SingleOrDefault(n => n.WidgetType == type && StringMatcher.IsMatch(propertyValue, n.Properties[propertyName], match, true));
            }
            catch (InvalidOperationException) {
                throw new WidgetMatchAmbiguityException(string.Format("Multiple {0} widgets found with property {1} matching '{2}'.", type, propertyName, propertyValue));
            }
        }

        /// <summary>
        /// Searches for and returns the first Widget in the collection with the extended properties equal to the
        /// specified search value (case sensitive). Extedned properties are properties which are of the form "PP&lt;Value 
        /// contains a byte array ASCII string of an integer value&gt;PP&lt;PropertyName&gt;" Example WID key : 000041, Value: 
        /// PP5PRData, will be converted to PRData5 as a seperate entry to Widgetproperties collection
        /// </summary>
        /// <param name="propertyName">The property name to search for in the collection.</param>
        /// <param name="propertyValue">The property value to search for.</param>
        /// <returns>
        /// The first Widget that matches the conditions specified, or null if no such widget is found.
        /// </returns>
        /// <exception cref="ArgumentNullException">propertyName is null.</exception>
        /// <exception cref="WidgetMatchAmbiguityException">More than one widget was found that satisfied the conditions.</exception>
        /// <remarks>The <b>Widget.Properties</b> collection is case insensitive by property name, but the property
        /// value uses binary equality. The value comparison logic for this overload is same as
        /// <b>Find(string, string, WidgetCollection.StringMatch.Exact)</b>.
        /// </remarks>
        public Widget FindExtended(string propertyName, string propertyValue)
        {
            if (propertyName == null) {
                throw new ArgumentNullException("propertyName");
            }

            try {
                return this.SingleOrDefault(n => StringMatcher.HasMatch(propertyValue, n.Properties.GetPropertyArray(propertyName), StringMatch.Exact, true));
            }
            catch (InvalidOperationException) {
                throw new WidgetMatchAmbiguityException("Multiple widgets found with extended property " + propertyName + " = '" + propertyValue + "'.");
            }
        }

        /// <summary>
        /// Searches for and returns the first widget in the collection with the extended properties matching the
        /// specified search value, using the specified search method. Extedned properties are properties
        /// which are of the form "PP&lt;Value contains a byte array ASCII string of an integer value&gt;PP&lt;PropertyName&gt;" 
        /// Example WID key : 000041, Value: PP5PRData, will be converted to PRData5 as a seperate entry to Widgetproperties 
        /// collection
        /// </summary>
        /// <param name="propertyName">The property name to search for in the collection.</param>
        /// <param name="propertyValue">The property value to search for.</param>
        /// <param name="match">A StringMatch value that indicates the search method to use.</param>
        /// <returns>
        /// The first Widget that matches the conditions specified, or null if no such widget is found.
        /// </returns>
        /// <exception cref="ArgumentNullException">propertyName is null.</exception>
        /// <exception cref="WidgetMatchAmbiguityException">More than one widget was found that satisfied the conditions.</exception>
        /// <remarks>The <b>Widget.Properties</b> collection is case insensitive by property name, but the property
        /// value uses binary equality. The value comparison logic for this overload is same as
        /// <b>Find(string, string)</b>.
        /// </remarks>
        public Widget FindExtended(string propertyName, string propertyValue, StringMatch match)
        {
            if (propertyName == null) {
                throw new ArgumentNullException("propertyName");
            }

            try {
                return this.SingleOrDefault(n => StringMatcher.HasMatch(propertyValue, n.Properties.GetPropertyArray(propertyName), match, true));
            }
            catch (InvalidOperationException) {
                throw new WidgetMatchAmbiguityException("Multiple widgets found with extended property " + propertyName + " matching '" + propertyValue + "'.");
            }
        }

        /// <summary>
        /// Searches for and returns the first Widget in the collection with the specified WidgetType and with the
        /// extended properties equal to the specified search value (case sensitive)
        /// Extended properties are properties which are of the form "PP&lt;Value contains a byte array ASCII string of an integer value&gt;PP&lt;PropertyName&gt;" 
        /// Example WID key : 000041, Value: PP5PRData, will be converted to PRData5 as a seperate entry to Widgetproperties collection
        /// </summary>
        /// <param name="type">The Widget Type to search for in the collection.</param>
        /// <param name="propertyName">The property name to search for in the collection.</param>
        /// <param name="propertyValue">The property value to search for.</param>
        /// <returns>
        /// The first Widget that matches the conditions specified, or null if no such widget is found.
        /// </returns>
        /// <exception cref="ArgumentNullException">propertyName is null.</exception>
        /// <exception cref="WidgetMatchAmbiguityException">More than one widget was found that satisfied the conditions.</exception>
        /// <remarks>The <b>Widget.Properties</b> collection is case insensitive by property name, but the property
        /// value uses binary equality. The value comparison logic for this overload is same as
        /// <b>Find(WidgetCollection.WidgetType, string, string, WidgetCollection.StringMatch.Exact)</b>.
        /// </remarks>
        public Widget FindExtended(WidgetType type, string propertyName, string propertyValue)
        {
            if (propertyName == null) {
                throw new ArgumentNullException("propertyName");
            }

            try {
                return this.SingleOrDefault(n => n.WidgetType == type && StringMatcher.HasMatch(propertyValue, n.Properties.GetPropertyArray(propertyName), StringMatch.Exact, true));
            }
            catch (InvalidOperationException) {
                throw new WidgetMatchAmbiguityException(string.Format("Multiple {0} widgets found with extended property {1} = '{2}'.", type, propertyName, propertyValue));
            }
        }

        /// <summary>
        /// Searches for and returns the first widget in the collection with the specified WidgetType and with the
        /// extended properties matching the specified search value, using the specified search method.
        /// Extedned properties are properties which are of the form 
        /// "PP&lt;Value contains a byte array ASCII string of an integer value&gt;PP&lt;PropertyName&gt;" 
        /// Example WID key : 000041, Value: PP5PRData, will be converted to PRData5 as a seperate entry to Widgetproperties collection
        /// </summary>
        /// <param name="type">The Widget Type to search for in the collection.</param>
        /// <param name="propertyName">The property name to search for in the collection.</param>
        /// <param name="propertyValue">The property value to search for.</param>
        /// <param name="match">A StringMatch value that indicates the search method to use.</param>
        /// <returns>
        /// The first Widget that matches the conditions specified, or null if no such widget is found.
        /// </returns>
        /// <exception cref="ArgumentNullException">propertyName is null.</exception>
        /// <exception cref="WidgetMatchAmbiguityException">More than one widget was found that satisfied the conditions.</exception>
        /// <remarks>The <b>Widget.Properties</b> collection is case insensitive by property name, but the property
        /// value uses binary equality. The value comparison logic for this overload is same as
        /// <b>Find(WidgetCollection.WidgetType, string, string)</b>.
        /// </remarks>
        public Widget FindExtended(WidgetType type, string propertyName, string propertyValue, StringMatch match)
        {
            if (propertyName == null) {
                throw new ArgumentNullException("propertyName");
            }

            try {
                return this.SingleOrDefault(n => n.WidgetType == type && StringMatcher.HasMatch(propertyValue, n.Properties.GetPropertyArray(propertyName), match, true));
            }
            catch (InvalidOperationException) {
                throw new WidgetMatchAmbiguityException(string.Format("Multiple {0} widgets found with extended property {1} matching '{2}'.", type, propertyName, propertyValue));
            }
        }

        /// <summary>
        /// Searches for and returns a single widget in the collection associated with a text label widget, or using a text label widget as the reference point.
        /// </summary>
        /// <param name="text">The text to search for to identify the label.</param>
        /// <param name="types">A WidgetType enumeration that identifies the allowable widget types.</param>
        /// <returns>A single widget that is located to the immediate right of or below the widget identified by the specified text.</returns>
        /// <exception cref="WidgetMatchAmbiguityException">More than one widget was found that satisfied the conditions.</exception>
        /// <exception cref="WidgetNotFoundException">The label widget or the labeled widget was not found.</exception>
        public Widget FindByLabel(string text, params WidgetType[] types)
        {
            var labelWidget = this.Find(text);
            return labelWidget != null ? this.FindByLabel(labelWidget, types) : 
                                         throw new WidgetNotFoundException("Could not find label widget with text '" + text + "'.");
        }

        /// <summary>
        /// Searches for and returns a single widget in the collection associated with a text label widget, or using a text label widget as the reference point.
        /// Initially searches for the text label widget using the specified search method.
        /// </summary>
        /// <param name="text">The text to search for to identify the label.</param>
        /// <param name="match">A StringMatch value that indicates the search method to use to find the label widget.</param>
        /// <param name="types">A WidgetType enumeration that identifies the allowable widget types.</param>
        /// <returns>A single widget that is located to the immediate right of or below the widget identified by the specified text.</returns>
        /// <exception cref="WidgetMatchAmbiguityException">More than one widget was found that satisfied the conditions.</exception>
        /// <exception cref="WidgetNotFoundException">The label widget or the labeled widget was not found.</exception>
        public Widget FindByLabel(string text, StringMatch match, params WidgetType[] types)
        {
            var labelWidget = this.Find(text, match);
            return labelWidget != null ? this.FindByLabel(labelWidget, types) : 
                                         throw new WidgetNotFoundException("Could not find label widget with text matching '" + text + "'.");
        }

        /// <summary>
        /// Searches for and returns a single widget in the collection associated with a text label widget, or using a text label widget as the reference point.        
        /// </summary>
        /// <param name="propertyName">The property name to search for in the collection. </param>
        /// <param name="propertyValue">The property value to search for in the specified property.</param>
        /// <param name="types">A WidgetType enumeration that identifies the allowable widget types.</param>
        /// <returns>A single widget that is located to the immediate right of or below the widget identified by the specified property value.</returns>
        /// <exception cref="WidgetMatchAmbiguityException">More than one widget was found that satisfied the conditions.</exception>
        /// <exception cref="WidgetNotFoundException">The label widget or the labeled widget was not found.</exception>
        public Widget FindByLabel(string propertyName, string propertyValue, params WidgetType[] types)
        {
            var labelWidget = this.Find(propertyName, propertyValue);
            return labelWidget != null ? this.FindByLabel(labelWidget, types) : 
                                         throw new WidgetNotFoundException("Could not find label widget with " + propertyName + " = '" + propertyValue + "'.");
        }

        /// <summary>
        /// Searches for and returns a single widget in the collection associated with a text label widget, or using a text label widget as the reference point.
        /// Initially searches for the text label widget using the specified search method.
        /// </summary>
        /// <param name="propertyName">The property name to search for in the collection. </param>
        /// <param name="propertyValue">The property value to search for in the specified property.</param>
        /// <param name="match">A StringMatch value that indicates the search method to use to find the label widget.</param>
        /// <param name="types">A WidgetType enumeration that identifies the allowable widget types.</param>
        /// <returns>A single widget that is located to the immediate right of or below the widget identified by the specified property value.</returns>
        /// <exception cref="WidgetMatchAmbiguityException">More than one widget was found that satisfied the conditions.</exception>
        /// <exception cref="WidgetNotFoundException">The label widget or the labeled widget was not found.</exception>
        public Widget FindByLabel(string propertyName, string propertyValue, StringMatch match, params WidgetType[] types)
        {
            var labelWidget = this.Find(propertyName, propertyValue, match);
            return labelWidget != null ? this.FindByLabel(labelWidget, types) : 
                                         throw new WidgetNotFoundException("Could not find label widget with " + propertyName + " matching '" + propertyValue + "'.");
        }

        /// <summary>
        /// Searches for and returns a single widget in the collection associated with a text label widget, or using a text label widget as the reference point.
        /// </summary>
        /// <param name="labelWidget">A Widget that can be used as a label for another widget (for example, static text).</param>
        /// <param name="types">A WidgetType enumeration that identifies the allowable widget types.</param>
        /// <returns>A single widget that is located to the immediate right of or below the widget specified in the labelWidget parameter.</returns>
        /// <exception cref="WidgetNotFoundException">No widget of the allowable types was found.</exception>
        public Widget FindByLabel(Widget labelWidget, params WidgetType[] types)
        {
            if (labelWidget == null) {
                throw new ArgumentNullException("labelWidget");
            }

            if (types == null) {
                throw new ArgumentNullException("types");
            }

            const int Tolerance = 5;            // allow a margin of error because labels are often automatically created with widget's top left point as Y+1, X+1

            var result = (
                from widget in this
                where types.Contains(widget.WidgetType) && labelWidget.Location.Y <= widget.Location.Y + Tolerance && labelWidget.Location.X <= widget.Location.X + Tolerance
                orderby widget.Location.Y + widget.Location.X
                select widget
                ).ToList();

            return result.Any() ? result.First() : throw new WidgetNotFoundException(string.Format("Could not find {0} widget labeled by {1}", string.Join("/", types), labelWidget));
        }

        /// <summary>
        /// Returns a new WidgetCollection limited to widgets of a particular type.
        /// </summary>
        /// <param name="type">WidgetType that identifies the widget type.</param>
        /// <returns>A new WidgetCollection containing only those widgets with the specified WidgetType</returns>
        public WidgetCollection OfType(WidgetType type)
        {
            return new WidgetCollection((
                from widget in this
                where widget.WidgetType == type
                select widget
                ).ToList());
        }

        /// <summary>
        /// Returns a new WidgetCollection limited to widgets of multiple types.
        /// </summary>
        /// <param name="types">An array of WidgetTypes that identify the widget types.</param>
        /// <returns>A new WidgetCollection containing only those widgets found in the specified WidgetTypes</returns>
        /// <exception cref="ArgumentNullException">types is null.</exception>
        public WidgetCollection OfType(params WidgetType[] types)
        {
            if (types == null) {
                throw new ArgumentNullException("types");
            }

            return new WidgetCollection((
                from widget in this
                where types.Contains(widget.WidgetType)
                select widget
                ).ToList());
        }

        /// <summary>
        /// Returns a new WidgetCollection of widgets excluding widgets of a particular type.
        /// </summary>
        /// <param name="type">WidgetType that identifies the widget type.</param>
        /// <returns>A new WidgetCollection containing only those widgets that do not have the specified WidgetType</returns>
        public WidgetCollection NotOfType(WidgetType type)
        {
            return new WidgetCollection((
                from widget in this
                where widget.WidgetType != type
                select widget
                ).ToList());
        }

        /// <summary>
        /// Returns a new WidgetCollection of widgets of all widget types, except widgets for the specified widget types.
        /// </summary>
        /// <param name="types">An array of WidgetTypes that identify the widget types.</param>
        /// <returns>A new WidgetCollection containing only those widgets that do not have the any of the specified WidgetTypes.</returns>
        /// <exception cref="ArgumentNullException">types is null.</exception>
        public WidgetCollection NotOfType(params WidgetType[] types)
        {
            if (types == null) {
                throw new ArgumentNullException("types");
            }

            return new WidgetCollection((
                from widget in this
                where !types.Contains(widget.WidgetType)
                select widget
                ).ToList());
        }

        /// <summary>
        /// Returns a new WidgetCollection limited to widgets in a particular state.
        /// </summary>
        /// <param name="state">A WidgetState enumeration value identifying the state to retrieve widgets for.</param>
        /// <returns>A new WidgetCollection containing widgets in the specified state.</returns>
        public WidgetCollection InState(WidgetState state)
        {
            return new WidgetCollection((
                from widget in this
                where widget.State == state
                select widget
                ).ToList());
        }

        /// <summary>
        /// Returns a new WidgetCollection limited to widgets in multiple states.
        /// </summary>
        /// <param name="states">An array of WidgetState enumeration values that identify the states desired.</param>
        /// <returns>A new WidgetCollection containing only those widgets in any of the specified states.</returns>
        /// <exception cref="ArgumentNullException">states is null.</exception>
        public WidgetCollection InState(params WidgetState[] states)
        {
            if (states == null) {
                throw new ArgumentNullException("states");
            }

            return new WidgetCollection((
                from widget in this
                where states.Contains(widget.State)
                select widget
                ).ToList());
        }

        /// <summary>
        /// Returns a new WidgetCollection of widgets not in the specified state.
        /// </summary>
        /// <param name="state">WidgetState that identifies the state to exclude.</param>
        /// <returns>A new WidgetCollection containing only those widgets not in the specified WidgetState</returns>
        public WidgetCollection NotInState(WidgetState state)
        {
            return new WidgetCollection((
                from widget in this
                where widget.State != state
                select widget
                ).ToList());
        }

        /// <summary>
        /// Returns a new WidgetCollection of widgets of all states, except widgets in the specified states.
        /// </summary>
        /// <param name="states">An array of WidgetState enumeration values that identify the states to exclude.</param>
        /// <returns>A new WidgetCollection containing only those widgets that are not in any of the specified states.</returns>
        /// <exception cref="ArgumentNullException">states is null.</exception>
        public WidgetCollection NotInState(params WidgetState[] states)
        {
            if (states == null) {
                throw new ArgumentNullException("states");
            }

            return new WidgetCollection((
                from widget in this
                where !states.Contains(widget.State)
                select widget
                ).ToList());
        }
    }
}
