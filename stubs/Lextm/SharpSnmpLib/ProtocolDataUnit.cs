// Stand-in replacement for the SNMP library (only the members this project calls).
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Lextm.SharpSnmpLib
{
    /// <summary>
    /// A v1/v2c PDU. For GetBulk the error status and error index carry non-repeaters and max-repetitions.
    /// </summary>
    internal sealed class ProtocolDataUnit : ISnmpPdu
    {
        public ProtocolDataUnit(SnmpType type, int requestId, int errorStatus, int errorIndex, IList<Variable> variables)
        {
            TypeCode = type;
            RequestId = new Integer32(requestId);
            ErrorStatus = new Integer32(errorStatus);
            ErrorIndex = new Integer32(errorIndex);
            Variables = variables;
        }

        public SnmpType TypeCode { get; }

        public Integer32 RequestId { get; }

        public Integer32 ErrorStatus { get; }

        public Integer32 ErrorIndex { get; }

        public IList<Variable> Variables { get; }

        public void AppendBytesTo(Stream stream)
        {
            var bindings = Variables.Select(n => Ber.Sequence(SnmpType.Sequence, new ISnmpData[] { n.Id, n.Data }))
                .SelectMany(n => n).ToArray();
            using (var content = new MemoryStream())
            {
                RequestId.AppendBytesTo(content);
                ErrorStatus.AppendBytesTo(content);
                ErrorIndex.AppendBytesTo(content);
                Ber.Write(content, SnmpType.Sequence, bindings);
                Ber.Write(stream, TypeCode, content.ToArray());
            }
        }

        /// <summary>Reads a PDU at <paramref name="offset"/>.</summary>
        public static ProtocolDataUnit Decode(byte[] buffer, ref int offset)
        {
            var content = Ber.Read(buffer, ref offset, out var type);
            var position = 0;
            var requestId = ((Integer32)Ber.Decode(content, ref position)).ToInt32();
            var errorStatus = ((Integer32)Ber.Decode(content, ref position)).ToInt32();
            var errorIndex = ((Integer32)Ber.Decode(content, ref position)).ToInt32();
            var bindings = Ber.Read(content, ref position, out _);
            var variables = new List<Variable>();
            for (position = 0; position < bindings.Length;)
            {
                var binding = Ber.Read(bindings, ref position, out _);
                var inner = 0;
                var id = (ObjectIdentifier)Ber.Decode(binding, ref inner);
                variables.Add(new Variable(id, Ber.Decode(binding, ref inner)));
            }

            return new ProtocolDataUnit(type, requestId, errorStatus, errorIndex, variables);
        }

        public override string ToString() => $"{TypeCode} {RequestId}";
    }
}
