using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Net;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// The parameters a device is constructed from: its address, its administrator password and
    /// any family-specific parameters added to the collection.
    /// </summary>
    public class DeviceConstructionParameterCollection : Collection<DeviceConstructionParameter>
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceConstructionParameterCollection" /> class.
        /// </summary>
        /// <param name="address">Address or host name of the device.</param>
        /// <param name="adminPassword">The administrator password; may be <c>null</c>.</param>
        /// <exception cref="FormatException"><paramref name="address" /> is an invalid IP address.</exception>
        public DeviceConstructionParameterCollection(string address, string adminPassword)
        {
            Add(new DeviceAddressParameter(address));
            Add(new AdminPasswordParameter(adminPassword));
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceConstructionParameterCollection" /> class.
        /// </summary>
        /// <param name="address">Address of the device.</param>
        /// <param name="adminPassword">The administrator password; may be <c>null</c>.</param>
        public DeviceConstructionParameterCollection(IPAddress address, string adminPassword)
        {
            Add(new DeviceAddressParameter(address));
            Add(new AdminPasswordParameter(adminPassword));
        }

        /// <summary>
        /// Gets the device address: the first address parameter in the collection.
        /// </summary>
        /// <returns>The device address.</returns>
        /// <exception cref="ArgumentException">The collection holds no address parameter.</exception>
        public DeviceNetworkAddress GetAddress()
        {
            var parameter = this.OfType<DeviceAddressParameter>().FirstOrDefault()
                ?? throw new ArgumentException("The parameters hold no device address.");
            return parameter.Address;
        }

        /// <summary>
        /// Gets the administrator password: that of the first password parameter in the collection.
        /// </summary>
        /// <returns>The administrator password, or <c>null</c> if none was given.</returns>
        public string GetAdminPassword()
        {
            return this.OfType<AdminPasswordParameter>().FirstOrDefault()?.Password;
        }
    }
}
