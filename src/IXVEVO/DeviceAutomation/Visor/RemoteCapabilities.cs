using System;

namespace IXVEVO.DeviceAutomation.Visor
{
    /// <summary>
    /// Remote operations supported by a device.
    /// </summary>
    [Flags]
    internal enum RemoteCapabilities
    {
        None = 0,
        PressScreen = 1,
        SwipeScreen = 2,
        /// <summary>
        /// PressAndSwipeScreen is 3, the combination PressScreen | SwipeScreen, not a separate bit.
        /// </summary>
        PressAndSwipeScreen = 3,
        TypeOnKeyboard = 4,
        Reboot = 8
    }
}
