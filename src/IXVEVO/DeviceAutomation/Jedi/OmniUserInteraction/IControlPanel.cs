using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Jedi.OmniUserInteraction
{
    /// <summary>
    /// Service contract of the Omni control panel service. The actions are the WCF defaults
    /// built from this namespace and the interface name.
    /// </summary>
    [ServiceContract(Namespace = "urn:jedi:omni:controlpanel")]
    public interface IControlPanel
    {
        [OperationContract]
        [XmlSerializerFormat]
        void TypeOnPhysicalKeyboard(string textToType, bool ensureActivity);

        [OperationContract]
        [XmlSerializerFormat]
        void PressHardKey(PanelButton keyToPress);

        [OperationContract]
        [XmlSerializerFormat]
        void SignalUserActivity();
    }
}
