/*
 * Packet 'N' that reports which device modules are active. The reply carries a flag character and,
 * when the flag is '1', one pair of bytes per DeviceModule enum value: the module number and an
 * active marker.
 */
using GaltaLio.Domain.Device;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_N: SnapPacketBase
    {
        public DeviceModules ActiveModules { get; private set; }
        private IEnumerable<int> ModulesTypes => Enum.GetValues(typeof(DeviceModule)).Cast<int>();
        public override string Name => "N";
        public override void Deserialize(BinaryReader reader)
        {
            var active = new DeviceModules();
            // ActiveModules is replaced with an empty set before reading, so a reply whose flag is
            // not '1' keeps no modules from an earlier read.
            this.ActiveModules = active; 
            base.Deserialize(reader);

            if (reader.ReadChar() == '1')
            {
                for (int i = 0; i < this.ModulesTypes.Count(); ++i)
                {
                    int moduleType = reader.ReadByte();
                    int isActive = reader.ReadByte();
                    // Only a marker byte of exactly 1 counts as active, and the module byte is
                    // cast to DeviceModule without checking that it is defined. The loop reads as
                    // many pairs as the enum has values, so three values means six bytes.
                    if (isActive == 1)
                    {
                        active.Add((DeviceModule)moduleType);
                    }
                }
            }
        }
        public override void Serialize(BinaryWriter writer)
        {
            base.Serialize(writer);
            // Each enum value is written as one byte, without the flag or marker bytes that
            // Deserialize reads.
            foreach (int m in this.ModulesTypes)
            {
                writer.Write((byte)m);
            }
        }
    }
}
