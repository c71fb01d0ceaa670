using IXVEVO.DeviceAutomation.Dune.UDW;
using Newtonsoft.Json.Linq;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// Reads device values from the device's data model (CDM) through the underware command
    /// endpoint: "Cdm PUB_get &lt;resource&gt;" on the main app answers with the resource as JSON.
    /// </summary>
    public static class DeviceCdm
    {
        /// <summary>The resource that holds the firmware identity.</summary>
        private const string IdentityResource = "/cdm/system/v1/identity";

        /// <summary>
        /// Gets the firmware revision of the device at the specified address.
        /// </summary>
        public static string GetFirmwareRevision(string address)
        {
            return (string)Get(address, IdentityResource)["firmwareVersion"];
        }

        /// <summary>
        /// Gets the firmware date code of the device at the specified address.
        /// </summary>
        public static string GetFirmwareDateCode(string address)
        {
            return (string)Get(address, IdentityResource)["firmwareDateCode"];
        }

        private static JObject Get(string address, string resource)
        {
            var client = new TclRestClient(address, "mainApp");
            return JObject.Parse(client.Execute("Cdm PUB_get " + resource));
        }
    }
}
