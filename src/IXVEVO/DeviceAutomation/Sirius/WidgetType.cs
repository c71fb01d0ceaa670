/*
 * Lists widget kinds numbered 0 to 44 without gaps, with Unknown at 0, so an unset value reads as
 * Unknown. Unlike WidgetAction, no member carries a SiriusPayload attribute. This enum shares its
 * name with the Oz WidgetType but differs in members and numbers: Button is 2 here and 1 there.
 */
namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Type of a widget.
    /// </summary>
    public enum WidgetType
    {
        Unknown = 0,
        Widget = 1,
        Button = 2,
        SingleLineEditBox = 3,
        MultiLineEditBox = 4,
        StaticText = 5,
        Icon = 6,
        SlideBar = 7,
        CheckBox = 8,
        RadioButton = 9,
        BackgroundImage = 10,
        Status = 11,
        Dashboard = 12,
        IPEntry = 13,
        Popup = 14,
        FrameItem = 15,
        SegmentedButton = 16,
        DialVkb = 17,
        S12Vkb = 18,
        VkbButton = 19,
        FooterButton = 20,
        GroupView = 21,
        Shortcut = 22,
        TextView = 23,
        RectItem = 24,
        AlertDialog = 25,
        ApplicationHeader = 26,
        ApplicationFooter = 27,
        Toolbar = 28,
        MixedTextView = 29,
        MessageView = 30,
        List = 31,
        Table = 32,
        Footer = 33,
        Header = 34,
        SpinBox = 35,
        Keyboard = 36,
        Keypad = 37,
        MediaPlayer = 38,
        Animation = 39,
        Crop = 40,
        Grid = 41,
        InkLevel = 42,
        Menu = 43,
        Preview = 44
    }
}
