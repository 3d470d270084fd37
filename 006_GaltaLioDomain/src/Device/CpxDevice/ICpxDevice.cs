/*
 * Extends IDevice with the settable collections a device of this kind holds, from partitions and
 * users to wireless inputs and outputs. It also holds the device's smart home configuration and
 * its monitoring events.
 */
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Partitions;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.SmartDevices;
using System.Collections.Generic;

namespace GaltaLio.Domain.Device.CpxDevice
{
    public interface ICpxDevice : IDevice
    {
        ICollection<CpxPartition> Partitions { get; set; }
        /// <summary>
        /// The name is written twice because a bare RemoteController would resolve to the
        /// GaltaLio.Domain.RemoteController namespace.
        /// </summary>
        ICollection<RemoteController.RemoteController> RemoteControllers { get; set; }
        ICollection<SmartDevice> SmartDevices { get; set; }
        Tcl.Domain.Configuration.SmartHomeConfiguration SmartHomeConfiguration { get; set; }
        ICollection<Users.User> Users { get; set; }
        ICollection<SmartTag.SmartTag> SmartTags { get; set; }        
        ICollection<WirelessOutput> WirelessOutputs { get; set; }
        /// <summary>
        /// Converts between a wireless output's number and its id. Each implementer defines the
        /// mapping.
        /// </summary>
        int WirelessOutputNumberToId(int outputNumber);
        int WirelessOutputIdToNumber(int outputId);
        ICollection<WirelessInput> WirelessInputs { get; set; }
        CpxMonitoringEvents MonitoringEvents { get; set; }
    }
}
