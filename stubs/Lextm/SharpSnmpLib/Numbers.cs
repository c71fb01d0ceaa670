// Stand-in replacement for the SNMP library (only the members this project calls).
using System.Globalization;

namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// INTEGER.
    /// </summary>
    public sealed class Integer32 : SimpleData
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="Integer32"/> class.
        /// </summary>
        /// <param name="value">Value.</param>
        public Integer32(int value) : base(SnmpType.Integer32, Ber.Signed(value)) { }

        internal Integer32(byte[] content) : base(SnmpType.Integer32, content) { }

        /// <summary>
        /// Returns the value.
        /// </summary>
        public int ToInt32() => (int)Ber.ToSigned(Content);

        /// <summary>
        /// Returns the value as text.
        /// </summary>
        public override string ToString() => ToInt32().ToString(CultureInfo.InvariantCulture);
    }

    /// <summary>
    /// Base of the unsigned 32-bit types.
    /// </summary>
    public abstract class Unsigned32 : SimpleData
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="Unsigned32"/> class.
        /// </summary>
        protected Unsigned32(SnmpType type, byte[] content) : base(type, content) { }

        /// <summary>
        /// Returns the value.
        /// </summary>
        public uint ToUInt32() => (uint)Ber.ToUnsigned(Content);

        /// <summary>
        /// Returns the value as text.
        /// </summary>
        public override string ToString() => ToUInt32().ToString(CultureInfo.InvariantCulture);
    }

    /// <summary>
    /// Counter32.
    /// </summary>
    public sealed class Counter32 : Unsigned32
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="Counter32"/> class.
        /// </summary>
        /// <param name="value">Value.</param>
        public Counter32(uint value) : base(SnmpType.Counter32, Ber.Unsigned(value)) { }

        internal Counter32(byte[] content) : base(SnmpType.Counter32, content) { }
    }

    /// <summary>
    /// Gauge32.
    /// </summary>
    public sealed class Gauge32 : Unsigned32
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="Gauge32"/> class.
        /// </summary>
        /// <param name="value">Value.</param>
        public Gauge32(uint value) : base(SnmpType.Gauge32, Ber.Unsigned(value)) { }

        internal Gauge32(byte[] content) : base(SnmpType.Gauge32, content) { }
    }

    /// <summary>
    /// TimeTicks (hundredths of a second).
    /// </summary>
    public sealed class TimeTicks : Unsigned32
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="TimeTicks"/> class.
        /// </summary>
        /// <param name="value">Value.</param>
        public TimeTicks(uint value) : base(SnmpType.TimeTicks, Ber.Unsigned(value)) { }

        internal TimeTicks(byte[] content) : base(SnmpType.TimeTicks, content) { }
    }

    /// <summary>
    /// Counter64.
    /// </summary>
    public sealed class Counter64 : SimpleData
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="Counter64"/> class.
        /// </summary>
        /// <param name="value">Value.</param>
        public Counter64(ulong value) : base(SnmpType.Counter64, Ber.Unsigned(value)) { }

        internal Counter64(byte[] content) : base(SnmpType.Counter64, content) { }

        /// <summary>
        /// Returns the value.
        /// </summary>
        public ulong ToUInt64() => Ber.ToUnsigned(Content);

        /// <summary>
        /// Returns the value as text.
        /// </summary>
        public override string ToString() => ToUInt64().ToString(CultureInfo.InvariantCulture);
    }
}
