namespace IXVEVO.DeviceAutomation.Phoenix
{
    /// <summary>
    /// Hard keys of the control panel.
    /// </summary>
    public enum PhoenixHardKey
    {
        /// <summary>
        /// Each key's ButtonName differs from its member name, e.g. LEFT ARROW for Left.
        /// </summary>
        [ButtonName("OK")]
        Ok = 0,
        [ButtonName("BACK")]
        Back = 1,
        [ButtonName("CANCEL")]
        Cancel = 2,
        [ButtonName("LEFT ARROW")]
        Left = 3,
        [ButtonName("RIGHT ARROW")]
        Right = 4
    }
}
