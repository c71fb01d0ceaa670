namespace IXVEVO.DeviceAutomation.Jedi.Oxpd.Test
{
    /// <summary>
    /// Loading state of the device browser, sent by member name.
    /// </summary>
    public enum BrowserState
    {
        Idle,
        Loading
    }
}
