/*
 * Adds the owning wireless device and a read-only output number offset.
 */
using GaltaLio.Domain.WirelessDevices;

namespace GaltaLio.Domain.Outputs
{
    public interface ICpxWirelessOutput : ICpxOutput
    {
        WirelessDevice WirelessDevice { get; set; }
        ushort OutputNumberOffset { get; }
    }
}
