/*
 * Gathers what is needed to create a device: its type, configuration, authorization type, serial
 * number, firmware and hardware numbers, and its users, wireless devices and smart home
 * configuration.
 */
namespace GaltaLio.Models
{
    using System.Collections.Generic;

    using GaltaLio.Domain.Connection;
    using GaltaLio.Domain.Device;
    using GaltaLio.Domain.MemoryMap;
    using GaltaLio.Domain.Users;
    using GaltaLio.Domain.WirelessDevices;
    using GaltaLio.Tcl.Domain.Configuration;

    public class CreateNewDeviceInputData
    {
        public DeviceType DeviceType { get; set; }
        public Config Config { get; set; }
        public AuthorizationType AuthorizationType { get; set; }
        public uint SerialNumber { get; set; }
        public uint Firmware { get; set; }
        public uint Hardware { get; set; }

        /// <summary>
        /// Wireless devices, sirens, keypads, remote controllers and smart tags are kept in
        /// separate collections of the same WirelessDevice type.
        /// </summary>
        public ICollection<WirelessDevice> WirelessDevices { get; set; }
        public ICollection<WirelessDevice> Sirens { get; set; }
        public ICollection<User> Users { get; set; }
        public ICollection<WirelessDevice> Keypads { get; set; }
        public ICollection<WirelessDevice> RemoteControllers { get; set; }
        public ICollection<WirelessDevice> SmartTags { get; set; }

        public SmartHomeConfiguration SmartHomeConfiguration { get; set; }

        /// <summary>
        /// The six collections start as empty lists, so items can be added at once. Config and
        /// SmartHomeConfiguration get no default and stay null until they are set.
        /// </summary>
        public CreateNewDeviceInputData()
        {
            WirelessDevices = new List<WirelessDevice>();
            Sirens = new List<WirelessDevice>();
            Keypads = new List<WirelessDevice>();
            RemoteControllers = new List<WirelessDevice>();
            SmartTags = new List<WirelessDevice>();
            Users = new List<User>();
        }
    }
}
