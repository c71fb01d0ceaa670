using System;
using System.ComponentModel;
using System.Linq;
using System.Reflection;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// Converts enum values to and from the text of their <see cref="DescriptionAttribute"/>.
    /// </summary>
    public static class EnumExtensions
    {
        /// <summary>
        /// Gets the description of an enum value: its <see cref="DescriptionAttribute"/> text, or
        /// its name when it has none.
        /// </summary>
        /// <param name="value">The enum value.</param>
        /// <returns>The description.</returns>
        public static string GetDescription(this Enum value)
        {
            var name = value.ToString();
            var field = value.GetType().GetField(name);
            return field?.GetCustomAttribute<DescriptionAttribute>()?.Description ?? name;
        }

        /// <summary>
        /// Gets the enum value whose description (see <see cref="GetDescription"/>) is the
        /// specified text.
        /// </summary>
        /// <typeparam name="T">The enum type.</typeparam>
        /// <param name="description">The description.</param>
        /// <param name="ignoreCase">Whether to compare without regard to case.</param>
        /// <returns>The first value with that description.</returns>
        /// <exception cref="ArgumentException">No value of <typeparamref name="T"/> has that description.</exception>
        public static T GetByDescription<T>(this string description, bool ignoreCase) where T : struct
        {
            var comparison = ignoreCase ? StringComparison.OrdinalIgnoreCase : StringComparison.Ordinal;
            foreach (var value in Enum.GetValues(typeof(T)).Cast<Enum>())
            {
                if (string.Equals(value.GetDescription(), description, comparison))
                    return (T)(object)value;
            }

            throw new ArgumentException($"No {typeof(T).Name} value has the description '{description}'.", nameof(description));
        }
    }
}
