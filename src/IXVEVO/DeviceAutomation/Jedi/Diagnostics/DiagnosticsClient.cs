/*
 * WCF client for a device diagnostics service. The constructor builds an HTTPS endpoint on port
 * 7627 at path "diagnostics" with transport security and signs in as user "admin". The password
 * must be assigned through AdminPassword before calls are made. RunTask and CreateCrashDump wrap
 * their arguments in request message contracts and return the Response string of the reply, and
 * DumpRingBuffers returns nothing. The two contract classes at the end fix the wrapper element
 * names, namespace and body order that the service expects.
 */
namespace IXVEVO.DeviceAutomation.Jedi.Diagnostics
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.ServiceModel;

    [SuppressMessage(
        "Microsoft.Maintainability",
        "CA1506:AvoidExcessiveClassCoupling",
        Justification = "Auto generated code has significant coupling")]
    public sealed class DiagnosticsClient : ClientBase<IDiagnostics>
    {
        public string Address { get; }

        /// <summary>
        /// Reads and writes the password stored on the client credentials, so every channel call
        /// carries the current value.
        /// </summary>
        public string AdminPassword
        {
            get => this.ClientCredentials.UserName.Password; 
            set => this.ClientCredentials.UserName.Password = value;
        }

        /// <summary>
        /// The endpoint is built in the base-constructor argument, so a null address throws
        /// ArgumentNullException before the client object exists.
        /// </summary>
        public DiagnosticsClient(string address) : base(CreateBinding(), BuildEndpointAddress(address))
        {
            this.Address = address;
            this.ClientCredentials.UserName.UserName = "admin";
        }

        private static BsiHttpBinding CreateBinding()
        {
            var bsiHttpBinding = new BsiHttpBinding(SecurityMode.Transport);
            // The send timeout is raised to 120 seconds, which gives slow diagnostic tasks time to
            // finish before the call fails.
            bsiHttpBinding.SendTimeout = TimeSpan.FromSeconds(120);
            return bsiHttpBinding;
        }

        private static EndpointAddress BuildEndpointAddress(string address)
        {
            if (address == null)
            {
                throw new ArgumentNullException(nameof(address));
            }

            var uriBuilder = new UriBuilder(Uri.UriSchemeHttps, address, 7627, "diagnostics");
            var endpoint = new EndpointAddress(uriBuilder.Uri);

            return endpoint;
        }

        /// <summary>
        /// The params array is sent unchanged as the parameters body member, and calling it with no
        /// extra arguments sends an empty array.
        /// </summary>
        public string RunTask(string taskName, string methodIdentifier, params string[] parameters)
        {
            var request = new DiagnosticTaskRequest(taskName, methodIdentifier, parameters);
            var response = Channel.RunTask(request);
            var output = response.Response;
            return output;
        }

        public void DumpRingBuffers()
        {
            Channel.DumpRingBuffers();
        }

        public string CreateCrashDump()
        {
            var request = new CrashDumpRequest();
            var response = Channel.CreateCrashDump(request);
            var output = response.Response;
            return output;
        }
    }

    /// <summary>
    /// Wrapped contract, so the three members are sent inside a DiagnosticTask element in the order
    /// given by their Order values.
    /// </summary>
    [MessageContract(IsWrapped = true, WrapperName = "DiagnosticTask", WrapperNamespace = "http://schemas.example/imaging/con/service/diagnostics/2009/10/27")]
    [SuppressMessage("Microsoft.Design", "CA1034:NestedTypesShouldNotBeVisible", Justification = "Auto generated code")]
    public class DiagnosticTaskRequest
    {
        [MessageBodyMember(Name = "taskName", Namespace = "http://schemas.example/imaging/con/service/diagnostics/2009/10/27", Order = 0)]
        public string TaskName { get; }

        [MessageBodyMember(Name = "methodIdentifier", Namespace = "http://schemas.example/imaging/con/service/diagnostics/2009/10/27", Order = 1)]
        public string MethodIdentifier { get; }

        [MessageBodyMember(Name = "parameters", Namespace = "http://schemas.example/imaging/con/service/diagnostics/2009/10/27", Order = 2)]
        public string[] Parameters { get; }

        /// <summary>
        /// The parameterless constructor lets the serializer create an instance.
        /// </summary>
        public DiagnosticTaskRequest()
        {
        }

        public DiagnosticTaskRequest(string taskName, string methodIdentifier, string[] parameters)
        {
            this.TaskName = taskName;
            this.MethodIdentifier = methodIdentifier;
            this.Parameters = parameters;
        }
    }

    [MessageContract(IsWrapped = true, WrapperName = "DiagnosticTaskResponse", WrapperNamespace = "http://schemas.example/imaging/con/service/diagnostics/2009/10/27")]
    [SuppressMessage("Microsoft.Design", "CA1034:NestedTypesShouldNotBeVisible", Justification = "Auto generated code")]
    public sealed class DiagnosticTaskResponse
    {
        /// <summary>
        /// The private field itself carries the serialization attribute, so the reply text fills it
        /// directly, and Response only exposes it read-only.
        /// </summary>
        [MessageBodyMember(Name = "response", Namespace = "http://schemas.example/imaging/con/service/diagnostics/2009/10/27")]
        private readonly string response;

        public string Response => this.response;

        public DiagnosticTaskResponse()
        {
        }

        public DiagnosticTaskResponse(string response)
        {
            this.response = response;
        }
    }
}
