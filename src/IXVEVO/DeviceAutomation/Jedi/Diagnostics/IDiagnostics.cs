/*
 * Declares the WCF contract of the device diagnostics service. Its three operations run a
 * diagnostic task, dump ring buffers and create a crash dump.
 */
namespace IXVEVO.DeviceAutomation.Jedi.Diagnostics
{
    using System.ServiceModel;

    /// <summary>
    /// Service contract of the device diagnostics service.
    /// </summary>
    [ServiceContract(Namespace = "http://schemas.example/imaging/con/service/diagnostics/2009/10/27")]
    public interface IDiagnostics
    {
        [OperationContract]
        DiagnosticTaskResponse RunTask(DiagnosticTaskRequest request);

        /// <summary>
        /// This operation is not marked one-way, so the caller still waits for the service's reply.
        /// </summary>
        [OperationContract]
        void DumpRingBuffers();

        [OperationContract]
        CrashDumpResponse CreateCrashDump(CrashDumpRequest request);
    }
}
