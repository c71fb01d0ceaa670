using System;
using System.Net;
using System.Net.Sockets;
using System.ServiceModel;
using IXVEVO.DeviceAutomation.Dune;
using IXVEVO.DeviceAutomation.Jedi;
using IXVEVO.DeviceAutomation.Oz;
using IXVEVO.DeviceAutomation.Phoenix;
using IXVEVO.DeviceAutomation.Sirius;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// Creates the device found at an address, telling the family apart from what the device
    /// answers.
    /// </summary>
    public static class DeviceFactory
    {
        /// <summary>
        /// Creates the device at the specified address.
        /// </summary>
        /// <param name="address">The address of the device.</param>
        /// <param name="adminPassword">The administrator password for the device.</param>
        /// <returns>A device of the family the device belongs to.</returns>
        /// <exception cref="UnknownDeviceTypeException">The device belongs to no known family.</exception>
        /// <exception cref="DeviceCommunicationException">The device could not be contacted.</exception>
        public static IDevice Create(string address, string adminPassword)
        {
            return Create(new DeviceConstructionParameterCollection(address, adminPassword));
        }

        /// <summary>
        /// Creates the device described by the specified parameters.
        /// </summary>
        /// <param name="parameters">Parameters required to construct the device.</param>
        /// <returns>A device of the family the device belongs to.</returns>
        /// <exception cref="UnknownDeviceTypeException">The device belongs to no known family.</exception>
        /// <exception cref="DeviceCommunicationException">The device could not be contacted.</exception>
        public static IDevice Create(DeviceConstructionParameterCollection parameters)
        {
            if (parameters == null)
            {
                throw new ArgumentNullException(nameof(parameters));
            }

            DeviceNetworkAddress address = parameters.GetAddress();
            try
            {
                return CreateDevice(parameters, address);
            }
            catch (Exception ex) when (ex is WebException || ex is SocketException || ex is CommunicationException)
            {
                throw new DeviceCommunicationException($"Device at {address.StringAddress} could not be contacted.", ex);
            }
        }

        /// <summary>
        /// The Oz and Sirius factories accept any device, so their device ids are checked first;
        /// the other families are told apart by the services they answer on.
        /// </summary>
        private static IDevice CreateDevice(DeviceConstructionParameterCollection parameters, DeviceNetworkAddress address)
        {
            // Every family reads its device information over SNMP, so a device that does not
            // answer it fails here with DeviceCommunicationException.
            string deviceId = DeviceSnmp.GetDeviceId(new Snmp(address, true));

            IDevice device = new OzDeviceFactory().Create(parameters);
            if (device is OzWindjammerDevice || device is OzFourLineDevice)
            {
                return device;
            }
            (device as IDisposable)?.Dispose();

            string[] segments = deviceId.Split('.');
            string last = segments[segments.Length - 1];
            if (last == "124" || last == "46" || (segments.Length > 1 && segments[segments.Length - 2] == "124"))
            {
                return new SiriusDeviceFactory().Create(parameters);
            }
            if (last == "5")
            {
                return new DuneDeviceFactory().Create(parameters);
            }

            device = TryCreate(new JediDeviceFactory(), parameters) ?? TryCreate(new PhoenixDeviceFactory(), parameters);
            if (device != null)
            {
                return device;
            }

            if (new SiriusUIConfigurationService(address, parameters.GetAdminPassword()).GetUIVersion() != null)
            {
                return new SiriusDeviceFactory().Create(parameters);
            }

            throw new UnknownDeviceTypeException($"Device at {address.StringAddress} ({deviceId}) is of no known type.");
        }

        /// <summary>
        /// Returns null when the family's service does not answer.
        /// </summary>
        private static IDevice TryCreate(IDeviceFactory factory, DeviceConstructionParameterCollection parameters)
        {
            try
            {
                return factory.Create(parameters);
            }
            catch (DeviceCommunicationException)
            {
                return null;
            }
        }
    }
}
