namespace IXVEVO.DeviceAutomation.Dune
{
    /// <summary>
    /// Marks the control panel types a <see cref="DuneDevice"/> can have; callers tell them apart
    /// by their concrete type.
    /// </summary>
    public interface IDuneControlPanel
    {
    }
}
