/*
 * Pairs a module's device index with its name; ToString returns only the name, so lists and
 * displays show just that.
 */
namespace IXVEVO.DeviceAutomation.S900
{
    public sealed class ConnectedModule
    {
        public int DeviceIndex { get; }

        public string Name { get; }

        public ConnectedModule(int deviceIndex, string name)
        {
            DeviceIndex = deviceIndex;
            Name = name;
        }

        public override string ToString()
        {
            var result = Name;
            return result;
        }
    }
}
