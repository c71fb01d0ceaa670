namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// Where the value of an element on the Omni control panel is read from.
    /// </summary>
    public enum OmniPropertyType
    {
        Attribute,
        Css,
        Property
    }
}
