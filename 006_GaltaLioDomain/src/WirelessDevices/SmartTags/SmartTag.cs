/*
 * Base for smart tags that fixes their wireless device type to SmartTag.
 */
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.SmartTags
{
    public abstract class SmartTag : WirelessDevice
    {
        public override WirelessDeviceType Type => WirelessDeviceType.SmartTag;

    }
}
