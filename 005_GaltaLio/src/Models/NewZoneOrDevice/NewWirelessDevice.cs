/*
 * Abstract base adding a serial number and zone number for wireless devices.
 */
namespace GaltaLio.Models.NewZoneOrDevice
{
    public abstract class NewWirelessDevice : NewZoneOrDevice
    {
        public uint SerialNumber { get; set; }
        public ushort ZoneNumber { get; set; }
    }
}
