// Stand-in replacement for the SNMP library (only the members this project calls).
using System;
using System.Collections.Generic;
using System.IO;

namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// BER encoding and decoding helpers.
    /// </summary>
    internal static class Ber
    {
        public static void Write(Stream stream, SnmpType type, byte[] content)
        {
            stream.WriteByte((byte)type);
            if (content.Length < 0x80)
            {
                stream.WriteByte((byte)content.Length);
            }
            else
            {
                var length = Unsigned((ulong)content.Length);
                var start = length[0] == 0 ? 1 : 0;
                stream.WriteByte((byte)(0x80 | (length.Length - start)));
                stream.Write(length, start, length.Length - start);
            }

            stream.Write(content, 0, content.Length);
        }

        public static byte[] Sequence(SnmpType type, IEnumerable<ISnmpData> items)
        {
            using (var content = new MemoryStream())
            using (var stream = new MemoryStream())
            {
                foreach (var item in items)
                    item.AppendBytesTo(content);
                Write(stream, type, content.ToArray());
                return stream.ToArray();
            }
        }

        /// <summary>Minimal two's complement octets.</summary>
        public static byte[] Signed(long value)
        {
            var bytes = new List<byte>();
            do
            {
                bytes.Insert(0, (byte)value);
                value >>= 8;
            } while (!((value == 0 && (bytes[0] & 0x80) == 0) || (value == -1 && (bytes[0] & 0x80) != 0)));

            return bytes.ToArray();
        }

        /// <summary>Minimal octets of an unsigned value, with a leading zero when the top bit is set.</summary>
        public static byte[] Unsigned(ulong value)
        {
            var bytes = new List<byte>();
            do
            {
                bytes.Insert(0, (byte)value);
                value >>= 8;
            } while (value != 0);

            if ((bytes[0] & 0x80) != 0)
                bytes.Insert(0, 0);
            return bytes.ToArray();
        }

        public static long ToSigned(byte[] content)
        {
            long value = (content.Length > 0 && (content[0] & 0x80) != 0) ? -1 : 0;
            foreach (var b in content)
                value = (value << 8) | b;
            return value;
        }

        public static ulong ToUnsigned(byte[] content)
        {
            ulong value = 0;
            foreach (var b in content)
                value = (value << 8) | b;
            return value;
        }

        /// <summary>Reads one TLV at <paramref name="offset"/> and moves past it.</summary>
        public static byte[] Read(byte[] buffer, ref int offset, out SnmpType type)
        {
            type = (SnmpType)buffer[offset++];
            int length = buffer[offset++];
            if ((length & 0x80) != 0)
            {
                var count = length & 0x7F;
                length = 0;
                for (var i = 0; i < count; i++)
                    length = (length << 8) | buffer[offset++];
            }

            var content = new byte[length];
            Array.Copy(buffer, offset, content, 0, length);
            offset += length;
            return content;
        }

        /// <summary>Reads one data value at <paramref name="offset"/> and moves past it.</summary>
        public static ISnmpData Decode(byte[] buffer, ref int offset)
        {
            var content = Read(buffer, ref offset, out var type);
            switch (type)
            {
                case SnmpType.Integer32: return new Integer32(content);
                case SnmpType.OctetString: return new OctetString(content);
                case SnmpType.Null: return new Null();
                case SnmpType.ObjectIdentifier: return new ObjectIdentifier(content);
                case SnmpType.IPAddress: return new IP(content);
                case SnmpType.Counter32: return new Counter32(content);
                case SnmpType.Gauge32: return new Gauge32(content);
                case SnmpType.TimeTicks: return new TimeTicks(content);
                case SnmpType.Counter64: return new Counter64(content);
                case SnmpType.NoSuchObject: return new NoSuchObject();
                case SnmpType.NoSuchInstance: return new NoSuchInstance();
                case SnmpType.EndOfMibView: return new EndOfMibView();
                default: throw new InvalidDataException($"Unsupported SNMP type 0x{(int)type:X2}.");
            }
        }
    }
}
