/*
 * Declares an internal client contract for two operations of the test service, using the same
 * namespace and actions as IOxpdTest's GetBrowserState and ExecuteJavaScript.
 */
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Oz
{
    /// <summary>
    /// Service contract of the browser test service.
    /// </summary>
    [ServiceContract(Namespace = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14")]
    internal interface IOzBrowser
    {
        /// <summary>
        /// Has the same action as IOxpdTest.GetBrowserState, but the reply is deserialized as a
        /// string rather than a BrowserState.
        /// </summary>
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/GetBrowserState", ReplyAction = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/GetBrowserState")]
        [XmlSerializerFormat]
        string GetBrowserState();

        [OperationContract(Action = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/ExecuteJavaScript", ReplyAction = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/ExecuteJavaScript")]
        [XmlSerializerFormat]
        string ExecuteJavaScript(string uiContextId, string script);
    }
}
