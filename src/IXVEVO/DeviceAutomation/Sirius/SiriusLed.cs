/*
 * Lists control panel LEDs numbered 0 to 11; the first six share names and numbers with
 * SiriusSoftKey.
 */
namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// LEDs of the control panel.
    /// </summary>
    public enum SiriusLed
    {
        Home = 0,
        Help = 1,
        Back = 2,
        Cancel = 3,
        Left = 4,
        Right = 5,
        Power = 6,
        Ready = 7,
        Error = 8,
        Wireless = 9,
        MassStorage = 10,
        ePrint = 11
    }
}
