using System;
using System.Linq;
using System.Reflection;

namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// A custom attribute that allows enum values to be tailored with a string payload.
    /// </summary>
    [AttributeUsage(AttributeTargets.Field, Inherited = false, AllowMultiple = false)]
    internal sealed class SiriusPayloadAttribute : Attribute
    {
        /// <summary>
        /// Gets the payload associated with the enum value.
        /// </summary>
        public string Payload { get; }

        /// <summary>
        /// Initializes a new instance of the <see cref="SiriusPayloadAttribute"/> class.
        /// </summary>
        /// <param name="payload"></param>
        public SiriusPayloadAttribute(string payload)
        {
            // A null payload is accepted and is returned as null by GetPayloadString.
            Payload = payload;
        }

        /// <summary>
        /// Gets the specified value's payload string.
        /// </summary>
        /// <param name="value">The value to retrieve the payload for.</param>
        /// <returns>The string payload attached to the specified value.</returns>
        public static string GetPayloadString(Enum value)
        {
            // The lookup uses the enum's name, so a combined flag value or an undefined number
            // such as (MyEnum)99 yields no member, and First then throws
            // InvalidOperationException.
            var fieldInfo = value.GetType().GetMember(value.ToString()).First();
            var attribute = fieldInfo.GetCustomAttribute<SiriusPayloadAttribute>();
            // A member without the attribute returns null rather than throwing.
            return attribute?.Payload;
        }
    }
}
