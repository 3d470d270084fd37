/*
 * Wireless device variant that adds only a name to serial and zone.
 */
namespace GaltaLio.Models.NewZoneOrDevice
{
    public class NewWirelessInput : NewWirelessDevice
    {
        public string Name { get; set; }
    }
}
