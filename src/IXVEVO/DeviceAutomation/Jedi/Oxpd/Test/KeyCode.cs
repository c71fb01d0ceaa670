/*
 * Lists the keys the test service can press, numbered 0 to 14 without gaps. XmlSerializer writes
 * an enum by its member name, so the names, not the numbers, are what go on the wire.
 */
using System;
using System.Xml.Serialization;

namespace IXVEVO.DeviceAutomation.Jedi.Oxpd.Test
{
    /// <summary>
    /// Keys that can be pressed through the OXPd test service.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14")]
    [XmlRoot(Namespace = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14")]
    public enum KeyCode
    {
        EscKey = 0,
        BackspaceKey = 1,
        TabKey = 2,
        EnterKey = 3,
        UpArrowKey = 4,
        DownArrowKey = 5,
        LeftArrowKey = 6,
        RightArrowKey = 7,
        StartKey = 8,
        ResetKey = 9,
        StopKey = 10,
        BackKey = 11,
        HelpKey = 12,
        MenuKey = 13,
        OKKey = 14
    }
}
