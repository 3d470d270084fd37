/*
 * Bundles what is needed to build a central unit's configuration in one input object: users,
 * wireless and smart devices, smart home settings, a Config, and the firmware, serial number and
 * type strings. It has no behaviour of its own.
 */
using System.Collections.Generic;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Tcl.Domain.Configuration;

namespace GaltaLio.Models.Emi
{
    public class EmiConfigInputModel
    {
        public ICollection<User> Users { get; set; }
        public bool UseBasicUsers { get; set; }
        public ICollection<WirelessDevice> WirelessDevices { get; set; }
        public ICollection<SmartDevice> SmartDevices { get; set; }
        public SmartHomeConfiguration SmartHomeConfiguration { get; set; }
        public bool HasJsonConfiguration { get; set; }
        public Config Config { get; set; }
        public string Firmware { get; set; }
        public string SerialNumber { get; set; }
        /// <summary>
        /// Type of central unit
        /// <para>CDT-6MR-Kx, TLC-2000MPI etc.</para>
        /// </summary>
        public string Type { get; set; }
    }
}
