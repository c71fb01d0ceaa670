using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;

namespace IXVEVO.DeviceAutomation.Oz
{
    /// <summary>
    /// Represents a collection of all of the information about a widget.
    /// </summary>
    [DebuggerDisplay("Count = {" + nameof(Count) + "}")]
    public sealed class WidgetProperties
    {
        /// <summary>
        /// A dictionary that contains all of the properties of a given widget.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.RootHidden)]
        readonly Dictionary<string, string> _properties;
        
        /// <summary>
        /// Initializes a new instance of the <see cref="WidgetProperties"/> class.
        /// </summary>
        internal WidgetProperties()
        {
            // Property names are matched without regard to case, so "State" and "state" refer to
            // the same entry.
            this._properties = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="WidgetProperties"/> class with a full set of data.
        /// </summary>
        internal WidgetProperties(string data) : this()
        {
            // Only parts with exactly one '=' are kept. Empty parts and parts with several '=' are
            // skipped. A repeated name keeps its last value.
            var lib = data.Split(';');
            foreach (var mol in lib) {
                var propValArray = mol.Split('=');
                if (propValArray.Length == 2) {
                    // This finds the first comma, and everything after it is kept. For example,
                    // "Pa=14,5370161" stores "5370161". With no comma, IndexOf returns -1, so the
                    // whole value is kept.
                    var lastCommaIndex = propValArray[1].IndexOf(',');
                    this._properties[propValArray[0]] = propValArray[1].Substring(lastCommaIndex + 1);
                }
            }
        }

        /// <summary>
        /// Gets the value associated with the property with the given name.
        /// </summary>
        /// <param name="property">The property to get</param>
        public string this[string property]
        {
            get
            {
                // A missing name yields null rather than throwing. Callers that match on values
                // therefore see null for widgets lacking the property.
                if (!this._properties.TryGetValue(property, out string value)) {
                    value = null;
                }

                return value;
            }
        }

        /// <summary>
        /// Gets the number of properties stored in this data structure.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        public int Count
        {
            get
            {
                return this._properties.Count;
            }
        }

        /// <summary>
        /// Gets the names of the available properties.
        /// </summary>
        /// <value>A list of property names found in this <see cref="WidgetProperties"/>.</value>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        public IEnumerable<string> Names
        {
            get
            {
                return this._properties.Keys;
            }
        }

        /// <summary>
        /// Check if the WidgetProperties contains the data with the given name.
        /// </summary>
        public bool Contains(string property)
        {
            return this._properties.ContainsKey(property);
        }

        /// <summary>
        /// Gets the values of the extended data with the given name.
        /// </summary>
        /// <remarks>
        /// Extended data is stored as multiple properties ending with a number.  The values are returned ordered by property name.
        /// </remarks>
        public IEnumerable<string> GetPropertyArray(string propertyNameBase)
        {
            // Trailing digits are stripped before comparing, so "PRData5" and a bare "PRData" both
            // match the base "PRData". The names are sorted as strings with the default comparer,
            // not numerically, so "PRData10" sorts before "PRData2".
            return from name in this.Names where name.TrimEnd("1234567890".ToArray()).Equals(propertyNameBase, StringComparison.OrdinalIgnoreCase) orderby name select this._properties[name];
        }
    }
}
