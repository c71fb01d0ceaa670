namespace IXVEVO.DeviceAutomation.Tooling
{
    /// <summary>
    /// State of a device connection.
    /// </summary>
    public enum ConnectionState
    {
        /// <summary>
        /// Connected is 0, so an unset ConnectionState is Connected, not Disconnected.
        /// </summary>
        Connected = 0,
        Connecting = 1,
        Disconnected = 2,
        Disconnecting = 3
    }
}
