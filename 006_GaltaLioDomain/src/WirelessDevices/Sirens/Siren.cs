/*
 * Base for sirens that fixes their wireless device type to Siren.
 */
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.Sirens
{
    public abstract class Siren:WirelessDevice
    {
        public override WirelessDeviceType Type => WirelessDeviceType.Siren;

    }
}
