namespace IXVEVO.DeviceAutomation.Jedi
{
    /// <summary>
    /// Non-printing characters that can be typed on a Jedi control panel.
    /// </summary>
    public enum SpecialCharacter
    {
        Escape,
        Backspace,
        Tab,
        Enter,
        UpArrow,
        DownArrow,
        LeftArrow,
        RightArrow
    }
}
