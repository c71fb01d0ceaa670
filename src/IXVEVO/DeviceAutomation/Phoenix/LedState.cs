/*
 * Holds one LED's id, state and blink rate, read from the integer attributes of an XML element.
 */
using System.Diagnostics;
using System.Xml.Linq;

namespace IXVEVO.DeviceAutomation.Phoenix
{
    [DebuggerDisplay("Id = {Id,nq}, State = {State,nq}, BlinkRate = {BlinkRate,nq}")]
    public sealed class LedState
    {
        public int Id { get; }

        public int State { get; }

        public int BlinkRate { get; }

        internal LedState(XElement ledStateXml)
        {
            // A missing attribute yields -1; non-integer text makes the cast throw
            // FormatException.
            Id = (int?)ledStateXml.Attribute("id") ?? -1;
            State = (int?)ledStateXml.Attribute("state") ?? -1;
            BlinkRate = (int?)ledStateXml.Attribute("blinkRate") ?? -1;
        }
    }
}
