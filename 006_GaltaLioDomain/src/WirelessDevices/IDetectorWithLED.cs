/*
 * Adds a settable bool for signalling alarms with the LED.
 */
namespace GaltaLio.Domain.WirelessDevices
{
    public interface IDetectorWithLED
    {
        bool SignalAlarmWithLED { get; set; }
    }
}
