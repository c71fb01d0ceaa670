/*
 * Lists soft keys whose SiriusPayload attribute holds each key's lowercase text. Numbers 0 to 5
 * match the PhoenixSoftKey members of the same names.
 */
namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Soft keys of the control panel.
    /// </summary>
    public enum SiriusSoftKey
    {
        [SiriusPayload("home")]
        Home = 0,
        [SiriusPayload("help")]
        Help = 1,
        [SiriusPayload("back")]
        Back = 2,
        [SiriusPayload("cancel")]
        Cancel = 3,
        [SiriusPayload("left")]
        Left = 4,
        [SiriusPayload("right")]
        Right = 5
    }
}
