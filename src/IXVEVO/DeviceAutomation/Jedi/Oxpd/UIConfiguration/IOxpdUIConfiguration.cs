/*
 * Declares the client contract for reading a device's UI profile and UI attributes. Each operation
 * has fixed SOAP actions, with the reply action equal to the request action, and uses
 * XmlSerializer formatting.
 */
using System;
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Jedi.Oxpd.UIConfiguration
{
    /// <summary>
    /// Service contract of the OXPd UI configuration service.
    /// </summary>
    [ServiceContract(Namespace = "http://www.hp.com/schemas/imaging/OXPd/service/uiconfiguration/2010/04/14")]
    [CLSCompliant(false)]
    public interface IOxpdUIConfiguration
    {
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/OXPd/service/uiconfiguration/2010/04/14/IUIConfigurationService/GetUIProfile", ReplyAction = "http://www.hp.com/schemas/imaging/OXPd/service/uiconfiguration/2010/04/14/IUIConfigurationService/GetUIProfile")]
        [XmlSerializerFormat]
        UIProfile GetUIProfile();

        /// <summary>
        /// Takes and returns dedicated request and response types, unlike GetUIProfile, which takes
        /// no argument and returns UIProfile directly.
        /// </summary>
        [OperationContract(Action = "http://www.hp.com/schemas/imaging/OXPd/service/uiconfiguration/2010/04/14/IUIConfigurationService/GetUIAttributes", ReplyAction = "http://www.hp.com/schemas/imaging/OXPd/service/uiconfiguration/2010/04/14/IUIConfigurationService/GetUIAttributes")]
        [XmlSerializerFormat]
        GetUIAttributesResponse GetUIAttributes(GetUIAttributesRequest request);
    }
}
