/*
 * Adds a settable bool for the very-frequent-alarms option.
 */
namespace GaltaLio.Domain.WirelessDevices
{
    public interface IDetectorWithFrequentAlarms
    {
        bool VeryFrequentAlarms { get; set; }
    }
}
