/*
 * Lists hard-key codes with fixed, non-contiguous values. None is 0, the value of an unset field.
 */
namespace IXVEVO.DeviceAutomation.Oz
{
    /// <summary>
    /// Hard keys of the control panel.
    /// </summary>
    public enum OzHardKey
    {
        None = 0,
        Start = 129,
        Cancel = 130,
        Reset = 131,
        Clear = 132,
        Select = 133,
        Return = 135,
        Down = 136,
        Up = 137,
        Menu = 138,
        Status = 151,
        Sleep = 152,
        Pound = 163,
        Star = 170,
        /// <summary>
        /// The digit keys run consecutively, so digit n is 176 + n; for example, Number7 = 183.
        /// </summary>
        Number0 = 176,
        Number1 = 177,
        Number2 = 178,
        Number3 = 179,
        Number4 = 180,
        Number5 = 181,
        Number6 = 182,
        Number7 = 183,
        Number8 = 184,
        Number9 = 185
    }
}
