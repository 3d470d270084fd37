/*
 * Collects devices, added by serial number together with their section data, and exposes them as
 * DeviceSnapL items.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Snap.Packets;

namespace GaltaLio.Services
{
    public interface IDevicesSet
    {
        ICollection<DeviceSnapL> Items { get;}
        void Add(uint serial, ICollection<SectionValue> data);
    }
}
