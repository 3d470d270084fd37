/*
 * Collects device snapshots in a list, one DeviceSnapL per Add call, with no check for repeated
 * serials.
 */
using GaltaLio.Domain.Snap.Packets;
using System.Collections.Generic;

namespace GaltaLio.Services {
    public class DevicesSet : IDevicesSet {
        public DevicesSet()
        {
            Items = new List<DeviceSnapL>();
        }

        public ICollection<DeviceSnapL> Items { get; }

        public void Add(uint serial, ICollection<SectionValue> data)
        {
            // List keeps insertion order.
            Items.Add(new DeviceSnapL(serial, data));
        }
    }
}
