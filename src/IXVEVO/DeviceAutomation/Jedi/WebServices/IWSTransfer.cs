/*
 * Declares the client contract for WS-Transfer Get and Put. Each operation has its fixed request
 * action and the wildcard reply action, and exchanges request and response wrapper types through
 * XmlSerializer.
 */
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Jedi.WebServices
{
    /// <summary>
    /// Service contract of WS-Transfer.
    /// </summary>
    [ServiceContract(Namespace = "http://schemas.xmlsoap.org/ws/2004/09/transfer")]
    public interface IWSTransfer
    {
        [OperationContract(Action = "http://schemas.xmlsoap.org/ws/2004/09/transfer/Get", ReplyAction = "*")]
        [XmlSerializerFormat]
        GetResponse Get(GetRequest request);

        [OperationContract(Action = "http://schemas.xmlsoap.org/ws/2004/09/transfer/Put", ReplyAction = "*")]
        [XmlSerializerFormat]
        PutResponse Put(PutRequest request);
    }
}
