namespace IXVEVO.DeviceAutomation.Visor
{
    /// <summary>
    /// Special keys that can be sent to a device.
    /// </summary>
    internal enum SpecialKey
    {
        /// <summary>
        /// None is 0, so default(SpecialKey) is None rather than a real key.
        /// </summary>
        None = 0,
        Home = 1,
        Back = 2,
        Cancel = 3,
        Help = 4,
        Escape = 5,
        Backspace = 6,
        Tab = 7,
        Enter = 8,
        Up = 9,
        Down = 10,
        Left = 11,
        Right = 12
    }
}
