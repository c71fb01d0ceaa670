namespace IXVEVO.DeviceAutomation
{
    using System;
    using System.Diagnostics;
    using System.Globalization;
    using System.Linq;
    using Lextm.SharpSnmpLib;

    /// <summary>
    ///     Represents an individual OID and its value.
    /// </summary>
    [DebuggerDisplay("Id: {" + nameof(Oid) + ",nq}; Data: {" + nameof(Value) + "}")]
    public class SnmpOidValue
    {
        internal Variable SnmpVariable { get; }

        /// <summary>
        ///     Gets the OID.
        /// </summary>
        public string Oid { get; }

        /// <summary>
        ///     Gets the OID value.
        /// </summary>
        public object Value { get; }

        /// <summary>
        ///     Gets the type of value.
        /// </summary>
        /// <value>
        ///     One of the <see cref="SnmpType" /> constants.
        /// </value>
        public int ValueType => (int)SnmpVariable.Data.TypeCode;

        /// <summary>
        ///     Initializes a new instance of the <see cref="SnmpOidValue" /> class.
        /// </summary>
        /// <param name="oid">The OID.</param>
        public SnmpOidValue(string oid)
            : this(CreateVariable(oid, new Null()))
        {
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="SnmpOidValue" /> class.
        /// </summary>
        /// <param name="oid">The OID.</param>
        /// <param name="value">The value.</param>
        public SnmpOidValue(string oid, string value)
            : this(CreateVariable(oid, new OctetString(value)))
        {
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="SnmpOidValue" /> class.
        /// </summary>
        /// <param name="oid">The OID.</param>
        /// <param name="value">The value.</param>
        public SnmpOidValue(string oid, int value)
            : this(CreateVariable(oid, new Integer32(value)))
        {
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="SnmpOidValue" /> class.
        /// </summary>
        /// <param name="oid">The OID.</param>
        /// <param name="value">The value.</param>
        /// <param name="snmpType">One of the <see cref="SnmpType" /> constants.</param>
        public SnmpOidValue(string oid, object value, int snmpType)
            : this(CreateVariable(oid, value, snmpType))
        {
        }

        /// <summary>
        /// Every public constructor ends here, so Oid and Value are always fixed once from the
        /// wrapped variable and stay in line with it.
        /// </summary>
        internal SnmpOidValue(Variable variable)
        {
            SnmpVariable = variable ?? throw new ArgumentNullException("variable");
            Oid = variable.Id.ToString();
            Value = ExtractSnmpValue(variable);
        }

        private static Variable CreateVariable(string oid, ISnmpData data)
        {
            var variable = new Variable(new ObjectIdentifier(oid), data);
            return variable;
        }

        private static Variable CreateVariable(string oid, object data, int snmpType)
        {
            // The int is cast without a range check. A number that is not a named SnmpType reaches
            // the default branch and throws.
            var dataType = (SnmpType)snmpType;

            Variable variable;

            switch (dataType)
            {
                case SnmpType.Integer32:

                    // Invariant number formatting means a string such as "1,000" is parsed the
                    // same way on every machine culture. Overflow or a bad format makes Convert
                    // throw.
                    variable = CreateVariable(oid, new Integer32(Convert.ToInt32(data,
                       NumberFormatInfo.InvariantInfo)));
                    break;

                case SnmpType.Counter32:

                    variable = CreateVariable(oid, new Counter32(Convert.ToUInt32(data,
                       NumberFormatInfo.InvariantInfo)));
                    break;

                case SnmpType.Counter64:

                    variable = CreateVariable(oid, new Counter64(Convert.ToUInt64(data,
                       NumberFormatInfo.InvariantInfo)));
                    break;

                case SnmpType.Gauge32:

                    variable = CreateVariable(oid, new Gauge32(Convert.ToUInt32(data,
                       NumberFormatInfo.InvariantInfo)));
                    break;

                case SnmpType.TimeTicks:

                    variable = CreateVariable(oid, new TimeTicks(Convert.ToUInt32(data,
                       NumberFormatInfo.InvariantInfo)));
                    break;

                case SnmpType.Null:

                    variable = CreateVariable(oid, new Null());
                    break;

                case SnmpType.OctetString:


                    // A byte array is stored as raw octets. Any other value, including null, is
                    // turned into text first.
                    if (data is byte[] value)
                    {
                        variable = CreateVariable(oid, new OctetString(value));
                    }
                    else
                    {
                        variable = CreateVariable(oid, new OctetString(data?.ToString()));
                    }

                    break;

                case SnmpType.ObjectIdentifier:

                    variable = CreateVariable(oid, new ObjectIdentifier(data?.ToString()));
                    break;

                case SnmpType.IPAddress:

                    variable = CreateVariable(oid, new IP(data?.ToString()));
                    break;

                default:
                    throw new ArgumentException(string.Format("Specified SNMP type {0} is not supported.",
                       snmpType), nameof(snmpType));
            }

            return variable;
        }

        /// <summary>
        /// Numeric SNMP types become boxed CLR numbers, Null becomes a null reference, and every
        /// other type becomes its string form.
        /// </summary>
        private static object ExtractSnmpValue(Variable variable)
        {
            object value;
            switch (variable.Data.TypeCode)
            {
                case SnmpType.Integer32:

                    value = (variable.Data as Integer32).ToInt32();
                    break;

                case SnmpType.Counter32:

                    value = (variable.Data as Counter32).ToUInt32();
                    break;

                case SnmpType.Counter64:

                    value = (variable.Data as Counter64).ToUInt64();
                    break;

                case SnmpType.Gauge32:

                    value = (variable.Data as Gauge32).ToUInt32();
                    break;

                case SnmpType.TimeTicks:

                    value = (variable.Data as TimeTicks).ToUInt32();
                    break;

                case SnmpType.Null:

                    value = null;
                    break;

                default:

                    value = variable.Data?.ToString();
                    break;
            }

            return value;
        }

        /// <summary>
        ///     Returns a <see cref="System.String" /> that represents the value of the current
        ///     <see cref="SnmpOidValue" />.
        /// </summary>
        /// <returns>A string that represents the current object.</returns>
        public override string ToString()
        {
            var snmpData = SnmpVariable.Data;

            string value;
            switch (snmpData.TypeCode)
            {
                case SnmpType.Null:
                    value = null;
                    break;

                case SnmpType.OctetString:
                    // Only the first two raw bytes are tested. If either is a control byte (top
                    // three bits clear) or has the high bit set, the value is treated as binary,
                    // and the first two characters of its text form are dropped.
                    var bytes = ((OctetString)snmpData).GetRaw().Take(2).ToArray();

                    // A value shorter than two bytes is never treated as binary, so Substring(2)
                    // cannot run on a string that is too short.
                    var containsBinaryIndicator = bytes.Length == 2
                                                  && bytes.Any(n => (n & 0xE0) == 0 || (n & 0x80) == 0x80);
                    if (containsBinaryIndicator)
                    {
                        value = snmpData.ToString().Substring(2);
                    }
                    else
                    {
                        value = snmpData.ToString();
                    }

                    break;

                default:
                    value = snmpData.ToString();
                    break;
            }

            return value;
        }

        /// <summary>
        ///     Converts the value to the specified type.
        /// </summary>
        /// <typeparam name="T">A primitive type.</typeparam>
        /// <returns>A T value whose type is the specified value.</returns>
        public T ToType<T>()
           where T : struct
        {
            var type = typeof(T);
            T value;
            // An enum target does not throw on an undefined value. It returns default(T), which is
            // usually the member with value 0.
            if (type.IsEnum)
            {
                // Enum.IsDefined needs Value to be of the enum's type or underlying type, so a
                // numeric Value, such as a UInt32 Counter32 value, is first turned into the enum.
                var enumValue = Value == null || Value is string ? Value : Enum.ToObject(type, Value);
                value = enumValue != null && Enum.IsDefined(type, enumValue)
                    ? (T)Enum.ToObject(type, enumValue)
                    : default(T);
            }
            else
            {
                // A null Value, which comes from an SNMP Null, makes ChangeType throw for a value
                // type.
                value = (T)Convert.ChangeType(Value, type, CultureInfo.InvariantCulture);
            }

            return value;
        }

        /// <summary>
        ///     Convert the OID to the underlying byte array.
        /// </summary>
        /// <returns>
        ///     Returns a byte array starting after
        ///     the type and length bytes.
        /// </returns>
        public byte[] ToBytes()
        {
            // The skipped bytes are the encoded type and length header. A length of 128 or more
            // takes extra length bytes, whose count is in the low bits of the first length byte.
            var raw = SnmpVariable.Data.ToBytes();
            var headerLength = (raw[1] & 0x80) == 0 ? 2 : 2 + (raw[1] & 0x7F);
            var bytes = raw.Skip(headerLength).ToArray();
            return bytes;
        }
    }
}
