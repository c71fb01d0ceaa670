/*
 * Translates the panel's special keys into the key values of several target key sets, one fixed
 * table per set. Each table is a KeyMap filled by an object initializer when the static class is
 * first used. KeyMap returns null for a special key its table lacks, so a caller can tell "no such
 * key here" from a real value.
 */
using System.Collections.Generic;
using IXVEVO.DeviceAutomation.Jedi;
using IXVEVO.DeviceAutomation.Oz;
using IXVEVO.DeviceAutomation.Phoenix;
using IXVEVO.DeviceAutomation.Sirius;

namespace IXVEVO.DeviceAutomation.Visor
{
    /// <summary>
    /// Maps panel special keys to the keys of each device family.
    /// </summary>
    internal static class KeyMaps
    {
        /// <summary>
        /// Left and Right have no entry, so indexing with them yields null. Home, Cancel and Enter
        /// map to keys of other names (Menu, Stop, Ok).
        /// </summary>
        public static readonly KeyMap<JediHardKey> JediHardKeys = new KeyMap<JediHardKey>
        {
            [SpecialKey.Home] = JediHardKey.Menu,
            [SpecialKey.Back] = JediHardKey.Back,
            [SpecialKey.Cancel] = JediHardKey.Stop,
            [SpecialKey.Help] = JediHardKey.Help,
            [SpecialKey.Enter] = JediHardKey.Ok,
            [SpecialKey.Up] = JediHardKey.Up,
            [SpecialKey.Down] = JediHardKey.Down
        };

        /// <summary>
        /// Holds the only entries in this class for Escape, Backspace and Tab. It has no Home,
        /// Back, Help or Cancel.
        /// </summary>
        public static readonly KeyMap<SpecialCharacter> SpecialCharacters = new KeyMap<SpecialCharacter>
        {
            [SpecialKey.Escape] = SpecialCharacter.Escape,
            [SpecialKey.Backspace] = SpecialCharacter.Backspace,
            [SpecialKey.Tab] = SpecialCharacter.Tab,
            [SpecialKey.Enter] = SpecialCharacter.Enter,
            [SpecialKey.Up] = SpecialCharacter.UpArrow,
            [SpecialKey.Down] = SpecialCharacter.DownArrow,
            [SpecialKey.Left] = SpecialCharacter.LeftArrow,
            [SpecialKey.Right] = SpecialCharacter.RightArrow
        };

        /// <summary>
        /// Help, Left and Right are absent here, unlike in the Jedi table.
        /// </summary>
        public static readonly KeyMap<OzHardKey> OzHardKeys = new KeyMap<OzHardKey>
        {
            [SpecialKey.Home] = OzHardKey.Menu,
            [SpecialKey.Back] = OzHardKey.Return,
            [SpecialKey.Cancel] = OzHardKey.Cancel,
            [SpecialKey.Enter] = OzHardKey.Select,
            [SpecialKey.Up] = OzHardKey.Up,
            [SpecialKey.Down] = OzHardKey.Down
        };

        /// <summary>
        /// Has Left and Right but no Enter, Up or Down, the reverse of the hard key tables.
        /// </summary>
        public static readonly KeyMap<PhoenixSoftKey> PhoenixSoftKeys = new KeyMap<PhoenixSoftKey>
        {
            [SpecialKey.Home] = PhoenixSoftKey.Home,
            [SpecialKey.Help] = PhoenixSoftKey.Help,
            [SpecialKey.Back] = PhoenixSoftKey.Back,
            [SpecialKey.Cancel] = PhoenixSoftKey.Cancel,
            [SpecialKey.Left] = PhoenixSoftKey.Left,
            [SpecialKey.Right] = PhoenixSoftKey.Right
        };

        /// <summary>
        /// Same six special keys as the Phoenix table, each mapped to the key of the same name.
        /// </summary>
        public static readonly KeyMap<SiriusSoftKey> SiriusSoftKeys = new KeyMap<SiriusSoftKey>
        {
            [SpecialKey.Home] = SiriusSoftKey.Home,
            [SpecialKey.Help] = SiriusSoftKey.Help,
            [SpecialKey.Back] = SiriusSoftKey.Back,
            [SpecialKey.Cancel] = SiriusSoftKey.Cancel,
            [SpecialKey.Left] = SiriusSoftKey.Left,
            [SpecialKey.Right] = SiriusSoftKey.Right
        };
    }

    /// <summary>
    /// Map from special keys to one family's keys; an unmapped key reads as null.
    /// </summary>
    internal sealed class KeyMap<T> where T : struct
    {
        /// <summary>
        /// One value per special key; assigning the same key again replaces the earlier value.
        /// </summary>
        private readonly Dictionary<SpecialKey, T> _map = new Dictionary<SpecialKey, T>();

        public T? this[SpecialKey specialKey]
        {
            // A missing key gives null rather than default(T), so an absent entry is not mistaken
            // for T's zero value.
            get => _map.TryGetValue(specialKey, out T key) ? key : (T?)null;
            // value.Value throws when null is assigned, so an entry cannot be cleared through the
            // indexer.
            set => _map[specialKey] = value.Value;
        }

        public bool IsMapped(SpecialKey specialKey)
        {
            // True exactly when the indexer would return a non-null value.
            return _map.ContainsKey(specialKey);
        }
    }
}
