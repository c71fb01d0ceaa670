namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Version of the screen information format.
    /// </summary>
    public enum ScreenInfoVersion
    {
        /// <summary>
        /// V1 has value 0 and V2 value 1, not matching their names.
        /// </summary>
        V1 = 0,
        V2 = 1
    }
}
