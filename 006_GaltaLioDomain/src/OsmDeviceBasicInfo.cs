/*
 * Pairs a device's serial number with its family type.
 */
using GaltaLio.Domain.Device;

namespace GaltaLio.Domain
{
    public class OsmDeviceBasicInfo
    {
        public string SerialNumber { get; set; }
        public FamilyType Type { get; set; }
    }
}
