/*
 * Base class for magnetic contact models; it fixes the device Type to MagneticContact for every
 * subclass.
 */
namespace GaltaLio.Domain.WirelessDevices.MagneticContacts
{
    public abstract class MagneticContact : WirelessDevice
    {
        /// <inheritdoc />
        public override WirelessDeviceType Type => WirelessDeviceType.MagneticContact;
    }
}
