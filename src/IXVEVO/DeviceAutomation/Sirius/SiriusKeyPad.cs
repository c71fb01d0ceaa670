/*
 * Lists the ten numeric keypad keys, each tagged through SiriusPayload with the text of its digit.
 */
namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Numeric keypad keys of the control panel.
    /// </summary>
    public enum SiriusKeyPad
    {
        /// <summary>
        /// For each member, the payload text, the digit in its name and its numeric value agree, so
        /// casting 7 gives Number7.
        /// </summary>
        [SiriusPayload("0")]
        Number0 = 0,
        [SiriusPayload("1")]
        Number1 = 1,
        [SiriusPayload("2")]
        Number2 = 2,
        [SiriusPayload("3")]
        Number3 = 3,
        [SiriusPayload("4")]
        Number4 = 4,
        [SiriusPayload("5")]
        Number5 = 5,
        [SiriusPayload("6")]
        Number6 = 6,
        [SiriusPayload("7")]
        Number7 = 7,
        [SiriusPayload("8")]
        Number8 = 8,
        [SiriusPayload("9")]
        Number9 = 9
    }
}
