/*
 * Contract for running a script and getting its result back as text.
 */
namespace IXVEVO.DeviceAutomation
{
    public interface IJavaScriptExecutor
    {
        string ExecuteJavaScript(string script);
    }
}
