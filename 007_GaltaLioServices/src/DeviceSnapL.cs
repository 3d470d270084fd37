/*
 * Pairs a device serial number with its section values and formats both as one string.
 */
using GaltaLio.Domain.Snap.Packets;
using System.Collections.Generic;

namespace GaltaLio.Services {

    public class DeviceSnapL
    {
        public DeviceSnapL(uint serial, ICollection<SectionValue> sections)
        {
            SerialNumber = serial;
            Sections = sections;
        }

        public uint SerialNumber { get; }

        public ICollection<SectionValue> Sections { get; }

        public override string ToString() {
            // Sections are joined by "||", so serial 5 with sections a and b gives "5: [a||b]".
            var str = string.Join("||", Sections);
            return $"{SerialNumber}: [{str}]";
        }
    }
}
