using System;

namespace IXVEVO.DeviceAutomation.Oz
{
    /// <summary>
    /// A widget state attribute.  Defines the state of a widget, as reported by the device using SNMP.
    /// </summary>
    [AttributeUsage(AttributeTargets.Field, Inherited = false, AllowMultiple = false)]
    sealed class WidgetStateAttribute : Attribute
    {
        /// <summary>
        /// The state name.
        /// </summary>
        public string State { get; }

        /// <summary>
        /// Used internally only to create a <see cref="WidgetStateAttribute"/> for the provided state name.
        /// </summary>
        public WidgetStateAttribute(string state)
        {
            // The name is stored as given, and Equals compares it without regard to case.
            this.State = state;
        }

        /// <summary>
        /// Checks to see if this specified state matches the given state.
        /// </summary>
        /// <returns>True if the state names match.</returns>
        public bool Equals(string state)
        {
            // The comparison is ordinal and ignores case. Two nulls compare equal.
            return string.Equals(state, this.State, StringComparison.OrdinalIgnoreCase);
        }
    }
}
