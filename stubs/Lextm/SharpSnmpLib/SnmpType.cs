// Stand-in replacement for the SNMP library (only the members this project calls).
namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// SNMP data and PDU types; each value is its BER tag.
    /// </summary>
    public enum SnmpType
    {
        /// <summary>INTEGER.</summary>
        Integer32 = 0x02,
        /// <summary>OCTET STRING.</summary>
        OctetString = 0x04,
        /// <summary>NULL.</summary>
        Null = 0x05,
        /// <summary>OBJECT IDENTIFIER.</summary>
        ObjectIdentifier = 0x06,
        /// <summary>SEQUENCE.</summary>
        Sequence = 0x30,
        /// <summary>IpAddress.</summary>
        IPAddress = 0x40,
        /// <summary>Counter32.</summary>
        Counter32 = 0x41,
        /// <summary>Gauge32.</summary>
        Gauge32 = 0x42,
        /// <summary>TimeTicks.</summary>
        TimeTicks = 0x43,
        /// <summary>Counter64.</summary>
        Counter64 = 0x46,
        /// <summary>noSuchObject (v2c).</summary>
        NoSuchObject = 0x80,
        /// <summary>noSuchInstance (v2c).</summary>
        NoSuchInstance = 0x81,
        /// <summary>endOfMibView (v2c).</summary>
        EndOfMibView = 0x82,
        /// <summary>GetRequest-PDU.</summary>
        GetRequestPdu = 0xA0,
        /// <summary>GetNextRequest-PDU.</summary>
        GetNextRequestPdu = 0xA1,
        /// <summary>Response-PDU.</summary>
        ResponsePdu = 0xA2,
        /// <summary>SetRequest-PDU.</summary>
        SetRequestPdu = 0xA3,
        /// <summary>GetBulkRequest-PDU.</summary>
        GetBulkRequestPdu = 0xA5
    }
}
