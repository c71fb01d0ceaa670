/*
 * Translates Windows Forms key codes and control characters into SpecialKey values for the eight
 * keys in its map. Any other key maps to SpecialKey.None.
 */
using System.Collections.Generic;
using System.Windows.Forms;

namespace IXVEVO.DeviceAutomation.Visor
{
    internal static class SpecialKeyHelper
    {
        private static readonly Dictionary<Keys, SpecialKey> _keysMap = new Dictionary<Keys, SpecialKey>
        {
            [Keys.Escape] = SpecialKey.Escape,
            [Keys.Back] = SpecialKey.Backspace,
            [Keys.Tab] = SpecialKey.Tab,
            [Keys.Return] = SpecialKey.Enter,
            [Keys.Up] = SpecialKey.Up,
            [Keys.Down] = SpecialKey.Down,
            [Keys.Left] = SpecialKey.Left,
            [Keys.Right] = SpecialKey.Right,
        };

        public static SpecialKey GetSpecialKey(this Keys key)
        {
            if (!_keysMap.TryGetValue(key, out SpecialKey specialKey))
            {
                return SpecialKey.None;
            }
            return specialKey;
        }

        public static bool IsSpecialKey(this char character)
        {
            // The char is cast to its numeric key code. '\r' is 13, which is Keys.Return and so
            // Enter, while the arrow codes 37 to 40 are printable characters and fail IsControl.
            return char.IsControl(character) && ((Keys)character).GetSpecialKey() != SpecialKey.None;
        }
    }
}
