/*
 * Sends LEDM product actions to a device: power-cycle reboot, reset on next boot and factory
 * defaults. Each is a PUT with a small XML body in the product-actions namespace.
 */
using System.Net;
using System.Xml.Linq;

namespace IXVEVO.DeviceAutomation.Sirius.Rest
{
    public sealed class ProductActionsClient : LedmClientBase
    {
        private readonly XNamespace _prdactNamespace = (XNamespace)"http://www.hp.com/schemas/imaging/con/ledm/prdact/2011/03/30";

        public ProductActionsClient(string address, string adminPassword) : base(address, adminPassword)
        { }

        public ProductActionsClient(IPAddress address, string adminPassword) : base(address?.ToString(), adminPassword)
        { }

        public void Reboot()
        {
            // No payload is passed for the power-cycle PUT.
            LedmPut("ProductActions/PowerCycle", null);
        }

        public void ResetOnNextBoot()
        {
            // The body is a single ResetOnNextBoot element with the text partial; FactoryDefaults
            // below sends all instead.
            var payload = new XElement(_prdactNamespace + "ResetOnNextBoot", "partial");
            LedmPut("ProductActions/ResetOnNextBoot", payload);
        }

        public void FactoryDefaults()
        {
            var payload = new XElement(_prdactNamespace + "FactoryDefaultToReset", "all");
            LedmPut("ProductActions/FactoryDefaults", payload);
        }
    }
}
