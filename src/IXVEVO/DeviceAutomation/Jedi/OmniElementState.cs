namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// States an element on the Omni control panel can be checked for.
    /// </summary>
    public enum OmniElementState
    {
        ActiveElement,
        Constrained,
        Disabled,
        Enabled,
        Exists,
        Hidden,
        Locked,
        Selected,
        Useable,
        VisibleCompletely,
        VisiblePartially
    }
}
