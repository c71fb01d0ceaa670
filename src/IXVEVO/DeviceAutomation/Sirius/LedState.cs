namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// State of a control panel LED.
    /// </summary>
    public enum LedState
    {
        /// <summary>
        /// Off is 0, so an unset LedState is Off.
        /// </summary>
        Off = 0,
        Blinking = 1,
        On = 2
    }
}
