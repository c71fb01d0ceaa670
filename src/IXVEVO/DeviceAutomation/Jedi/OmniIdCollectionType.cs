namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// Which element ids are collected for an element selector on the Omni control panel.
    /// </summary>
    public enum OmniIdCollectionType
    {
        Self,
        Children,
        Descendants,
        Selected
    }
}
