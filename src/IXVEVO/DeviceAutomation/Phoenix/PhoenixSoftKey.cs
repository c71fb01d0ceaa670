/*
 * Lists soft keys tagged with ButtonName text. Back, Cancel, Left and Right share PhoenixHardKey's
 * text but not its numbers: soft Back is 2, which is hard Cancel.
 */
namespace IXVEVO.DeviceAutomation.Phoenix
{
    /// <summary>
    /// Soft keys of the control panel.
    /// </summary>
    public enum PhoenixSoftKey
    {
        [ButtonName("HOME")]
        Home = 0,
        [ButtonName("HELP")]
        Help = 1,
        [ButtonName("BACK")]
        Back = 2,
        [ButtonName("CANCEL")]
        Cancel = 3,
        [ButtonName("LEFT ARROW")]
        Left = 4,
        [ButtonName("RIGHT ARROW")]
        Right = 5
    }
}
