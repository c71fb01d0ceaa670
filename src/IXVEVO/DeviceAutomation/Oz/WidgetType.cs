/*
 * Lists widget kinds numbered 0 to 24 without gaps, with Unknown at 0, so an unset WidgetType
 * reads as Unknown. Unlike WidgetState, no member carries an attribute.
 */
namespace IXVEVO.DeviceAutomation.Oz
{
    /// <summary>
    /// Type of a widget.
    /// </summary>
    public enum WidgetType
    {
        Unknown = 0,
        Button = 1,
        ServiceButton = 2,
        RadioButton = 3,
        ToggleButton = 4,
        CheckWellsButton = 5,
        ScrollButton = 6,
        IconButton = 7,
        StickyButton = 8,
        Text = 9,
        Prompt = 10,
        StringBox = 11,
        ScrollTextBox = 12,
        EditBox = 13,
        Tab = 14,
        TitledGroup = 15,
        JobListItem = 16,
        HelpListItem = 17,
        SuppliesItem = 18,
        InputPreviewIcon = 19,
        OutputPreviewIcon = 20,
        Animation = 21,
        SpeedDialItem = 22,
        UIWBorder = 23,
        /// <summary>
        /// New members appended after UIWPanel leave all existing numbers unchanged.
        /// </summary>
        UIWPanel = 24
    }
}
