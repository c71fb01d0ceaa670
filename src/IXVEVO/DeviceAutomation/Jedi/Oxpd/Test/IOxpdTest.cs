/*
 * Declares the client-side contract for a device test service: touching the screen at a
 * coordinate, pressing keys with modifier flags, capturing the screen, reading browser state,
 * running script in a UI context, and reading or replacing a test configuration. Every operation
 * fixes its SOAP action and reply action explicitly and uses XmlSerializer, so message shapes
 * follow the XML serialization attributes on the parameter types. No operation is one-way, so each
 * call, even a void one, waits for the device's reply.
 */
using System;
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Jedi.Oxpd.Test
{
    /// <summary>
    /// Service contract of the OXPd test service.
    /// </summary>
    [ServiceContract(Namespace = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14")]
    [CLSCompliant(false)]
    public interface IOxpdTest
    {
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/EnableService", ReplyAction = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/EnableService")]
        [XmlSerializerFormat]
        void EnableService();

        /// <summary>
        /// The ushort coordinates, ranging 0 to 65535, are not CLS-compliant, which is why the
        /// interface carries CLSCompliant(false).
        /// </summary>
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/PressScreen", ReplyAction = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/PressScreen")]
        [XmlSerializerFormat]
        void PressScreen(ushort xCoordinate, ushort yCoordinate);

        /// <summary>
        /// XmlSerializer sends KeyCode as its member name, so renaming a KeyCode member changes
        /// what the device receives.
        /// </summary>
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/PressKey", ReplyAction = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/PressKey")]
        [XmlSerializerFormat]
        void PressKey(KeyCode keyCode, bool isAltPressed, bool isControlPressed, bool isShiftPressed);

        [OperationContract(Action = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/GetScreenCapture", ReplyAction = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/GetScreenCapture")]
        [XmlSerializerFormat]
        GetScreenCaptureResponse GetScreenCapture(GetScreenCaptureRequest request);

        [OperationContract(Action = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/GetBrowserState", ReplyAction = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/GetBrowserState")]
        [XmlSerializerFormat]
        BrowserState GetBrowserState();

        [OperationContract(Action = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/ExecuteJavaScript", ReplyAction = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/ExecuteJavaScript")]
        [XmlSerializerFormat]
        string ExecuteJavaScript(string uiContextId, string script);

        /// <summary>
        /// MessageParameter names the returned element payload instead of the default
        /// GetTestConfigurationResult, the same name SetTestConfiguration uses for its parameter.
        /// </summary>
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/GetTestConfiguration", ReplyAction = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/GetTestConfiguration")]
        [XmlSerializerFormat]
        [return: MessageParameter(Name = "payload")]
        XmlElementContainer GetTestConfiguration();

        [OperationContract(Action = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/SetTestConfiguration", ReplyAction = "http://www.hp.com/schemas/imaging/OXPd/service/test/2010/04/14/ITestService/SetTestConfiguration")]
        [XmlSerializerFormat]
        void SetTestConfiguration(XmlElementContainer payload);
    }
}
