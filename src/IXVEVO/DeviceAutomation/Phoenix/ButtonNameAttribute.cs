/*
 * Tags enum fields with a button name and reads it back by finding the enum member named by the
 * value's ToString.
 */
using System;
using System.Linq;
using System.Reflection;

namespace IXVEVO.DeviceAutomation.Phoenix
{
    [AttributeUsage(AttributeTargets.Field, Inherited = false, AllowMultiple = false)]
    internal sealed class ButtonNameAttribute : Attribute
    {
        public string ButtonName { get; }

        public ButtonNameAttribute(string buttonName)
        {
            ButtonName = buttonName;
        }

        public static string GetButtonName(Enum value)
        {
            var memberInfo = value.GetType().GetMember(value.ToString()).First();
            // Null when the member lacks the attribute; a value with no named member makes First
            // throw instead.
            var result = memberInfo.GetCustomAttribute<ButtonNameAttribute>()?.ButtonName;
            return result;
        }
    }
}
