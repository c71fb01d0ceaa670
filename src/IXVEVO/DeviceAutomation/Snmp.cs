using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Diagnostics;
using Lextm.SharpSnmpLib;
using Lextm.SharpSnmpLib.Messaging;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// Represents an SNMP communication context for devices.
    /// </summary>
    [DebuggerDisplay("Address = {" + nameof(Address) + "}")]
    public sealed partial class Snmp
    {
        private readonly VersionCode _version = VersionCode.V2;
        private readonly Lazy<IPEndPoint> _endpoint;

        /// <summary>
        /// Gets the address of the device this connection is using.
        /// </summary>
        public string Address { get; }

        /// <summary>
        /// Gets or sets the SNMP community name for the connection.
        /// </summary>
        public string CommunityName { get; set; } = "public";

        /// <summary>
        /// Gets or sets the SNMP request timeout for the connection.
        /// </summary>
        public TimeSpan Timeout { get; set; } = TimeSpan.FromSeconds(5);

        /// <summary>
        /// Gets or sets the number of times to retry a request in the event of a timeout or exception.
        /// </summary>
        public int Retries { get; set; } = 2;

        /// <summary>
        /// Initializes a new instance of the <see cref="Snmp"/> class using the specified communications provider.
        /// </summary>
        /// <param name="address">The address of the device to communicate with.</param>
        public Snmp(string address) : this(new DeviceNetworkAddress(address)) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="Snmp"/> class using the specified communications provider.
        /// </summary>
        /// <param name="address">The address of the device to communicate with.</param>
        public Snmp(IPAddress address) : this(new DeviceNetworkAddress(address)) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="Snmp"/> class using the specified communications provider.
        /// </summary>
        /// <param name="address">The address of the device to communicate with.</param>
        /// <param name="forceSnmpV1">A value indicating whether to use SNMP version 1 regardless of device setting.</param>
        public Snmp(string address, bool forceSnmpV1) : this(new DeviceNetworkAddress(address), forceSnmpV1) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="Snmp"/> class using the specified communications provider.
        /// </summary>
        /// <param name="address">The address of the device to communicate with.</param>
        /// <param name="forceSnmpV1">A value indicating whether to use SNMP version 1 regardless of device setting.</param>
        public Snmp(IPAddress address, bool forceSnmpV1) : this(new DeviceNetworkAddress(address), forceSnmpV1) { }

        internal Snmp(DeviceNetworkAddress address)
        {
            Address = address?.StringAddress ?? throw new ArgumentNullException(nameof(address));
            _endpoint = new Lazy<IPEndPoint>(() => CreateIPEndpoint(address));
        }

        internal Snmp(DeviceNetworkAddress address, bool forceSnmpV1) : this(address)
        {
            if (forceSnmpV1)
                _version = VersionCode.V1;
        }

        private static IPEndPoint CreateIPEndpoint(DeviceNetworkAddress address)
        {
            var ipAddress = address.IPAddress;
            if (ipAddress == null)
            {
                if (!IPAddress.TryParse(address.StringAddress, out ipAddress))
                {
                    ipAddress = Dns.GetHostEntry(address.StringAddress).AddressList
                        .First(n => n.AddressFamily == AddressFamily.InterNetwork);
                }
            }

            return new IPEndPoint(ipAddress, 161);
        }

        /// <summary>
        /// Determines whether two Oid strings point to the same item.
        /// </summary>
        /// <param name="oid1">The first Oid to compare.</param>
        /// <param name="oid2">The second Oid to compare.</param>
        /// <returns>True if both Oids point to the same item; otherwise, false.</returns>
        public static bool AreEquivalent(string oid1, string oid2)
        {
            var oid = new ObjectIdentifier(oid1);
            var other = new ObjectIdentifier(oid2);
            return oid == other;
        }

        /// <summary>
        /// Gets the value at the specified SNMP OID.
        /// </summary>
        /// <param name="oid">The Oid of the value to get.</param>
        /// <returns>The string result from the request.</returns>
        /// <exception cref="SnmpException">An error occurred in the request.</exception>
        public string Get(string oid)
        {
            return Get(new[] { oid }).First();
        }

        /// <summary>
        /// Gets the values at the specified SNMP OIDs.
        /// </summary>
        /// <param name="oids">The Oids of the value to get.</param>
        /// <returns>The string responses from the request.</returns>
        /// <exception cref="SnmpException">An error occurred in the request.</exception>
        public IEnumerable<string> Get(IEnumerable<string> oids)
        {
            return SnmpGet(new SnmpOidValues(oids)).ToStrings();
        }

        /// <summary>
        /// Gets the value at the specified SNMP OID.
        /// </summary>
        /// <typeparam name="T">The type of value to request.</typeparam>
        /// <param name="oid">The Oid of the value to get.</param>
        /// <returns>The result from the request as the specified type.</returns>
        /// <exception cref="SnmpException">An error occurred in the request.</exception>
        public T Get<T>(string oid) where T : struct
        {
            return Get<T>(new[] { oid }).First();
        }

        /// <summary>
        /// Gets the values at the specified SNMP OIDs.
        /// </summary>
        /// <typeparam name="T">The type of value to request.</typeparam>
        /// <param name="oids">The Oids of the value to get.</param>
        /// <returns>The responses from the request as the specified type.</returns>
        /// <exception cref="SnmpException">An error occurred in the request.</exception>
        public IEnumerable<T> Get<T>(IEnumerable<string> oids) where T : struct
        {
            return SnmpGet(new SnmpOidValues(oids)).ToTypes<T>();
        }

        /// <summary>
        /// Gets the raw value at the specified SNMP OID.
        /// </summary>
        /// <param name="oid">The Oid of the value to get.</param>
        /// <returns>The raw response from the request.</returns>
        public SnmpOidValue GetRaw(string oid)
        {
            return GetRaw(new[] { oid }).First();
        }

        /// <summary>
        /// Gets the raw values at the specified SNMP OIDs.
        /// </summary>
        /// <param name="oids">The Oids of the value to get.</param>
        /// <returns>The raw responses from the request.</returns>
        public IEnumerable<SnmpOidValue> GetRaw(IEnumerable<string> oids)
        {
            return SnmpGet(new SnmpOidValues(oids));
        }

        /// <summary>
        /// Sets the value at the specified SNMP OID.
        /// </summary>
        /// <param name="oid">The Oid of the value to set.</param>
        /// <param name="value">The value to set.</param>
        /// <returns>The result of the request.</returns>
        public SnmpOidValue Set(string oid, string value)
        {
            return Set(new SnmpOidValue(oid, value));
        }

        /// <summary>
        /// Sets the value at the specified SNMP OID.
        /// </summary>
        /// <param name="oid">The Oid of the value to set.</param>
        /// <param name="value">The value to set.</param>
        public SnmpOidValue Set(string oid, int value)
        {
            return Set(new SnmpOidValue(oid, value));
        }

        /// <summary>
        /// Sets the specified SNMP OID.
        /// </summary>
        /// <param name="value">The OID value to set.</param>
        /// <returns>The result of the request.</returns>
        public SnmpOidValue Set(SnmpOidValue value)
        {
            return Set(new[] { value }).First();
        }

        /// <summary>
        /// Sets the values at the specified SNMP OIDs.
        /// </summary>
        /// <param name="values">The OIDs to set.</param>
        /// <returns>The result of the requests.</returns>
        public IEnumerable<SnmpOidValue> Set(IEnumerable<SnmpOidValue> values)
        {
            return SnmpSet(new SnmpOidValues(values));
        }

        /// <summary>
        /// Gets the next OID after the specified OID.
        /// </summary>
        /// <param name="oid">The OID to request the next OID from.</param>
        /// <returns>The value of the requested next OID.</returns>
        public SnmpOidValue GetNext(string oid)
        {
            return SnmpGetNext(new SnmpOidValues(new[] { oid })).First();
        }

        /// <summary>
        /// Gets the bulk response of the specified OIDs.
        /// </summary>
        /// <param name="nonRepeaters">This is the number of bindings for non-repeating variables. The values retrieved are the same as with
        /// the GetNextRequest operation. This must not exceed the number of bindings in the variable-bindings list. If this number is
        /// zero (0) then no non-repeating variables are present in the variable-bindings list (and then the number of non-repeating variables,
        /// N, is equal to zero (0)).</param>
        /// <param name="maxRepetitions">This specifies the number of variable bindings (R) requested to be returned in the Response-PDU.</param>
        /// <param name="oids">The oids to perform the bulk walk request on.</param>
        /// <returns>The OIDs returned from the bulk request.</returns>
        public IEnumerable<SnmpOidValue> GetBulk(int nonRepeaters, int maxRepetitions, IEnumerable<string> oids)
        {
            if (_version == VersionCode.V1)
                throw new InvalidOperationException("Cannot perform a GetBulk operation using SNMP v1.");

            return SnmpGetBulk(nonRepeaters, maxRepetitions, new SnmpOidValues(oids));
        }

        /// <summary>
        /// Walks the specified OIDs and returns the values of all OIDs underneath.
        /// </summary>
        /// <param name="oid">The OID to walk.</param>
        /// <returns>The OIDs of all OIDs underneath the specified OID.</returns>
        public IEnumerable<SnmpOidValue> Walk(string oid)
        {
            return Walk(oid, 50);
        }

        /// <summary>
        /// Walks the specified OIDs and returns the values of all OIDs underneath.
        /// </summary>
        /// <param name="oid">The OID to walk.</param>
        /// <param name="maxRepetitions">
        /// This parameter is ignored when performing a ´Walk´ operation using SNMP version 1. If not using SNMP version 1,
        /// this specifies the number of variable bindings (R) requested to be returned in the Response-PDU.
        /// </param>
        /// <returns>The OIDS of all OIDs underneath the specified OID.</returns>
        public IEnumerable<SnmpOidValue> Walk(string oid, int maxRepetitions)
        {
            var snmpOid = new SnmpOidValue(oid);

            if (_version != VersionCode.V1)
            {
                try
                {
                    return SnmpBulkWalk(snmpOid, maxRepetitions);
                }
                catch (SnmpException)
                {
                }
                catch (ArgumentException)
                {
                }
            }

            return SnmpWalk(snmpOid);
        }

        /// <summary>
        /// Gets the full SNMP string stream value from the specified OID.
        /// Will attempt to use ´GetBulk´ if available on the device, otherwise it uses ´Walk´.
        /// </summary>
        /// <param name="oid">The OID to get the stream value from.</param>
        /// <param name="checkOid">
        /// The OID which will be used to check for the end of the stream. This OID must immedeately follow
        /// the stream in the walk sequence. If it is within the stream, the walk will terminate early and return incomplete information.
        /// </param>
        /// <returns>The stream value.</returns>
        /// <exception cref="ArgumentException">'oid' OID must not be the same as 'checkOid' OID.</exception>
        public Stream Stream(string oid, string checkOid)
        {
            var stream = new SnmpOidValue(oid);
            var checkStream = new SnmpOidValues(new[] { checkOid });
            SnmpOidValues oids = null;
            ISnmpData responseValue;

            do
            {
                responseValue = SnmpGetNext(checkStream).First().SnmpVariable.Data;

                if (_version != VersionCode.V1)
                {
                    try
                    {
                        oids = SnmpBulkWalk(stream, 100);
                    }
                    catch (SnmpException)
                    {
                        oids = SnmpWalk(stream);
                    }
                }
                else
                    oids = SnmpWalk(stream);
            } while (!(responseValue.Equals(SnmpGetNext(checkStream).First().SnmpVariable.Data)));

            return new MemoryStream(oids.ToVariables().SelectMany(n => ((OctetString)n.Data).GetRaw()).ToArray());
        }

        private SnmpOidValues SnmpGet(SnmpOidValues oids)
        {
            LogSnmpCall(nameof(Get), oids);

            return new SnmpOidValues(MakeSnmpCall(() =>
                Messenger.Get(_version, _endpoint.Value, new OctetString(CommunityName), oids.ToVariables(), (int)Timeout.TotalMilliseconds)));
        }

        private SnmpOidValues SnmpSet(SnmpOidValues oids)
        {
            LogSnmpCall(nameof(Set), oids);

            return new SnmpOidValues(MakeSnmpCall(() =>
                Messenger.Set(_version, _endpoint.Value, new OctetString(CommunityName), oids.ToVariables(), (int)Timeout.TotalMilliseconds)));
        }

        private SnmpOidValues SnmpGetNext(SnmpOidValues oids)
        {
            LogSnmpCall(nameof(GetNext), oids);

            return new SnmpOidValues(MakeSnmpCall(() =>
            {
                var request = new GetNextRequestMessage(
                    Messenger.NextRequestId, _version, new OctetString(CommunityName),
                    oids.ToVariables());

                var response = request.GetResponse((int)Timeout.TotalMilliseconds, _endpoint.Value);

                if (response.Pdu().ErrorStatus.ToInt32() != 0)
                    throw ErrorException.Create("error in response", _endpoint.Value.Address, response);

                return response.Pdu().Variables;
            }));
        }

        private SnmpOidValues SnmpGetBulk(int nonRepeaters, int maxRepetitions, SnmpOidValues oids)
        {
            LogSnmpCall(nameof(GetBulk), oids);

            return new SnmpOidValues(MakeSnmpCall(() =>
            {
                var request = new GetBulkRequestMessage(
                    Messenger.NextRequestId,
                    _version,
                    new OctetString(CommunityName),
                    nonRepeaters,
                    maxRepetitions,
                    oids.ToVariables());

                var response = request.GetResponse((int)Timeout.TotalMilliseconds, _endpoint.Value);

                if (response.Pdu().ErrorStatus.ToInt32() != 0)
                    throw ErrorException.Create("error in response", _endpoint.Value.Address, response);

                return response.Pdu().Variables;
            }));
        }

        private SnmpOidValues SnmpWalk(SnmpOidValue oid)
        {
            LogSnmpCall(nameof(Walk), oid);

            var result = new List<Variable>();

            MakeSnmpCall(() => Messenger.Walk(_version, _endpoint.Value, new OctetString(CommunityName), oid.SnmpVariable.Id, result,
                                    (int)Timeout.TotalMilliseconds, WalkMode.WithinSubtree));

            return new SnmpOidValues(result);
        }

        private SnmpOidValues SnmpBulkWalk(SnmpOidValue oid, int maxRepetitions)
        {
            LogSnmpCall("BulkWalk", oid);

            var result = new List<Variable>();

            MakeSnmpCall(() => Messenger.BulkWalk(_version, _endpoint.Value, new OctetString(CommunityName),
                oid.SnmpVariable.Id, result, (int)Timeout.TotalMilliseconds, maxRepetitions, WalkMode.WithinSubtree, null, null));

            return new SnmpOidValues(result);
        }

        private void LogSnmpCall(string method, SnmpOidValue oid)
        {
            Logger.Trace($"SNMP call to {Address}: {method}({oid.Oid})");
        }

        private void LogSnmpCall(string method, SnmpOidValues oids)
        {
            Logger.Trace($"SNMP call to {Address}: {method}({oids})");
        }

        private T MakeSnmpCall<T>(Func<T> function)
        {
            for (var retry = 0; retry <= Retries; retry++)
            {
                try
                {
                    return function();
                }
                catch (Lextm.SharpSnmpLib.Messaging.TimeoutException)
                {
                    Logger.Warn($"SNMP call to {Address} timed out. Retrying...");
                }
                catch (SocketException)
                {
                    Logger.Warn($"SNMP call to {Address} resulted in socket exception. Retrying...");
                }
                catch (ErrorException error)
                {
                    var message = $"SNMP call to {Address} resulted in error exception: {error.Message}";
                    Logger.Error(message, error);
                    throw new SnmpException(message, error.Body.Pdu().ErrorStatus.ToInt32());
                }
            }

            Logger.Error($"SNMP call to {Address} did not succeed after {Retries} retries.");
            throw new DeviceCommunicationException($"Device at {Address} did not respond to SNMP.");
        }

        private sealed partial class SnmpOidValues : List<SnmpOidValue>
        {
            public SnmpOidValues() { }

            public SnmpOidValues(IEnumerable<SnmpOidValue> values) : base(values ?? throw new ArgumentNullException(nameof(values))) { }

            public SnmpOidValues(IEnumerable<Variable> variables) : base(variables.Select(n => new SnmpOidValue(n))) { }

            public List<Variable> ToVariables()
            {
                return this.Select(n => n.SnmpVariable).ToList();
            }

            public IEnumerable<string> ToStrings()
            {
                return this.Select(n => n.ToString());
            }

            public IEnumerable<T> ToTypes<T>() where T : struct
            {
                return this.Select(n => n.ToType<T>());
            }

            public override string ToString()
            {
                var output = new List<string>();

                foreach (var value in this)
                {
                    var text = value.SnmpVariable.Id.ToString();
                    if (value.SnmpVariable.Data.TypeCode != SnmpType.Null)
                        text += $"={value}";

                    output.Add(text);
                }

                return string.Join("; ", output);
            }
        }
    }
}
