namespace IXVEVO.DeviceAutomation.Visor
{
    /// <summary>
    /// Icon shown with a status message.
    /// </summary>
    internal enum StatusIcon
    {
        /// <summary>
        /// Ok is 0, so default(StatusIcon) is Ok, not Info.
        /// </summary>
        Ok = 0,
        Warning = 1,
        Error = 2,
        Info = 3
    }
}
