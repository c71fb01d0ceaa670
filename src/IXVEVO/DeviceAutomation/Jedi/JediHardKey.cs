namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// Hard keys of a Jedi control panel that can be pressed through the OXPd test service.
    /// </summary>
    public enum JediHardKey
    {
        Menu,
        Ok,
        Up,
        Down,
        Back,
        Stop,
        Help,
        Reset,
        Start
    }
}
