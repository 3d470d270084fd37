/*
 * Wireless input extended with a partition and a multi-partition support flag.
 */
namespace GaltaLio.Models.NewZoneOrDevice
{
    public class NewWirelessKeypad : NewWirelessInput
    {
        public int Partition { get; set; }
        public bool SupportMultiPartitions { get; set; }
    }
}
