/*
 * Wireless device carrying an output number and name beside serial and zone.
 */
namespace GaltaLio.Models.NewZoneOrDevice
{
    public class NewWirelessOutput : NewWirelessDevice
    {
        public ushort OutputNumber { get; set; }
        public string Name { get; set; }
    }
}
